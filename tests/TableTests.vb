Imports System.IO

''' <summary>
''' The polar table as a user uses it: start with a file, edit, extrapolate, open and save.
''' </summary>
Public Class TableTests

    ''' <summary>
    ''' The separator key comes from the current culture, so typed numbers such as 27.5 parse the
    ''' same way whatever locale the tests run under.
    ''' </summary>
    Private Shared ReadOnly Separator As Keys = CultureManager.DecimalSeparatorKey

    <Fact>
    Sub StartLoadsTheFileNamedOnTheCommandLine()
        ' The ">" flag in the file's header turns on TWS extrapolation only, which the two
        ' checkbox asserts below confirm.
        Dim FilePath = PolarFile(".sgpf", ">")
        Using Form = ShowMainForm(FilePath)
            Assert.EndsWith("  -  " & Path.GetFileNameWithoutExtension(FilePath) & " [saved]", Form.Text)
            ' Cell(column, row) is offset by one from the data array, so cell (2, 2) holds
            ' Speed(1, 1) and cell (12, 24) holds Speed(11, 23).
            Assert.Equal(Speed(1, 1), Cell(Form, 2, 2).Number.Value, 5)
            Assert.Equal(Speed(11, 23), Cell(Form, 12, 24).Number.Value, 5)
            Assert.False(Form.chkTWAExtrapolation.Checked)
            Assert.True(Form.chkTWSExtrapolation.Checked)
        End Using
    End Sub

    <Fact>
    Sub TypingEditsTheTableAndMarksTheTitle()
        Using Form = ShowMainForm(PolarFile(".pol", ""))
            Dim Box = Cell(Form, 4, 10)
            Box.Focus()
            Application.DoEvents()
            ' Focusing cell (4, 10) turns the row label in column 1 and the column label in row 25
            ' blue.
            Assert.Equal(Color.Blue, Form.lpPolarData.GetControlFromPosition(1, 10).ForeColor)
            Assert.Equal(Color.Blue, Form.lpPolarData.GetControlFromPosition(4, 25).ForeColor)
            ' Home, then 2, 7, separator, 5 and Enter puts 27.5 at PolarData(3, 9), marks the
            ' title unsaved and moves focus one column right, so the blue label moves from column
            ' 4 to column 5.
            Press(Box, Keys.Home, Keys.D2, Keys.D7, Separator, Keys.D5, Keys.Enter)
            Assert.Equal(27.5, PolarData(Form)(3, 9), 5)
            Assert.EndsWith(" [not saved]", Form.Text)
            Assert.True(Cell(Form, 5, 10).Focused)
            Assert.Equal(SystemColors.ControlText, Form.lpPolarData.GetControlFromPosition(4, 25).ForeColor)
            Assert.Equal(Color.Blue, Form.lpPolarData.GetControlFromPosition(5, 25).ForeColor)
        End Using
    End Sub

    <Fact>
    Sub TwaExtrapolationDerivesAndLocksTheRowsBelowFifty()
        Using Form = ShowMainForm(PolarFile(".pol", "^"))
            ' With only "^" set, cell (3, 7) is the base row, and typing 20.0 there derives the
            ' five cells above it.
            TypeIntoCell(Form, 3, 7, Keys.Home, Keys.D2, Keys.D0, Separator, Keys.D0)
            For Row = 2 To 6
                ' Row r gets 20 × ExtraTWA(r − 2) / 100 rounded to one place, so row 2 uses
                ' ExtraTWA(0) and row 6 uses ExtraTWA(4).
                Assert.Equal(Math.Round(20 * AppConstants.ExtraTWA(Row - 2) / 100, 1), Cell(Form, 3, Row).Number.Value, 5)
            Next
            For Column = 2 To 17
                For Row = 2 To 24
                    ' Only rows 2 to 6 in columns 2 to 12 are locked, and columns 13 to 17 stay
                    ' editable because TWS extrapolation is off.
                    Assert.Equal(Row > 6 OrElse Column > 12, Cell(Form, Column, Row).Enabled)
                Next
            Next
            ' Unchecking unlocks the derived rows but keeps the derived values in them.
            Form.chkTWAExtrapolation.Checked = False
            Assert.True(Cell(Form, 3, 2).Enabled)
            Assert.Equal(Math.Round(20 * AppConstants.ExtraTWA(0) / 100, 1), Cell(Form, 3, 2).Number.Value, 5)
        End Using
    End Sub

    <Fact>
    Sub TwsExtrapolationDerivesAndLocksTheColumnsAboveThirtyFive()
        Using Form = ShowMainForm(PolarFile(".pol", ">"))
            ' Column 12 is the base column, and typing 15.0 in row 10 derives columns 13 to 17 of
            ' that row.
            TypeIntoCell(Form, 12, 10, Keys.Home, Keys.D1, Keys.D5, Separator, Keys.D0)
            For Column = 13 To 17
                ' Column c uses ExtraTWS(c − 13, 8), the 8 being row 10 minus 2, so column 17
                ' takes ExtraTWS(4, 8).
                Assert.Equal(Math.Round(15 * AppConstants.ExtraTWS(Column - 13, 8) / 100, 1), Cell(Form, Column, 10).Number.Value, 5)
            Next
            For Column = 2 To 17
                For Row = 2 To 24
                    ' Every row of columns 13 to 17 is locked, not only the edited row.
                    Assert.Equal(Column <= 12, Cell(Form, Column, Row).Enabled)
                Next
            Next
            Form.chkTWSExtrapolation.Checked = False
            ' As with TWA, unchecking unlocks the column and keeps its derived value.
            Assert.True(Cell(Form, 13, 10).Enabled)
            Assert.Equal(Math.Round(15 * AppConstants.ExtraTWS(0, 8) / 100, 1), Cell(Form, 13, 10).Number.Value, 5)
        End Using
    End Sub

    <Fact>
    Sub OnlyTheBaseCellsReDeriveAndTheirCornerDerivesBoth()
        Using Form = ShowMainForm(PolarFile(".pol", "^>"))
            ' The data is cloned first so a whole-array comparison can show that a single value
            ' changed.
            Dim Before = CType(PolarData(Form).Clone(), Double(,))
            TypeIntoCell(Form, 11, 10, Keys.Home, Keys.D4, Keys.D0)
            ' Cell (11, 10) is neither base row nor base column, so typing 40 there changes only
            ' PolarData(10, 9) and derives nothing.
            Before(10, 9) = PolarData(Form)(10, 9)
            Assert.Equal(Before, PolarData(Form))
            ' Cell (12, 7) is both base column and base row, so 30.0 there derives in both
            ' directions.
            TypeIntoCell(Form, 12, 7, Keys.Home, Keys.D3, Keys.D0, Separator, Keys.D0)
            ' The cell above, (12, 6), takes ExtraTWA(4), and the right-hand cell (17, 7) takes
            ' ExtraTWS(4, 5), since 17 − 13 = 4 and 7 − 2 = 5.
            Assert.Equal(Math.Round(30 * AppConstants.ExtraTWA(4) / 100, 1), PolarData(Form)(11, 5), 5)
            Assert.Equal(Math.Round(30 * AppConstants.ExtraTWS(4, 5) / 100, 1), PolarData(Form)(16, 6), 5)
        End Using
    End Sub

    <Fact>
    Sub OpenAsksAboutUnsavedChangesFirst()
        Dim First = PolarFile(".pol", "")
        Dim Second = PolarFile(".sgpf", "^>", 0.5)
        Using Form = ShowMainForm(First)
            TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D9)
            Dim Edited = Form.Text
            ' Cancelling the unsaved-changes prompt shows only the SaveError message, opens
            ' nothing and leaves the title unchanged.
            Assert.Equal({MeltaBex.My.Resources.SaveError}, AnswerDialogs(Sub() Form.btnOpen_1.PerformClick(), Answer("Cancel")))
            Assert.Equal(Edited, Form.Text)

            Form.tabControl.SelectedTab = Form.tabPolarDiagram
            ' The Open button on the diagram tab acts the same, and "No" discards the edit before
            ' the Open dialog loads Second with filter index 1.
            AnswerDialogs(Sub() Form.btnOpen_2.PerformClick(), Answer("No"), Answer("Open", Second, 1))
            Form.tabControl.SelectedTab = Form.tabPolarData
            Assert.EndsWith(Path.GetFileNameWithoutExtension(Second) & " [saved]", Form.Text)
            ' The 0.5 given to PolarFile for Second reappears in Speed, so the value shows the
            ' table really came from Second.
            Assert.Equal(Speed(1, 6, 0.5), PolarData(Form)(1, 6), 5)
            Assert.True(Form.chkTWAExtrapolation.Checked AndAlso Form.chkTWSExtrapolation.Checked)

            TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D9)
            Dim Saved = TempName() & ".pol"
            ' "Yes" saves before opening, so the messages run prompt, save dialog, SaveSuccess and
            ' open dialog, which is why SaveSuccess sits at index 2.
            Dim Messages = AnswerDialogs(Sub() Form.btnOpen_1.PerformClick(), Answer("Yes"), Answer("Save", Saved), Answer("OK"), Answer("Open", First))
            Assert.Equal(MeltaBex.My.Resources.SaveSuccess, Messages(2))
            ' The saved header carries "^>" because opening Second checked both boxes.
            Assert.StartsWith("TWA/TWS^>" & vbTab, File.ReadLines(Saved).First())
            Assert.EndsWith(Path.GetFileNameWithoutExtension(First) & " [saved]", Form.Text)
            Assert.Equal(Speed(1, 6), PolarData(Form)(1, 6), 5)
        End Using
    End Sub

    <Fact>
    Sub OpenShowsTheReadErrorAndKeepsTheTable()
        Using Form = ShowMainForm(PolarFile(".pol", ""))
            Dim Before = CType(PolarData(Form).Clone(), Double(,))
            Dim Title = Form.Text
            Dim Bad = TempName() & ".pol"
            ' A header line without a tab is enough to make the read fail.
            File.WriteAllText(Bad, "a header without a tab" & vbCrLf)
            Dim Messages = AnswerDialogs(Sub() Form.btnOpen_1.PerformClick(), Answer("Open", Bad), Answer("OK"))
            ' Index 0 is the Open dialog, so the read error comes second, and the table and title
            ' keep their earlier state.
            Assert.Equal(MeltaBex.My.Resources.ReadError, Messages(1))
            Assert.Equal(Before, PolarData(Form))
            Assert.Equal(Title, Form.Text)
        End Using
    End Sub

    <Fact>
    Sub SaveWritesTheChosenFileTypeThatReadsBack()
        Using Form = ShowMainForm(PolarFile(".pol", "^"))
            TypeIntoCell(Form, 5, 12, Keys.Home, Keys.D3, Keys.D3)
            Dim Target = TempName()
            Form.tabControl.SelectedTab = Form.tabPolarDiagram
            ' Target has no extension, and filter index 1 makes the save append ".sgpf".
            Dim Messages = AnswerDialogs(Sub() Form.btnSave_2.PerformClick(), Answer("Save", Target, 1), Answer("OK"))
            Assert.Equal({MeltaBex.My.Resources.SaveFileDialog, MeltaBex.My.Resources.SaveSuccess}, Messages)
            Assert.StartsWith("TWA/TWS^" & vbTab, File.ReadLines(Target & ".sgpf").First())
            ' The title shows the name as typed, without the added extension.
            Assert.EndsWith(Path.GetFileName(Target) & " [saved]", Form.Text)
            Using Reopened = ShowMainForm(Target & ".sgpf")
                ' A second form opened on the written file must hold the same array, which proves
                ' the file reads back unchanged.
                Assert.Equal(PolarData(Form), PolarData(Reopened))
            End Using
        End Using
    End Sub

    <Fact>
    Sub SaveKeepsATypedExtension()
        Using Form = ShowMainForm()
            Dim Target = TempName()
            ' With filter index 0 and ".pol" already typed, the search for files starting with
            ' Target must find only Target.pol and no name with a second extension.
            AnswerDialogs(Sub() Form.btnSave_1.PerformClick(), Answer("Save", Target & ".pol", 0), Answer("OK"))
            Assert.Equal({Target & ".pol"}, Directory.GetFiles(Path.GetDirectoryName(Target), Path.GetFileName(Target) & "*"))
        End Using
    End Sub

    <Fact>
    Sub SaveShowsTheWriteErrorWhereItCannotWrite()
        Using Form = ShowMainForm(PolarFile(".pol", ""))
            TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D9)
            ' A new file can't be created under /proc, so the save fails with WriteError and the
            ' title stays marked unsaved.
            Dim Messages = AnswerDialogs(Sub() Form.btnSave_1.PerformClick(), Answer("Save", "/proc/boat"), Answer("OK"))
            Assert.Equal(MeltaBex.My.Resources.WriteError, Messages(1))
            Assert.EndsWith(" [not saved]", Form.Text)
        End Using
    End Sub

    <Fact>
    Sub HeaderFlagsFollowTheCheckBoxes()
        Using Form = ShowMainForm()
            Form.chkTWAExtrapolation.Checked = False
            Form.chkTWSExtrapolation.Checked = False
            ' Each checkbox adds its own flag straight after "TWA/TWS": "^" for TWA and ">" for
            ' TWS, or none when both are clear.
            Assert.StartsWith("TWA/TWS" & vbTab, CStr(CallMethod(Form, "SerializePolarData")))
            Form.chkTWAExtrapolation.Checked = True
            Form.chkTWSExtrapolation.Checked = True
            Assert.StartsWith("TWA/TWS^>" & vbTab, CStr(CallMethod(Form, "SerializePolarData")))
        End Using
    End Sub

    <Fact>
    Sub TitleMarksFollowTheFileNameAndTheEdits()
        Using Form = ShowMainForm()
            Form.chkTWAExtrapolation.Checked = False
            ' Before SetHeader has run, toggling a checkbox leaves the title without a saved or
            ' unsaved mark.
            Assert.DoesNotContain("[", Form.Text)
            CallMethod(Form, "SetHeader", False)
            Assert.EndsWith("  -  " & MeltaBex.My.Resources.NewPolar & " [not saved]", Form.Text)
            ' The title uses the file name without its folder or extension, so "/tmp/boat.sgpf"
            ' shows as "boat".
            SetField(Form, "m_PolarFileName", "/tmp/boat.sgpf")
            CallMethod(Form, "SetHeader", True)
            Assert.EndsWith("  -  boat [saved]", Form.Text)
            Form.chkTWAExtrapolation.Checked = True
            Assert.EndsWith("  -  boat [not saved]", Form.Text)
        End Using
    End Sub

    <Fact>
    Sub ShortFilesLoadTheirRowsAndMalformedOnesStopAtTheBadLine()
        Using Form = ShowMainForm()
            ' The file has only three data rows, and OpenAndLoadFile still returns True.
            SetField(Form, "m_PolarFileName", PolarFile(".pol", "", Rows:=3))
            Assert.True(CBool(CallMethod(Form, "OpenAndLoadFile", False)))
            Assert.Equal(Speed(5, 2), PolarData(Form)(5, 2), 5)
            ' Cells past the loaded rows read −0.00001, as PolarData(5, 7) shows.
            Assert.Equal(-0.00001, PolarData(Form)(5, 7), 5)

            Dim Bad = PolarFile(".pol", "", 0.5, Rows:=5)
            ' The file keeps its first three lines and gains a line with only three fields, which
            ' the loader rejects.
            File.WriteAllLines(Bad, File.ReadLines(Bad).Take(3).Concat({"20" & vbTab & "1.0" & vbTab & "2.0"}).ToArray())
            SetField(Form, "m_PolarFileName", Bad)
            Dim Loaded As Boolean = True
            Dim Messages = AnswerDialogs(Sub() Loaded = CBool(CallMethod(Form, "OpenAndLoadFile", False)), Answer("OK"))
            Assert.False(Loaded)
            Assert.Equal({MeltaBex.My.Resources.ReadError}, Messages)
            ' PolarData(16, 1) already holds the new file's 0.5-scaled value, while PolarData(16,
            ' 2) still matches the earlier file, so values read before the bad line stay and the
            ' rest are left as they were.
            Assert.Equal(Speed(16, 1, 0.5), PolarData(Form)(16, 1), 5)
            Assert.Equal(Speed(16, 2), PolarData(Form)(16, 2), 5)

            ' An empty file also makes the load return False and show ReadError.
            File.WriteAllText(Bad, String.Empty)
            Messages = AnswerDialogs(Sub() Loaded = CBool(CallMethod(Form, "OpenAndLoadFile", False)), Answer("OK"))
            Assert.False(Loaded)
            Assert.Equal({MeltaBex.My.Resources.ReadError}, Messages)
        End Using
    End Sub

End Class
