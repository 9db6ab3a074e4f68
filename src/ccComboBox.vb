Imports System.ComponentModel

''' <summary>
''' A ComboBox that draws its own items, centred, in the control's font and colours.
''' </summary>
<DesignerCategory("")>
Public Class ccComboBox
    Inherits ComboBox

    Private ReadOnly m_StringFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            ' The selected item takes the highlight text colour on the highlight background.
            Dim TextColor As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, SystemColors.HighlightText, ForeColor)
            Using TextBrush As New SolidBrush(TextColor)
                e.Graphics.DrawString(GetItemText(Items(e.Index)), e.Font, TextBrush, e.Bounds, m_StringFormat)
            End Using
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

End Class
