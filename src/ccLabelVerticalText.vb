Imports System.ComponentModel

''' <summary>
''' A Label that paints TextVertical turned by a quarter turn, read from the bottom up or from the
''' top down.
''' </summary>
<DesignerCategory("")>
Public Class ccLabelVerticalText
    Inherits Label

    Public Enum TextDrawMode
        BottomUp
        TopDown
    End Enum

    Private m_TextVertical As String = String.Empty
    Private m_DrawMode As TextDrawMode = TextDrawMode.BottomUp
    Private ReadOnly m_StringFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

    <Category("Appearance")>
    <DefaultValue("")>
    Public Property TextVertical As String
        Get
            Return m_TextVertical
        End Get
        Set(value As String)
            m_TextVertical = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(TextDrawMode.BottomUp)>
    Public Property DrawMode As TextDrawMode
        Get
            Return m_DrawMode
        End Get
        Set(value As TextDrawMode)
            m_DrawMode = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        With e.Graphics
            ' Turn around the centre, so the text box is the label with width and height swapped.
            .TranslateTransform(ClientSize.Width / 2.0F, ClientSize.Height / 2.0F)
            .RotateTransform(If(m_DrawMode = TextDrawMode.BottomUp, -90.0F, 90.0F))
            Dim TextRect As New RectangleF(-ClientSize.Height / 2.0F, -ClientSize.Width / 2.0F, ClientSize.Height, ClientSize.Width)
            Using TextBrush As New SolidBrush(ForeColor)
                .DrawString(m_TextVertical, Font, TextBrush, TextRect, m_StringFormat)
            End Using
            .ResetTransform()
        End With
    End Sub

End Class
