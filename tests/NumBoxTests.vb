''' <summary>
''' The number box's keys, steps and range checks, on a small form of its own.
''' </summary>
Public Class NumBoxTests

    ''' <summary>
    ''' A focused number box set up as the polar table sets its boxes up, with a text box after it.
    ''' </summary>
    Private Shared Function FocusedBox(Number As Double?, Optional MaxValue As Double = 99.9) As ccNumBox
        Dim Form As New Form
        Dim Box As New ccNumBox With {.HasSign = False, .MaxValue = MaxValue, .MinValue = 0, .PostDecimalDigits = 1, .PreDecimalDigits = 2, .TextAlign = HorizontalAlignment.Center}
        Form.Controls.Add(Box)
        Form.Controls.Add(New TextBox With {.Top = 30})
        Box.Number = Number
        Form.Show()
        Box.Focus()
        Application.DoEvents()
        Return Box
    End Function

    <Fact>
    Sub TypingIntoAnEmptyBoxShiftsAtTheSeparatorAndEnterMovesOn()
        Dim Box = FocusedBox(Nothing)
        Using Form = Box.FindForm()
            Assert.Equal("__._", Box.Text)
            Press(Box, Keys.D5, CultureManager.DecimalSeparatorKey, Keys.D2)
            Assert.Equal(5.2, Box.Number.Value, 5)
            Press(Box, Keys.Enter)
            Assert.False(Box.Focused)
            Assert.Equal(" 5.2", Box.Text)
        End Using
    End Sub

    <Fact>
    Sub DeleteAndBackspaceClearPlacesAtHomeAndEnd()
        Dim Box = FocusedBox(12.3)
        Using Form = Box.FindForm()
            Press(Box, Keys.Home, Keys.Delete)
            Assert.Equal("_2.3", Box.Text)
            Assert.Equal(2.3, Box.Number.Value, 5)
            Press(Box, Keys.End, Keys.Back)
            Assert.Equal("_2._", Box.Text)
            Assert.Equal(2.0, Box.Number.Value, 5)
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
            Press(Box, Keys.Up, Keys.Up)
            Assert.Equal(99.9, Box.Number.Value, 5)
            Press(Box, Keys.Down)
            Assert.Equal(99.8, Box.Number.Value, 5)
            CallMethod(Box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
            Assert.Equal(99.7, Box.Number.Value, 5)
            Box.Number = Nothing
            Press(Box, Keys.Up)
            Assert.Equal(0, Box.Number.Value, 5)
            Press(Box, Keys.Down)
            Assert.Equal(0, Box.Number.Value, 5)
            Form.Controls(1).Focus()
            CallMethod(Box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
            Assert.Equal(0, Box.Number.Value, 5)
        End Using
    End Sub

    <Fact>
    Sub KeysOutsideTheRulesAreRefused()
        Dim Box = FocusedBox(15, MaxValue:=20)
        Using Form = Box.FindForm()
            Press(Box, Keys.Home, Keys.A, Keys.OemMinus, Keys.D3)
            Assert.Equal(15, Box.Number.Value, 5)
            Assert.Equal("15.0", Box.Text)
        End Using
        Box = FocusedBox(Nothing, MaxValue:=20)
        Using Form = Box.FindForm()
            Press(Box, Keys.D5)
            Assert.Equal(5, Box.Number.Value, 5)
        End Using
    End Sub

End Class
