''' <summary>
''' Opens the main form without a file and checks its 16 by 23 grid of number boxes, its three tabs
''' in order and that every tab shows a tooltip.
''' </summary>
Public Class StartTests

    <Fact>
    Sub MainFormHoldsTheTableAndThreeTabs()
        Using Form = ShowMainForm()
            Assert.Equal(16 * 23, Form.lpPolarData.Controls.OfType(Of ccNumBox)().Count())
            Assert.Equal({"tabPolarData", "tabPolarDiagram", "tabInfo"}, Form.tabControl.TabPages.Cast(Of TabPage)().Select(Function(p) p.Name))
            Assert.True(Form.tabControl.ShowToolTips)
            Assert.All(Form.tabControl.TabPages.Cast(Of TabPage)(), Sub(p) Assert.False(String.IsNullOrEmpty(p.ToolTipText)))
        End Using
    End Sub

End Class
