Imports System.ComponentModel

''' <summary>
''' An empty designer category keeps Visual Studio from opening this class in the designer.
''' </summary>
<DesignerCategory("")>
Public Class ccTabControl
    Inherits TabControl

    Private ReadOnly m_StringFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}   'Custom text alignment

    Public Sub New()
        ' Without owner draw, OnDrawItem is never raised and the painting below is ignored.
        DrawMode = TabDrawMode.OwnerDrawFixed   'Enable overriding tab drawing
        SizeMode = TabSizeMode.Fixed            'Needed to have the tabs with consistent size
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)

        Dim oTabPage = TabPages(e.Index)            'Get the tab to draw
        Dim oBackColor = e.BackColor                'Default color
        ' The selected tab takes its page's colour so it merges with the page body.
        If e.Index = SelectedIndex Then oBackColor = oTabPage.BackColor     'Draw the background in the color of the selected tab

        Using oBrush As Brush = New SolidBrush(oBackColor)
            e.Graphics.FillRectangle(oBrush, e.Bounds)  'Fill the background of the complete control tab
        End Using

        'Draw the text
        Dim oRect = New Rectangle(e.Bounds.X, e.Bounds.Y + 3, e.Bounds.Width, e.Bounds.Height - 3)
        ' The text area is shifted 3 pixels down, and m_StringFormat centres the text both ways.
        Using oBrush As Brush = New SolidBrush(oTabPage.ForeColor)
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            e.Graphics.DrawString(oTabPage.Text, e.Font, oBrush, oRect, m_StringFormat)
        End Using

    End Sub

End Class
