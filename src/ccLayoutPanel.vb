Imports System.ComponentModel

''' <summary>
''' A TableLayoutPanel whose layout can be held back while many cells change. BeginUpdate and
''' EndUpdate calls nest; the layout runs once when the outermost EndUpdate is reached.
''' </summary>
<DesignerCategory("")>
Public Class ccLayoutPanel
    Inherits TableLayoutPanel

    Public Sub BeginUpdate()
        SuspendLayout()
    End Sub

    Public Sub EndUpdate()
        ResumeLayout(True)
    End Sub

End Class
