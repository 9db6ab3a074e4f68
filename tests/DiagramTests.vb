Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

''' <summary>
''' The polar diagram with its key, and the printed page.
''' </summary>
Public Class DiagramTests

    ''' <summary>
    ''' One GraphicsPath per curve drawn, read from the form's private list.
    ''' </summary>
    Private Shared Function Paths(Form As ObteVexPolarForm) As List(Of GraphicsPath)
        Return GetField(Of List(Of GraphicsPath))(Form, "m_ListOfPath")
    End Function

    <Fact>
    Sub DiagramDrawsOneCurvePerChosenSpeedAndRedrawsOnOpen()
        Using Form = ShowMainForm(PolarFile(".pol", ""))
            Form.tabControl.SelectedTab = Form.tabPolarDiagram
            Application.DoEvents()
            ' Seven curves for the speed range the form chooses when it opens.
            Assert.Equal(7, Paths(Form).Count)
            Form.cbxFrom_2.SelectedIndex = 0
            Assert.Equal("4 kn", Form.cbxTo_2.Items(0))
            Form.cbxTo_2.SelectedIndex = Form.cbxTo_2.Items.Count - 1
            ' Sixteen curves, which is the count of TWS entries from 4 to 60 kn.
            Assert.Equal(16, Paths(Form).Count)
            ' DrawToBitmap makes the plot and the key paint themselves, so their drawing code
            ' runs. No pixel is checked.
            Form.lblPolarPlot_2.DrawToBitmap(New Bitmap(Form.lblPolarPlot_2.Width, Form.lblPolarPlot_2.Height), Form.lblPolarPlot_2.ClientRectangle)
            Form.lblKey_2.DrawToBitmap(New Bitmap(Form.lblKey_2.Width, Form.lblKey_2.Height), Form.lblKey_2.ClientRectangle)

            ' Opening a second file, with every speed raised by 0.5, must recompute the maxima for
            ' the new table.
            AnswerDialogs(Sub() Form.btnOpen_2.PerformClick(), Answer("Open", PolarFile(".pol", "", 0.5)))
            ' Column 1 holds the speed. At TWS index 16 the highest downwind speed is the 180°
            ' value of the new file: Speed(16, 23, 0.5) = 46 + 1.6 + 0.5 = 48.1.
            Assert.Equal(Speed(16, 23, 0.5), GetField(Of Double(,))(Form, "m_MaxDownwind")(16, 1), 2)
        End Using
    End Sub

    <Fact>
    Sub PlotRangeScaleAndBestVmgFollowTheListsAndTheTable()
        Dim FilePath = PolarFile(".pol", "")
        ' Row 0, the header, is kept. On every other row field 4, the fifth field after the TWA
        ' field, is set to 0.0, so TWS index 3 has no speeds at all.
        IO.File.WriteAllLines(FilePath, IO.File.ReadLines(FilePath).Select(Function(Line, Row) If(Row = 0, Line, String.Join(vbTab, Line.Split(ControlChars.Tab).Select(Function(Field, Column) If(Column = 4, "0.0", Field))))).ToArray())
        Using Form = ShowMainForm(FilePath)
            Form.tabControl.SelectedTab = Form.tabPolarDiagram
            Form.cbxFrom_2.SelectedIndex = 2
            Form.cbxTo_2.SelectedIndex = 3
            ' With these two selections the plot covers TWS indices 3 to 6, which is the four
            ' curves counted next.
            Assert.Equal(3, GetField(Of Integer)(Form, "m_PlotStartIndex"))
            Assert.Equal(6, GetField(Of Integer)(Form, "m_PlotEndIndex"))
            Assert.Equal(4, Paths(Form).Count)
            ' Speed rises with both indices, so the greatest plotted speed is Speed(6, 23) = 46.6.
            ' Adding 0.5 gives 47.1, which rounds up to 48.
            Assert.Equal(Math.Ceiling(Speed(6, 23) + 0.5), GetField(Of Double)(Form, "m_MaxValue"))
            ' The scale is pixels per knot, so a speed of 48 reaches exactly half the plot's width
            ' from the centre.
            Assert.Equal(Form.lblPolarPlot_2.ClientSize.Width / 2 / Math.Ceiling(Speed(6, 23) + 0.5), GetField(Of Single)(Form, "m_Scale"), 3)
            Dim Upwind = GetField(Of Double(,))(Form, "m_MaxUpwind")
            Dim Downwind = GetField(Of Double(,))(Form, "m_MaxDownwind")
            ' The lowest point is the Bezier control point just before the 180 degree point: as low,
            ' and moved aside by the tension / 3 times the distance between the two 170 degree points.
            Dim Aside = 0.4 / 3 * 2 * Speed(6, 22) * Math.Sin(10 * Math.PI / 180)
            Assert.Equal(180 - Math.Atan2(Aside, Speed(6, 23)) * 180 / Math.PI, Downwind(6, 0), 1)
            Assert.Equal(Speed(6, 23), Downwind(6, 1), 2)
            ' TWS index 3 was zeroed above, so both its maxima stay at 0 for angle and speed.
            Assert.Equal({0.0, 0.0, 0.0, 0.0}, {Upwind(3, 0), Upwind(3, 1), Downwind(3, 0), Downwind(3, 1)})
        End Using
    End Sub

    <Fact>
    Sub PrintLaysOutOneLandscapePageWithTheTable()
        Using Form = ShowMainForm(PolarFile(".pol", ""))
            ' m_PrintDocument is a private property, not a field, so it is read with GetProperty
            ' instead of GetField.
            Dim Document = CType(Form.GetType().GetProperty("m_PrintDocument", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Form), PrintDocument)
            ' A preview controller renders each page to an image instead of sending it to a
            ' printer.
            Dim Preview As New PreviewPrintController()
            Document.PrintController = Preview
            AnswerDialogs(Sub() Form.btnPrint_1.PerformClick(), Answer("OK"))
            Dim Pages = Preview.GetPreviewPageInfo()
            Assert.Single(Pages)
            Assert.True(Document.DefaultPageSettings.Landscape)
            Using Page As New Bitmap(Pages(0).Image)
                ' Samples every second pixel over a 400 by 200 area starting at (60, 70). More
                ' than three distinct colours there means the table was drawn, not a blank page.
                Dim TableColors = (From X In Enumerable.Range(30, 200) From Y In Enumerable.Range(35, 100) Select Page.GetPixel(2 * X, 2 * Y)).Distinct().Count()
                Assert.True(TableColors > 3, $"{TableColors} colours where the table is printed")
            End Using
        End Using
    End Sub

End Class
