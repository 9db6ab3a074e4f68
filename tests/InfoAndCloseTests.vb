Imports System.IO
Imports System.Threading

''' <summary>
''' The info tab, closing the main window, and MsgBox.
''' </summary>
Public Class InfoAndCloseTests

    <Fact>
    Sub InfoTabShowsTheProgramAndKeepsAutoUpdateInTheSettings()
        Dim UICulture = Thread.CurrentThread.CurrentUICulture
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("fr-FR")
        Try
            Using Form = ShowMainForm()
                Assert.Equal(MeltaBex.My.Application.Info.Title, Form.lblTitle_3.Text)
                Assert.Equal("Version 1.0", Form.lblVersion_3.Text)
                Assert.Equal(MeltaBex.My.Resources.FrenchUI & vbCrLf & MeltaBex.My.Application.Info.Copyright, Form.lblCopyright_3.Text)
                ' Toggling the box must write the setting at once, before the form closes.
                Form.chkAutoUpdate.Checked = Not MeltaBex.My.Settings.AutoUpdate
                Assert.Equal(Form.chkAutoUpdate.Checked, MeltaBex.My.Settings.AutoUpdate)
                Dim Link = Form.lblWWW_3.Links(0)
                ' OnLinkClicked is protected, so it is called by reflection. The message shown is
                ' the link data in quotes followed by the notavailable text.
                Dim Messages = AnswerDialogs(Sub() CallMethod(Form.lblWWW_3, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Link)), Answer("OK"))
                Assert.Equal({$"""{Link.LinkData}"" {MeltaBex.My.Resources.notavailable}"}, Messages)
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = UICulture
        End Try
    End Sub

    <Fact>
    Sub CloseAsksAboutUnsavedChangesFromAnyTab()
        Dim Form = ShowMainForm(PolarFile(".pol", ""))
        ' Typing over one cell makes unsaved changes, so closing asks about saving.
        TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D9)
        Form.tabControl.SelectedTab = Form.tabInfo
        Dim Cells = Form.lpPolarData.Controls.Count
        ' Cancel keeps the form open, and the unchanged control count shows the table was not
        ' rebuilt.
        Assert.Equal({MeltaBex.My.Resources.SaveError}, AnswerDialogs(AddressOf Form.Close, Answer("Cancel")))
        Assert.True(Form.Visible)
        Assert.Equal(Cells, Form.lpPolarData.Controls.Count)
        Dim Saved = TempName() & ".pol"
        ' The answers come in order: Yes to saving, the save dialog with the file name, then OK on
        ' the dialog that follows.
        AnswerDialogs(AddressOf Form.Close, Answer("Yes"), Answer("Save", Saved), Answer("OK"))
        Assert.True(Form.IsDisposed)
        Assert.True(File.Exists(Saved))

        Form = ShowMainForm(Saved)
        TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D8)
        AnswerDialogs(AddressOf Form.Close, Answer("No"))
        Assert.True(Form.IsDisposed)
        Assert.Equal("98.1", File.ReadLines(Saved).ElementAt(20).Split(ControlChars.Tab)(2).Trim())
    End Sub

    <Fact>
    Sub CloseOffersTheUpdateAndYesStartsTheInstaller()
        Dim Installed = TempName()
        Dim Installer = TempName() & ".sh"
        ' The installer is a shell script that creates a marker file when it runs, made executable
        ' with chmod; this test needs a Unix-like system.
        File.WriteAllText(Installer, $"#!/bin/sh{vbLf}touch {Installed}{vbLf}")
        Process.Start("chmod", $"+x {Installer}").WaitForExit()
        ' A non-empty UpdatePath stands for an update found at start-up, so closing offers it.
        MeltaBex.My.GlobalVariables.UpdatePath = Installer
        Try
            Dim Form = ShowMainForm()
            ' With no unsaved changes the update offer is the only dialog, captioned with the
            ' assembly name.
            Assert.Equal({MeltaBex.My.Application.Info.AssemblyName}, AnswerDialogs(AddressOf Form.Close, Answer("No")))
            Form = ShowMainForm()
            TypeIntoCell(Form, 2, 20, Keys.Home, Keys.D9)
            ' Cancel on the save question stops the close, so the update offer never appears and
            ' the second answer goes unused.
            Assert.Equal({MeltaBex.My.Resources.SaveError}, AnswerDialogs(AddressOf Form.Close, Answer("Cancel"), Answer("No")))
            Assert.True(Form.Visible AndAlso Not Form.IsDisposed)
            Assert.Equal({MeltaBex.My.Resources.SaveError, MeltaBex.My.Application.Info.AssemblyName}, AnswerDialogs(AddressOf Form.Close, Answer("No"), Answer("No")))
            Form = ShowMainForm()
            ' Yes starts the installer as a separate process, so the test waits up to five seconds
            ' for its marker file.
            AnswerDialogs(AddressOf Form.Close, Answer("Yes"))
            Assert.True(SpinWait.SpinUntil(Function() File.Exists(Installed), 5000))
        Finally
            ' UpdatePath is shared for the whole run and must be cleared for later tests.
            MeltaBex.My.GlobalVariables.UpdatePath = String.Empty
        End Try
    End Sub

    <Fact>
    Sub MsgBoxReturnsTheButtonClicked()
        Dim Result As DialogResult
        Dim Messages = AnswerDialogs(Sub() Result = MsgBox.Show("Text", "Caption", MessageBoxButtons.YesNoCancel), Answer("No"))
        Assert.Equal(DialogResult.No, Result)
        Assert.Equal({"Text"}, Messages)
    End Sub

End Class
