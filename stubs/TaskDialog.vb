' Stand-in for TaskDialog, TaskDialogPage, TaskDialogButton, TaskDialogButtonCollection and
' TaskDialogIcon, which exist only in Windows Forms for .NET 5 and later, not in .NET Framework 4.8
' or Mono. It shows the page as a plain modal dialog over its owner and returns the button clicked.
Imports System.Collections.ObjectModel

Public NotInheritable Class TaskDialog

    Public Shared Function ShowDialog(owner As IWin32Window, page As TaskDialogPage) As TaskDialogButton
        Dim Result As TaskDialogButton = Nothing
        ' Centred on the screen in this stub. The real TaskDialog.ShowDialog with only an owner
        ' and a page centres the dialog on its owner.
        Using Dlg As New Form With {.Text = page.Caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = page.AllowCancel,
                                    .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen,
                                    .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            Dim Layout As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(10)}
            If page.Icon IsNot Nothing Then Layout.Controls.Add(New PictureBox With {.Image = page.Icon.Icon.ToBitmap(), .SizeMode = PictureBoxSizeMode.AutoSize}, 0, 0)
            Layout.Controls.Add(New Label With {.Text = page.Heading, .AutoSize = True, .Font = New Font(Dlg.Font.FontFamily, 12), .ForeColor = Color.Navy}, 1, 0)
            Layout.Controls.Add(New Label With {.Text = page.Text, .AutoSize = True, .MaximumSize = New Size(400, 0)}, 1, 1)
            Dim ButtonPanel As New FlowLayoutPanel With {.AutoSize = True, .Anchor = AnchorStyles.Right}
            For Each PageButton In page.Buttons
                Dim DlgButton As New Button With {.Text = PageButton.Text}
                AddHandler DlgButton.Click, Sub()
                                                Result = PageButton
                                                Dlg.Close()
                                            End Sub
                ButtonPanel.Controls.Add(DlgButton)
                If PageButton Is page.DefaultButton Then Dlg.AcceptButton = DlgButton
            Next
            Layout.Controls.Add(ButtonPanel, 1, 2)
            Dlg.Controls.Add(Layout)
            Dlg.ShowDialog(owner)
        End Using
        ' Closing without a button gives Nothing in this stub. The real TaskDialog returns
        ' TaskDialogButton.Cancel then.
        Return Result
    End Function

End Class

Public Class TaskDialogPage
    Public Property Icon As TaskDialogIcon
    Public Property Caption As String
    Public Property Heading As String
    Public Property Text As String
    ''' <summary>
    ''' Whether the dialog can be closed without a button; it then returns Nothing.
    ''' </summary>
    Public Property AllowCancel As Boolean
    Public Property Buttons As New TaskDialogButtonCollection
    Public Property DefaultButton As TaskDialogButton
End Class

Public Class TaskDialogButton
    Public Shared ReadOnly Property Yes As New TaskDialogButton("&Yes")
    Public Shared ReadOnly Property No As New TaskDialogButton("&No")

    Public ReadOnly Property Text As String

    Private Sub New(Text As String)
        Me.Text = Text
    End Sub

    Public Shared Operator =(Left As TaskDialogButton, Right As TaskDialogButton) As Boolean
        Return Left Is Right
    End Operator

    Public Shared Operator <>(Left As TaskDialogButton, Right As TaskDialogButton) As Boolean
        Return Left IsNot Right
    End Operator
End Class

Public Class TaskDialogButtonCollection
    Inherits Collection(Of TaskDialogButton)
End Class

Public Class TaskDialogIcon
    Public Shared ReadOnly Property Information As New TaskDialogIcon(SystemIcons.Information)

    Public ReadOnly Property Icon As Icon

    Private Sub New(Icon As Icon)
        Me.Icon = Icon
    End Sub
End Class
