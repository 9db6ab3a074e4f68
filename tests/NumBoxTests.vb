''' <summary>
''' The number box's keys, steps and range checks, on a small form of its own.
''' </summary>
Public Class NumBoxTests

    <Fact>
    Sub TypingIntoAnEmptyBoxShiftsAtTheSeparatorAndEnterMovesOn()
        ' Two digits before and one after the separator give the empty mask "__._".
        Dim Box = FocusedBox(Nothing)
        Using Form = Box.FindForm()
            Assert.Equal("__._", Box.Text)
            ' The 5 is typed into the first place, and the separator key moves it to the units
            ' place, so the 2 lands after the point: 5.2.
            Press(Box, Keys.D5, CultureManager.DecimalSeparatorKey, Keys.D2)
            Assert.Equal(5.2, Box.Number.Value, 5)
            Press(Box, Keys.Enter)
            Assert.False(Box.Focused)
            ' Once focus has moved to the text box, the display uses a space instead of the
            ' underscore for the empty tens place.
            Assert.Equal(" 5.2", Box.Text)
        End Using
    End Sub

    <Fact>
    Sub DeleteAndBackspaceClearPlacesAtHomeAndEnd()
        Dim Box = FocusedBox(12.3)
        Using Form = Box.FindForm()
            ' Home then Delete clears the tens digit of 12.3 and leaves 2.3.
            Press(Box, Keys.Home, Keys.Delete)
            Assert.Equal("_2.3", Box.Text)
            Assert.Equal(2.3, Box.Number.Value, 5)
            ' End then Backspace clears the tenths digit, so 2.3 becomes 2.0.
            Press(Box, Keys.End, Keys.Back)
            Assert.Equal("_2._", Box.Text)
            Assert.Equal(2.0, Box.Number.Value, 5)
            ' Clearing the last digit leaves no number, which counts as an input error.
            Press(Box, Keys.Back)
            Assert.Equal("__._", Box.Text)
            Assert.Null(Box.Number)
            Assert.True(Box.IsInputError)
        End Using
    End Sub

    <Fact>
    Sub UpDownAndTheWheelStepByATenthWithinTheRange()
        Dim Box = FocusedBox(99.8)
        Using Form = Box.FindForm()
            ' 99.8 plus two tenths would pass MaxValue, so the second step stops at 99.9.
            Press(Box, Keys.Up, Keys.Up)
            Assert.Equal(99.9, Box.Number.Value, 5)
            Press(Box, Keys.Down)
            Assert.Equal(99.8, Box.Number.Value, 5)
            ' A wheel delta of -120 is one notch down, one tenth less.
            CallMethod(Box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
            Assert.Equal(99.7, Box.Number.Value, 5)
            Box.Number = Nothing
            ' An empty box steps up from MinValue, so it gets 0, and Down at 0 stays at 0.
            Press(Box, Keys.Up)
            Assert.Equal(0, Box.Number.Value, 5)
            Press(Box, Keys.Down)
            Assert.Equal(0, Box.Number.Value, 5)
            Form.Controls(1).Focus()
            ' Once the box has lost focus the wheel no longer changes it.
            CallMethod(Box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
            Assert.Equal(0, Box.Number.Value, 5)
        End Using
    End Sub

    <Fact>
    Sub KeysOutsideTheRulesAreRefused()
        Dim Box = FocusedBox(15, MaxValue:=20)
        Using Form = Box.FindForm()
            ' The letter, the minus without HasSign, and a 3 in the tens place (35 is over
            ' MaxValue 20) are all refused, so 15.0 stays.
            Press(Box, Keys.Home, Keys.A, Keys.OemMinus, Keys.D3)
            Assert.Equal(15, Box.Number.Value, 5)
            Assert.Equal("15.0", Box.Text)
        End Using
        Box = FocusedBox(Nothing, MaxValue:=20)
        Using Form = Box.FindForm()
            Press(Box, Keys.D5)
            Assert.Equal(5, Box.Number.Value, 5)
            ' With left alignment, an emptied box that gets focus again takes the 7 typed after
            ' Home as the number 7.
            Box.TextAlign = HorizontalAlignment.Left
            Box.Number = Nothing
            Form.Controls(1).Focus()
            Box.Focus()
            Press(Box, Keys.Home, Keys.D7)
            Assert.Equal(7, Box.Number.Value, 5)
        End Using
    End Sub

    <Fact>
    Sub NumberAndDisplayFollowTheRangeSignUnitAndDigits()
        Using Form As New Form
            Dim Box As New ccNumBox With {.TextAlign = HorizontalAlignment.Right}
            Form.Controls.Add(Box)
            Form.Controls.Add(New TextBox With {.Top = 30})
            Form.Show()
            Dim Changes = 0
            AddHandler Box.NumberChanged, Sub() Changes += 1
            Box.Number = 12.346
            ' The default box shows a sign and two decimals and rounds: 12.346 becomes +12.35
            ' followed by a space.
            Assert.Equal("+12.35 ", Box.Text)
            Box.Number = 120
            ' 120 is outside the default range and gives no number. Both assignments raised
            ' NumberChanged.
            Assert.Null(Box.Number)
            Assert.Equal(2, Changes)
            Box.Number = 0
            ' Zero shows ±, while negative zero keeps the minus sign.
            Assert.Equal("± 0.00 ", Box.Text)
            Box.Number = -0.0
            Assert.Equal("- 0.00 ", Box.Text)
            Box.Number = -5
            Box.HasSign = False
            ' Turning HasSign off drops the sign of -5 and leaves 5.
            Assert.Equal(5, Box.Number.Value, 5)
            Box.UnitText = "kn"
            Assert.Equal(" 5.00 kn ", Box.Text)
            Box.HasSpace = False
            Box.ShowLeadingZeros = True
            ' Without HasSpace the unit follows the digits directly, and leading zeros fill the
            ' tens place: 05.00kn.
            Assert.Equal("05.00kn ", Box.Text)
            Box.Number = 12
            Box.PreDecimalDigits = 1
            ' One digit before the point cannot show 12, so the box shows # marks, has no number
            ' and reports an input error.
            Assert.Equal("#.##kn ", Box.Text)
            Assert.Null(Box.Number)
            Assert.True(Box.IsInputError)
            Box.Enabled = False
            ' A disabled box reports no input error.
            Assert.False(Box.IsInputError)
        End Using
    End Sub

    <Fact>
    Sub ErrorMessageShowsTheIconUntilTheBoxIsValidated()
        Dim Box = FocusedBox(5)
        Using Form = Box.FindForm()
            Box.ErrorMessage = "Too fast"
            Dim Provider = GetField(Of ErrorProvider)(Box, "m_ErrProv")
            Assert.Equal("Too fast", Provider.GetError(Box))
            ' Enter validates the box, and that clears the error message from the provider.
            Press(Box, Keys.Enter)
            Assert.Equal(String.Empty, Provider.GetError(Box))
        End Using
    End Sub

End Class
