Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Globalization

''' <summary>
''' Polar table editor. m_PolarData holds one boat speed per TWS and TWA index, and the title bar
''' doubles as the unsaved-changes flag.
''' </summary>
Public Class ObteVexPolarForm

#Region "Variables & Objects"

    ''' <summary>
    ''' First index is the TWS index (0 to 16), second the TWA index (0 to 23); grid cell (c, r)
    ''' maps to (c - 1, r - 1).
    ''' </summary>
    Private ReadOnly m_PolarData(16, 23) As Double
    ''' <summary>
    ''' Per TWS index: (i, 0) is the best upwind angle in degrees and (i, 1) its VMG in knots,
    ''' filled by CalcPaintData. m_MaxDownwind holds the same for downwind.
    ''' </summary>
    Private ReadOnly m_MaxUpwind(16, 2) As Double
    Private ReadOnly m_MaxDownwind(16, 2) As Double
    ''' <summary>
    ''' Per TWA index, so TWA must have as many entries as m_PolarData's second dimension, 24.
    ''' </summary>
    Private ReadOnly m_Sine(AppConstants.TWA.Count - 1) As Double
    Private ReadOnly m_Cosine(AppConstants.TWA.Count - 1) As Double
    Private m_OffsetX As Single
    Private m_OffsetY As Single
    Private m_MaxValue As Double
    Private m_Scale As Single
    Private m_PlotStartIndex As Integer
    Private m_PlotEndIndex As Integer
    ''' <summary>
    ''' One path per plotted TWS from m_PlotStartIndex on, rebuilt by CalcPaintData.
    ''' </summary>
    Private ReadOnly m_ListOfPath As New List(Of GraphicsPath)
    Private m_PolarFileName As String = String.Empty
    ''' <summary>
    ''' First tab-separated field of the file header; ^ and &gt; in it flag the two extrapolations.
    ''' </summary>
    Private m_FirstElement As String
    Private WithEvents m_PrintDocument As New PrintDocument

#End Region

#Region "Events Handling"

    ''' <summary>
    ''' Event procedure that occurs when the form is first loaded.
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnLoad(e As EventArgs)
        ' The array is filled before LoadPolarDataTab, whose checkbox changes already run the
        ' extrapolation over m_PolarData.
        MyBase.OnLoad(e)
        'Initialize array
        For row As Integer = 1 To m_PolarData.GetUpperBound(0)
            For col As Integer = 1 To m_PolarData.GetUpperBound(1)
                ' Index 0 in both dimensions stays 0. The small negative placeholder differs from
                ' 0, so typing 0 into an untouched cell still counts as an edit in
                ' All_NumBox_Validated.
                m_PolarData(row, col) = -0.00001
            Next col
        Next row
        'Initialize controls
        LoadPolarDataTab()
        LoadDiagramTab()
        LoadInfoTab()
        'Set tab tooltip text
        tabPolarData.ToolTipText = My.Resources.ToolTipTabPolarData
        tabPolarDiagram.ToolTipText = My.Resources.ToolTipTabPolarDiagram
        tabInfo.ToolTipText = My.Resources.ToolTipTabInfo
        'Calculate cosine and sine values
        For m As Integer = 0 To AppConstants.TWA.Length - 1
            ' Degrees to radians. These tables are filled after LoadDiagramTab, whose combo box
            ' selections already build paths. Those early paths have every point at the centre
            ' until CalcPaintData runs again on switching to the diagram tab.
            m_Sine(m) = Math.Sin(AppConstants.TWA(m) / (180.0 / Math.PI))
            m_Cosine(m) = Math.Cos(AppConstants.TWA(m) / (180.0 / Math.PI))
        Next
    End Sub

    ''' <summary>
    ''' Executes when the form is first displayed.
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        If My.Application.CommandLineArgs.Count > 0 Then
            'Try to retrieve filename from command line arguments
            Dim FileName As String = My.Application.CommandLineArgs.First().Trim()
            'If File exists with an appropriate extension...
            If IO.File.Exists(FileName) AndAlso (FileName.EndsWith(".pol") Or FileName.EndsWith(".sgpf")) Then
                'Try to open and read text file
                m_PolarFileName = FileName
                If OpenAndLoadFile(False) Then
                    'Show data in tab1
                    ShowPolarData()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Executes when the form is moved.
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnMove(e As EventArgs)
        MyBase.OnMove(e)
        ' Compares the selected index with the page's TabIndex. This holds only while each page's
        ' TabIndex equals its position in tabControl.
        If tabControl.SelectedIndex = tabPolarDiagram.TabIndex Then
            lblPolarPlot_2.Invalidate()
            lblKey_2.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Executes prior to the form closing.
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        'If file is not saved, ask for saving
        If Me.Text.Contains(My.Resources.notsaved) Then
            'Ask user if data should be saved
            Select Case MsgBox.Show(My.Resources.SaveError, My.Application.Info.Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                ' Closing goes ahead after the save attempt whatever its outcome; only Cancel
                ' keeps the form open.
                Case DialogResult.Yes
                    'Yes, save file
                    btnSave_Click(btnSave_1, EventArgs.Empty)
                Case DialogResult.Cancel
                    'Cancel, do not quit
                    e.Cancel = True
                Case Else
                    'Do not write to file
            End Select
        End If
        MyBase.OnFormClosing(e)
        ' Show dialog box to update the app
        If Not e.Cancel AndAlso Not String.IsNullOrEmpty(My.GlobalVariables.UpdatePath) Then
            ' The update prompt runs after the base handler. The form is hidden first, so only the
            ' dialog remains on screen.
            Me.Visible = False
            ' Create a new TaskDialogPage
            Dim NewPage = New TaskDialogPage With {
                    .Icon = TaskDialogIcon.Information,
                    .Caption = My.Application.Info.AssemblyName,
                    .Heading = My.Resources.InfoUpdate,
                    .Text = My.Resources.UpdateQuestion1 & Space(1) & My.GlobalVariables.UpdateDate.ToShortDateString() & Space(1) & My.Resources.UpdateQuestion2,
                    .AllowCancel = True,
                    .Buttons = New TaskDialogButtonCollection From {TaskDialogButton.Yes, TaskDialogButton.No},
                    .DefaultButton = TaskDialogButton.Yes
                }
            ' Show the dialog
            Dim result = TaskDialog.ShowDialog(Me, NewPage)
            ' Handle the result
            If result = TaskDialogButton.Yes Then
                ' On .NET, Process.Start(String) does not use the shell, so UpdatePath has to name
                ' an executable file.
                Process.Start(My.GlobalVariables.UpdatePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Change event procedure for 'tabControl'.
    ''' </summary>
    Private Sub tabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabControl.SelectedIndexChanged
        If tabControl.SelectedIndex = tabPolarDiagram.TabIndex Then
            ' Recalculated on every switch, because the data may have been edited on the table tab
            ' and the paths depend on the plot size.
            CalcPaintData()
            lblPolarPlot_2.Invalidate()
            lblKey_2.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Click event procedure for btnOpen
    ''' </summary>
    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles btnOpen_1.Click, btnOpen_2.Click
        If Me.Text.Contains(My.Resources.notsaved) Then
            Select Case MsgBox.Show(My.Resources.SaveError, My.Application.Info.Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                ' After Yes the open continues whether or not the save went through.
                Case DialogResult.Yes
                    'Save file now
                    btnSave_Click(btnSave_1, EventArgs.Empty)
                Case DialogResult.Cancel
                    'Do not quit
                    Exit Sub
            End Select
        End If
        'Try to open and read text file
        If OpenAndLoadFile(True) Then
            'Show data in tab 1
            ShowPolarData()
            ' btnOpen_2 sits on the diagram tab, which is already visible, so the plot is rebuilt
            ' here. The table tab rebuilds it on the next tab switch.
            If sender Is btnOpen_2 Then
                CalcPaintData()
                lblPolarPlot_2.Invalidate()
                lblKey_2.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click event procedure for btnSave_1 and btnSave_2.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave_1.Click, btnSave_2.Click
        'Try to save file
        If GetFileNameToSave() Then
            ' GetFileNameToSave always shows the dialog, so each save works like Save As. Only a
            ' written file clears the unsaved mark.
            If SaveFile() Then
                SetHeader(True)
                MsgBox.Show(My.Resources.SaveSuccess, My.Application.Info.Title,
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click event procedure for btnPrint_1 and btnPrint_2.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint_1.Click, btnPrint_2.Click
        'Display print dialog
        Dim PrintDlg As New PrintDialog With {.Document = m_PrintDocument, .AllowPrintToFile = False, .AllowSomePages = False, .UseEXDialog = True}
        PrintDlg.PrinterSettings.Copies = 1
        m_PrintDocument.DefaultPageSettings.Landscape = True
        If PrintDlg.ShowDialog(Me) = DialogResult.OK Then
            'Print document
            Try
                m_PrintDocument.Print()
            Catch ex As Exception
                MessageBox.Show(ex.Message & " " & ex.Data.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Event fired when printing begins.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnBeginPrint(sender As Object, e As PrintEventArgs) Handles m_PrintDocument.BeginPrint
        With m_PrintDocument
            'Set DocumentName
            .DocumentName = Application.ProductName
            'Set default margins
            .DefaultPageSettings.Margins = New Margins(30, 30, 20, 10)
            'Set page orientation
            .DefaultPageSettings.Landscape = True
        End With
        'Calculate paint data
        CalcPaintData()
        ' The page is built from screenshots of lblPolarPlot_2 and lblKey_2, so their paths and
        ' VMG values must be current before printing.
        lblPolarPlot_2.Invalidate()
        lblKey_2.Invalidate()
    End Sub

    ''' <summary>
    ''' Event raised when a page is to be printed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnPrintPage(sender As Object, e As PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        With e.Graphics
            'Define an area in page margins
            Dim PrintingArea As Rectangle = e.MarginBounds
            ' Trims a bit over two hard margins from each dimension. Example: HardMarginX 18
            ' removes CInt(37.8) = 38 from the width.
            PrintingArea.Width -= CInt(e.PageSettings.HardMarginX * 2.1F)
            PrintingArea.Height -= CInt(e.PageSettings.HardMarginY * 2.1F)

            'Get Header bounding box rectangle
            Dim HeaderBox As Rectangle
            Using TitleFont As New Font("Segoe UI", 11, FontStyle.Bold)
                Using InfoFont As New Font("Segoe UI", 8, FontStyle.Regular)
                    Dim HeaderStringFormat As New StringFormat With {.Alignment = StringAlignment.Near,
                                                                     .LineAlignment = StringAlignment.Near}
                    .DrawString(My.Application.Info.ProductName, TitleFont, Brushes.Black, PrintingArea, HeaderStringFormat)
                    HeaderStringFormat.Alignment = StringAlignment.Center
                    .DrawString(IO.Path.GetFileNameWithoutExtension(m_PolarFileName), TitleFont, Brushes.Black, PrintingArea, HeaderStringFormat)
                    HeaderStringFormat.LineAlignment = StringAlignment.Far
                    HeaderStringFormat.Alignment = StringAlignment.Near
                    .DrawString(My.Application.Info.Copyright, InfoFont, Brushes.DarkGray, PrintingArea, HeaderStringFormat)
                    HeaderStringFormat.Alignment = StringAlignment.Far
                    .DrawString(Date.Now.Date.ToString("d", My.Application.UICulture), InfoFont, Brushes.DarkGray, PrintingArea, HeaderStringFormat)
                    ' HeaderBox is the area between them: two title-font lines off the top and two
                    ' info-font lines off the bottom. Example: heights 20 and 15 move Y down 40
                    ' and cut the height by 70.
                    HeaderBox = PrintingArea
                    HeaderBox.Y += 2 * (CInt(TitleFont.GetHeight(e.Graphics)))
                    HeaderBox.Height -= 2 * (CInt(TitleFont.GetHeight(e.Graphics))) + 2 * (CInt(InfoFont.GetHeight(e.Graphics)))
                End Using
            End Using

            'Draw lblPolarPlot
            Me.SuspendLayout()
            ' Captured on white without a border, then restored to the designer values ControlDark
            ' and FixedSingle. Both places must change together.
            lblPolarPlot_2.BackColor = Color.White
            lblPolarPlot_2.BorderStyle = BorderStyle.None
            Dim PolarPlotRectangle As Rectangle = New Rectangle() 'bounds for lblPolarplot
            ' A square 45% of the header width, anchored to the bottom right corner.
            PolarPlotRectangle.Width = CInt(HeaderBox.Width * 0.45)
            PolarPlotRectangle.Height = CInt(HeaderBox.Width * 0.45)
            PolarPlotRectangle.X = HeaderBox.Right - PolarPlotRectangle.Width - 1
            PolarPlotRectangle.Y = HeaderBox.Bottom - PolarPlotRectangle.Height - 1
            Using PlotShot = Screenshot(lblPolarPlot_2)
                e.Graphics.DrawImage(PlotShot, PolarPlotRectangle)
            End Using
            lblPolarPlot_2.BorderStyle = BorderStyle.FixedSingle
            lblPolarPlot_2.BackColor = SystemColors.ControlDark
            lblPolarPlot_2.Invalidate()
            Me.ResumeLayout()

            'Draw lpPolarData
            Dim PolarDataRectangle As Rectangle = New Rectangle() 'bounds for lpPolarData
            PolarDataRectangle.X = HeaderBox.X + 1
            PolarDataRectangle.Y = HeaderBox.Y + 1
            PolarDataRectangle.Width = CInt(HeaderBox.Width * 0.65)
            ' Height follows the panel's aspect ratio: a 1200 x 500 panel drawn 650 wide is 271
            ' high.
            PolarDataRectangle.Height = CInt(lpPolarData.Height / lpPolarData.Width * PolarDataRectangle.Width)
            Using DataShot = Screenshot(lpPolarData)
                e.Graphics.DrawImage(DataShot, PolarDataRectangle)
            End Using
            'add a small border around the Polar Data Table
            Dim PolarDataBorder As Rectangle = New Rectangle()
            PolarDataBorder.X = PolarDataRectangle.X - 1
            PolarDataBorder.Y = PolarDataRectangle.Y - 1
            PolarDataBorder.Width = PolarDataRectangle.Width + 1
            PolarDataBorder.Height = PolarDataRectangle.Height + 1
            e.Graphics.DrawRectangle(Pens.DarkGray, PolarDataBorder)

            ' Draw Logo
            Dim LogoRectangle As Rectangle = New Rectangle 'bounds for the logo
            LogoRectangle.Y = HeaderBox.Y
            ' A square 5% of the header width in the top right corner.
            LogoRectangle.Width = CInt(HeaderBox.Width * 0.05)
            LogoRectangle.Height = CInt(HeaderBox.Width * 0.05)
            LogoRectangle.X = HeaderBox.Right - LogoRectangle.Width
            Using LogoIcon As New Icon(My.Resources.ObteVexNew, 256, 256), LogoBitmap As Bitmap = LogoIcon.ToBitmap()
                e.Graphics.DrawImage(LogoBitmap, LogoRectangle)
            End Using

            'Draw Key
            Dim KeyRectangle As Rectangle = New Rectangle 'bounds for lblKey
            ' The key starts 3% of the header height below the table and runs to the bottom. It
            ' keeps lblKey_2's aspect ratio and ends the same 3% gap left of the plot.
            KeyRectangle.Y = CInt(PolarDataRectangle.Bottom + HeaderBox.Height * 0.03)
            KeyRectangle.Height = HeaderBox.Bottom - KeyRectangle.Y
            KeyRectangle.Width = CInt((CSng(KeyRectangle.Height) / CSng(lblKey_2.Height)) * CSng(lblKey_2.Width))
            KeyRectangle.X = CInt(PolarPlotRectangle.X - (HeaderBox.Height * 0.03) - KeyRectangle.Width)
            Me.SuspendLayout()
            ' lblKey_Paint draws no background, so BackColor decides the captured background;
            ' SystemColors.Control is restored afterwards.
            lblKey_2.BackColor = Color.White
            Using KeyShot = Screenshot(lblKey_2)
                e.Graphics.DrawImage(KeyShot, KeyRectangle)
            End Using
            lblKey_2.BackColor = SystemColors.Control
            Me.ResumeLayout()

            'No more pages to print
            e.HasMorePages = False
        End With
    End Sub

    ''' <summary>
    ''' Event procedure for getting the focus of a numeric box.
    ''' </summary>
    ''' <param name="sender">ccNumBox</param>
    ''' <param name="e"></param>
    Public Sub All_NumBox_Enter(sender As Object, e As EventArgs)
        ' Headers sit in grid rows 1 and RowCount-2 and columns 1 and ColumnCount-2, so both
        ' header and footer of the cell's row and column are coloured. Those cells must hold
        ' Labels, as LoadPolarDataTab places them.
        Dim NumBox As ccNumBox = CType(sender, ccNumBox)
        Dim CellPos As TableLayoutPanelCellPosition = Me.lpPolarData.GetCellPosition(NumBox)
        'Highlight active text box.
        'First change properties of active box
        NumBox.ForeColor = Color.Blue
        NumBox.BackColor = Color.AliceBlue
        'Then highlight corresponding headers
        CType(Me.lpPolarData.GetControlFromPosition(1, CellPos.Row), Label).ForeColor = Color.Blue
        CType(Me.lpPolarData.GetControlFromPosition(Me.lpPolarData.ColumnCount - 2, CellPos.Row), Label).ForeColor = Color.Blue
        CType(Me.lpPolarData.GetControlFromPosition(CellPos.Column, 1), Label).ForeColor = Color.Blue
        CType(Me.lpPolarData.GetControlFromPosition(CellPos.Column, Me.lpPolarData.RowCount - 2), Label).ForeColor = Color.Blue
    End Sub

    ''' <summary>
    ''' Event procedure for loosing the focus of a numeric box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub All_NumBox_Leave(sender As Object, e As EventArgs)
        ' Undoes All_NumBox_Enter for the same four labels.
        Dim NumBox As ccNumBox = CType(sender, ccNumBox)
        Dim CellPos As TableLayoutPanelCellPosition = Me.lpPolarData.GetCellPosition(NumBox)
        'Set properties back to default values
        'First change properties back to their defaults
        NumBox.ForeColor = SystemColors.ControlText
        NumBox.BackColor = SystemColors.Window
        'Then the corresponding headers
        CType(Me.lpPolarData.GetControlFromPosition(1, CellPos.Row), Label).ForeColor = SystemColors.ControlText
        CType(Me.lpPolarData.GetControlFromPosition(Me.lpPolarData.ColumnCount - 2, CellPos.Row), Label).ForeColor = SystemColors.ControlText
        CType(Me.lpPolarData.GetControlFromPosition(CellPos.Column, 1), Label).ForeColor = SystemColors.ControlText
        CType(Me.lpPolarData.GetControlFromPosition(CellPos.Column, Me.lpPolarData.RowCount - 2), Label).ForeColor = SystemColors.ControlText
    End Sub

    ''' <summary>
    ''' Event procedure.
    ''' </summary>
    ''' <param name="sender">ccNumBox</param>
    ''' <param name="e">EventArgs</param>
    Public Sub All_NumBox_Validated(sender As Object, e As EventArgs)
        Dim NumBox As ccNumBox = CType(sender, ccNumBox)
        Dim CellPos As TableLayoutPanelCellPosition = Me.lpPolarData.GetCellPosition(NumBox)
        ' A cleared box has no value and leaves the array unchanged.
        If NumBox.Number.HasValue Then
            'Update polar data array if control is validated
            If NumBox.Number.Value <> Me.m_PolarData(CellPos.Column - 1, CellPos.Row - 1) Then
                'Number box control was edited
                Me.m_PolarData(CellPos.Column - 1, CellPos.Row - 1) = NumBox.Number.Value
                'If TWA = 50 then extrapolate what the best boat speed is for all non-user defined TWAs
                If CellPos.Row = 7 Then
                    'row where TWA = 50
                    If CellPos.Column < 13 Then
                        ' An edit in row 7 re-derives rows 2 to 6 of the same column, but only for
                        ' columns below 13.
                        ExtrapolateBestBoatSpeed(,, 6, CellPos.Column, CellPos.Column)
                    End If
                End If
                ' Column 12 (array column 11) is the TWS base, so an edit here re-derives columns
                ' 13 to 17 of the same row. A cell in row 7 and column 12 triggers both calls.
                If CellPos.Column = 12 Then
                    'column where TWS = 35 kn
                    ExtrapolateBestBoatSpeed(, CellPos.Row, CellPos.Row, 13, 17)
                End If
                SetHeader(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checked change event procedure for 'chkTWAExtrapolation' &amp; 'chkTWSExtrapolation' controls.
    ''' </summary>
    Private Sub chkExtrapolation_CheckedChanged(sender As Object, e As EventArgs) Handles chkTWAExtrapolation.CheckedChanged, chkTWSExtrapolation.CheckedChanged
        Dim Control As CheckBox = CType(sender, CheckBox)
        'See "Best Practices for Using Windows Forms" in the MSDN library
        Control.TabStop = False
        If Control Is chkTWAExtrapolation Then
            ' TWA box: rows 2 to 6 of columns 2 to 12. TWS box: columns 13 to 17 of every row.
            ExtrapolateBestBoatSpeed(Control, 2, 6, 2, 12)
        Else
            ExtrapolateBestBoatSpeed(Control, 2, 24, 13, 17)
        End If
        ' Only a title already tagged by SetHeader is switched to not saved. ShowPolarData toggles
        ' these boxes and ends with SetHeader(True), so loading a file leaves the title saved.
        If Text.Contains("["c) Then SetHeader(False)
    End Sub

    ''' <summary>
    ''' Selected index change event procedure for 'cbxFrom_2' &amp; 'cbxTo_2'.
    ''' </summary>
    Private Sub cbxAll_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTo_2.SelectedIndexChanged, cbxFrom_2.SelectedIndexChanged
        If sender Is cbxFrom_2 Then
            Dim OldTWS As Object = cbxTo_2.SelectedItem
            cbxTo_2.Items.Clear()
            For TWS As Integer = cbxFrom_2.SelectedIndex + 1 To AppConstants.TWS.Length - 1
                cbxTo_2.Items.Add(AppConstants.TWS(TWS).ToString("0 kn"))
            Next
            Dim index As Integer
            If OldTWS Is Nothing Then
                index = cbxTo_2.Items.IndexOf("35 kn")
            Else
                index = cbxTo_2.Items.IndexOf(OldTWS)
            End If
            If index > 0 Then
                cbxTo_2.SelectedIndex = index
            Else
                cbxTo_2.SelectedIndex = 0
            End If
        Else
            CalcPaintData()
            lblPolarPlot_2.Invalidate()
            lblKey_2.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Paint event procedure for 'lblPolarPlot'.
    ''' </summary>
    Private Sub lblPolarPlot_Paint(sender As Object, e As PaintEventArgs) Handles lblPolarPlot_2.Paint
        Dim LabelFont As New Font("Segoe UI", 7, FontStyle.Bold, GraphicsUnit.Point)
        Dim LabelFormat As New StringFormat With {.Alignment = StringAlignment.Center,
                                                  .LineAlignment = StringAlignment.Center}
        With e.Graphics
            .SmoothingMode = SmoothingMode.HighQuality
            .InterpolationMode = InterpolationMode.HighQualityBicubic
            .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            .PixelOffsetMode = PixelOffsetMode.HighQuality
            'draw background
            Dim EllipseRectangle As Rectangle = New Rectangle(lblPolarPlot_2.ClientRectangle.X,
                                                              lblPolarPlot_2.ClientRectangle.Y,
                                                              lblPolarPlot_2.ClientRectangle.Width - 2,
                                                              lblPolarPlot_2.ClientRectangle.Height - 2)
            .FillEllipse(SystemBrushes.Control, EllipseRectangle)
            .DrawEllipse(SystemPens.ControlDark, EllipseRectangle)
            'draw axes and text labels
            Using p As New Pen(Color.Silver, 0.15F) With {.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot}
                ' Spokes every 30 degrees run from 0.3 kn out to a radius of m_OffsetX, half the
                ' plot width.
                Dim InnerRadius As Single = 0.3F * m_Scale
                Dim OuterRadius As Single = m_OffsetX
                For angle As Integer = 1 To 12
                    Dim rad As Double = 30.0 * angle / (180.0 / Math.PI) ' 360/12 = 30 degrees
                    Dim InnerDX As Single = InnerRadius * CSng(Math.Sin(rad))
                    Dim InnerDY As Single = InnerRadius * CSng(Math.Cos(rad))
                    Dim OuterDX As Single = OuterRadius * CSng(Math.Sin(rad))
                    Dim OuterDY As Single = OuterRadius * CSng(Math.Cos(rad))
                    .DrawLine(p, New PointF(m_OffsetX + InnerDX, m_OffsetY - InnerDY), New PointF(m_OffsetX + OuterDX, m_OffsetY - OuterDY))
                Next angle
                'draw bands
                Dim iValue As Integer = CInt(Math.Ceiling(m_MaxValue))
                ' iValue is at least 5 (see CalcPaintData), so the step is at least 1. CInt rounds
                ' to even: iValue 12 gives step 2 and rings 2, 4, ... 12; iValue 7 gives step 1.
                For radius As Integer = CInt(iValue / 5) To iValue Step CInt(iValue / 5)
                    Dim rad As Single = m_Scale * radius
                    'draw circles
                    .DrawEllipse(p, New RectangleF(m_OffsetX - rad, m_OffsetY - rad, rad * 2 - 2, rad * 2 - 2))
                    'print text labels
                    Using b As New SolidBrush(Color.Silver)
                        Dim strVal As String = radius.ToString("0")
                        Dim strSize As SizeF = .MeasureString(strVal, LabelFont)
                        Dim strWidth As Integer = CInt(Math.Ceiling(strSize.Width))
                        Dim strHeight As Integer = CInt(Math.Ceiling(strSize.Height))
                        'print value on y-axis at top
                        Dim TopLabelRect As New RectangleF(m_OffsetX - strWidth \ 2 + 1, m_OffsetY - rad - strHeight \ 2 + 1, strWidth, strHeight)
                        ' correction
                        If radius < 10 Then
                            TopLabelRect.Size = New SizeF(TopLabelRect.Width - 1, TopLabelRect.Height - 1)
                        End If
                        ' A label is drawn only where it stays inside the plot: the top one below
                        ' the top edge, the bottom one above the bottom edge.
                        If TopLabelRect.Y > 0F Then
                            .FillRectangle(SystemBrushes.Control, TopLabelRect)
                            .DrawString(strVal, LabelFont, b, TopLabelRect)
                        End If
                        'print value on y-axis at bottom
                        Dim BottomLabelRect As New RectangleF(m_OffsetX - strWidth \ 2 + 1, m_OffsetY + rad - strHeight \ 2 + 1, strWidth, strHeight)
                        ' correction
                        If radius < 10 Then
                            BottomLabelRect.Size = New SizeF(BottomLabelRect.Width - 1, BottomLabelRect.Height - 1)
                        End If
                        If BottomLabelRect.Bottom < lblPolarPlot_2.Height Then
                            .FillRectangle(SystemBrushes.Control, BottomLabelRect)
                            .DrawString(strVal, LabelFont, b, BottomLabelRect, LabelFormat)
                        End If
                    End Using ' b As SolidBrush
                Next
            End Using
        End With
        'draw polars
        For count As Integer = m_PlotStartIndex To m_PlotEndIndex
            'Create pen
            Dim CurveColor As Color = AppConstants.AppColorScheme(count Mod AppConstants.AppColorScheme.Count - 1)
            Using PenData As New Pen(CurveColor, 0.75)
                ' m_ListOfPath holds exactly one path per plotted speed, in plot order.
                ' CalcPaintData must therefore run after any change of range and before a repaint.
                e.Graphics.DrawPath(PenData, m_ListOfPath.Item(count - m_PlotStartIndex))
            End Using
        Next
        LabelFont.Dispose()
        LabelFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Paint event procedure for lblKey.
    ''' </summary>
    Private Sub lblKey_Paint(sender As Object, e As PaintEventArgs) Handles lblKey_2.Paint
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center,
                                         .LineAlignment = StringAlignment.Center}
        Dim fBody As New Font(Font, FontStyle.Regular)
        Dim fBold As New Font(Font, FontStyle.Bold)
        Dim myBrush As SolidBrush = New SolidBrush(ForeColor)
        Dim penWidth As Single = 2.6
        ' Offset centres the 2.6-wide sample line in a text row: font height 15 gives (15 - 2.6) /
        ' 2 + 0.5 = 6.7.
        Dim fHeight As Single = fBold.GetHeight(e.Graphics)
        'Calculate offset that represents width of line from plot
        Dim Offset As Single = (fHeight - penWidth) / 2 + 0.5

        'draw Wind Speed labels header
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Dim rect As RectangleF = New RectangleF With {.X = 10, .Y = 0, .Height = fHeight, .Width = 50}
        e.Graphics.DrawString("TWS", fBold, myBrush, rect, sf)
        ' Data rows put the TWS text 10 px further right, leaving 0 to 20 px for the line sample.
        rect.X = 20

        'draw max VMG upwind labels
        Dim rectMaxVMGup As RectangleF = New RectangleF With {.X = 80, .Y = 0, .Height = fHeight, .Width = 90}
        e.Graphics.DrawString("max VMG ↑", fBold, myBrush, rectMaxVMGup, sf)

        'draw max VMG downwind labels
        Dim rectMaxVMGdown As RectangleF = New RectangleF With {.X = 175, .Y = 0, .Height = fHeight, .Width = 90}
        e.Graphics.DrawString("max VMG ↓", fBold, myBrush, rectMaxVMGdown, sf)

        'Draw strings
        rect.Y += 25
        rectMaxVMGup.Y += 25
        rectMaxVMGdown.Y += 25
        For count As Integer = m_PlotStartIndex To m_PlotEndIndex
            Dim CurveColor As Color = AppConstants.AppColorScheme(count Mod AppConstants.AppColorScheme.Count - 1)
            Using PenKey As New Pen(CurveColor, penWidth)
                e.Graphics.DrawLine(PenKey, New PointF(0, rect.Y + Offset), New PointF(20, rect.Y + Offset))
            End Using
            e.Graphics.DrawString(AppConstants.TWS(count).ToString("0 kn"), fBold, myBrush, rect, sf)

            ' Upwind values show only for angles from 10 to 80 degrees and a VMG of at least 0.1
            ' kn. The centre fallback from CalcPaintData gives 0, which shows as ----.
            If m_MaxUpwind(count, 0) < 10 OrElse m_MaxUpwind(count, 0) > 80 OrElse m_MaxUpwind(count, 1) < 0.1 Then
                e.Graphics.DrawString("----", fBody, myBrush, rectMaxVMGup, sf)
            Else
                e.Graphics.DrawString(m_MaxUpwind(count, 0).ToString("000°") & "/" & m_MaxUpwind(count, 1).ToString("0.0 kn", My.Application.UICulture), fBody, myBrush, rectMaxVMGup, sf)
            End If

            ' Downwind values show only from 100 degrees and a VMG of at least 0.1 kn.
            If m_MaxDownwind(count, 0) < 100 OrElse m_MaxDownwind(count, 1) < 0.1 Then
                e.Graphics.DrawString("----", fBody, myBrush, rectMaxVMGdown, sf)
            Else
                e.Graphics.DrawString(m_MaxDownwind(count, 0).ToString("000°") & "/" & m_MaxDownwind(count, 1).ToString("0.0 kn", My.Application.UICulture), fBody, myBrush, rectMaxVMGdown, sf)
            End If


            ' Rows are 30 px apart, starting 25 px below the headings.
            rect.Y += 30
            rectMaxVMGup.Y += 30
            rectMaxVMGdown.Y += 30
        Next
        sf.Dispose()
        fBody.Dispose()
        fBold.Dispose()
        myBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Paint event procedure for 'lblLogo'.
    ''' </summary>
    Private Sub Logo_Paint(sender As Object, e As PaintEventArgs) Handles lblLogo_3.Paint
        e.Graphics.InterpolationMode = InterpolationMode.High
        'Convert icon to bitmap and resize to logo to label height
        Using LogoIcon As New Icon(My.Resources.ObteVexNew, 256, 256), LogoBitmap As Bitmap = LogoIcon.ToBitmap()
            ' Scales the bitmap to the label height, keeping its aspect ratio, and centres it
            ' horizontally: a square bitmap in a 100 px high label is 100 px wide.
            Dim LogoWidth As Single = CSng(LogoBitmap.Width * lblLogo_3.Height / LogoBitmap.Height)
            Dim LogoLocation As New PointF((lblLogo_3.Width - LogoWidth) / 2.0F, 0F)
            e.Graphics.DrawImage(LogoBitmap, New RectangleF(LogoLocation, New SizeF(LogoWidth, lblLogo_3.Height)))
        End Using
    End Sub

    ''' <summary>
    ''' LinkClicked event procedure for lblWWW.
    ''' </summary>
    Private Sub www_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblWWW_3.LinkClicked
        e.Link.Visited = True
        Dim LinkData As String = e.Link.LinkData.ToString
        If LinkData.StartsWith("www") Then
            'Open default web browser at specified web address
            Try
                ' The host must answer a ping before the browser starts. A ping that throws falls
                ' to the outer Catch and shows the same message.
                If My.Computer.Network.IsAvailable AndAlso My.Computer.Network.Ping(LinkData) Then
                    Try
                        ' UseShellExecute is needed on .NET to open a URL in the default browser;
                        ' launch failures are ignored.
                        Process.Start(New ProcessStartInfo With {.FileName = "https://" & LinkData, .UseShellExecute = True})
                    Catch
                        'do nothing
                    End Try
                Else
                    MsgBox.Show($"""{LinkData}"" {My.Resources.notavailable}", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch
                MsgBox.Show($"""{LinkData}"" {My.Resources.notavailable}", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

    Private Sub chkAutoUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoUpdate.CheckedChanged
        ' Setting Checked in LoadInfoTab can raise this too; it then writes back the stored value.
        My.Settings.AutoUpdate = chkAutoUpdate.Checked
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Extrapolates Best Boat Speed for Extended Wind angles on Polar Data according to the formula:
    ''' Sx,y=max(Sx,7) * ETWA(y-1)/100 for TWA and Sx,y= max(S12,y)*ETWS(x-13,y-1)/100 for TWS
    ''' </summary>
    ''' <param name="Sender">[optional parameter] whether the user checked a wind extrapolation check box.</param>
    ''' <param name="FirstRow">[optional parameter] the first Row to be taken into account for the extrapolation. Default is 2.</param>
    ''' <param name="LastRow">[optional parameter] the last Row to be taken into account for the extrapolation. Default is 24.</param>
    ''' <param name="FirstColumn">[optional parameter] the first Column to be taken into account for the extrapolation. Default is 2.</param>
    ''' <param name="LastColumn">[optional parameter] the last Column to be taken into account for the extrapolation. Default is 17.</param>
    Private Sub ExtrapolateBestBoatSpeed(Optional ByVal Sender As CheckBox = Nothing,
                                         Optional ByVal FirstRow As Integer = 2,
                                         Optional ByVal LastRow As Integer = 24,
                                         Optional ByVal FirstColumn As Integer = 2,
                                         Optional ByVal LastColumn As Integer = 17)
        ' Rows 2 to 6 (array rows 1 to 5) are derived from grid row 7 by the TWA rule. Columns 13
        ' to 17 are derived from grid column 12 (array column 11) by the TWS rule. Cells in rows 2
        ' to 6 and columns 13 to 17 fall only under the TWS rule.
        Const LastExtendedRowTWA As Integer = 6
        Const FirstExtendedColumnTWS As Integer = 13
        'Confirm the validity of the Rows & Columns range (check their validity to avoid user error)
        If FirstRow >= 2 AndAlso LastRow <= lpPolarData.RowCount - 3 AndAlso FirstColumn >= 2 AndAlso LastColumn <= lpPolarData.ColumnCount - 3 Then
            'Begin updating the  layout panel to avoid lag
            Me.lpPolarData.BeginUpdate()
            ' Reached only when the range lies inside the number-box block; any other range
            ' changes nothing.
            For i As Integer = FirstRow To LastRow
                ' Columns run upward within a row. In a full pass, column 12 of rows 2 to 6 is
                ' therefore recomputed by the TWA rule before columns 13 to 17 of the same row
                ' read it.
                For j As Integer = FirstColumn To LastColumn
                    'If True Then check whether the user checked a wind extrapolation check box
                    'If False Then try to extrapolate the data according to the starting values in the Rows & Columns range in both chk cases as they are the original values
                    If i <= LastExtendedRowTWA OrElse j >= FirstExtendedColumnTWS Then
                        ' Grid cell (j, i) maps to m_PolarData(j - 1, i - 1).
                        Dim NumBox As ccNumBox = CType(Me.lpPolarData.GetControlFromPosition(j, i), ccNumBox)
                        'If the Column is TWS <= 34 kn then extrapolate for TWA
                        If j < FirstExtendedColumnTWS Then
                            'If method is called by User change from One of the TWA wind Extrapolate option check box
                            'Then extrapolate based on TWA=50° value
                            If Sender Is Nothing OrElse Sender Is chkTWAExtrapolation Then
                                ' Reached for Sender Nothing or the TWA checkbox, so a TWS
                                ' checkbox change leaves these cells alone. Example: base 6.0 kn
                                ' with ExtraTWA 80 gives 4.8 kn; ExtraTWA index 0 to 4 follows
                                ' rows 2 to 6.
                                If chkTWAExtrapolation.Checked Then
                                    'Recalculate the Best speed based on previous TWA measurement in percent
                                    'Sx,y=max(Sx,7) * ETWA(y-1)/100
                                    'Column is (j-1) and Row is (i-1) due to their offset, eg:  m_PolarData[j-1,i-1]
                                    'For m_PolarData[16,23] the 2 offsets -> m_Polar[j-1,i-1]=m_Polar[j-1,7-1]*ETWA[i-1-1]/100
                                    m_PolarData(j - 1, i - 1) = Math.Round(m_PolarData(j - 1, 6) * AppConstants.ExtraTWA(i - 2) / 100, 1)
                                    ' Rounded to one decimal, the precision the number boxes
                                    ' accept. The box is then disabled, so a derived value cannot
                                    ' be typed over.
                                    NumBox.Number = m_PolarData(j - 1, i - 1)
                                    'If the check box is ticked then disable the Numeric Textbox Control
                                    NumBox.Enabled = False
                                Else
                                    ' Unchecking only re-enables the box; the last derived value
                                    ' stays in the box and in the array.
                                    NumBox.Enabled = True
                                End If
                            End If
                        End If
                        'If the Column is TWS >= 35 kn then extrapolate for TWA's
                        If j >= FirstExtendedColumnTWS Then
                            'If method is called by User change from One of the TWS wind Extrapolate option check box
                            'Then extrapolate based on TWS=35 kn value
                            If Sender Is Nothing OrElse Sender Is chkTWSExtrapolation Then
                                ' ExtraTWS's first index 0 to 4 follows columns 13 to 17, and its
                                ' second index follows the row. Example: 7.5 kn in column 12 with
                                ' factor 104 gives 7.8 kn.
                                If chkTWSExtrapolation.Checked Then
                                    'Recalculate the Best speed based on previous TWS measurement in percent
                                    'Sx,y= max(S12,y)*ETWS(x-13,y-1)/100
                                    'Column is (j-1) and Row is (i-1) due to their offset, eg:  m_PolarData[j-1,i-1]
                                    'For m_PolarData[16,23] the 2 offsets -> m_Polar[(j-1,i-1)]=m_Polar[12-1,i-1]*ETWS[j-13,i-2]/100
                                    m_PolarData(j - 1, i - 1) = Math.Round(m_PolarData(11, i - 1) * AppConstants.ExtraTWS(j - FirstExtendedColumnTWS, i - 2) / 100, 1)
                                    NumBox.Number = m_PolarData(j - 1, i - 1)
                                    'If the check box is ticked then disable the Numeric Textbox Control
                                    NumBox.Enabled = False
                                Else
                                    NumBox.Enabled = True
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            'Flush the new arrangement of the lpPolarData to the layout panel
            Me.lpPolarData.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Displays PolarData in Tab1.
    ''' This procedure is used in ButtonOpen_Click and
    ''' when the application is opened with a
    ''' Obtevex Polar File passed as the first argument.
    ''' </summary>
    Private Sub ShowPolarData()
        With lpPolarData
            .BeginUpdate()
            ' Resetting to False first makes the later True raise CheckedChanged even when the box
            ' was already checked. Extrapolated cells are then re-derived from the loaded base
            ' values and disabled. The False step also re-enables every box.
            chkTWAExtrapolation.Checked = False
            chkTWSExtrapolation.Checked = False
            For row As Integer = 2 To lpPolarData.RowCount - 3
                For col As Integer = 2 To lpPolarData.ColumnCount - 3
                    ' Index 0 in either dimension has no box and is not shown.
                    CType(.GetControlFromPosition(col, row), ccNumBox).Number = Me.m_PolarData(col - 1, row - 1)
                Next
            Next
            ' Flags come from the header's first field, which SerializePolarData writes as TWA/TWS
            ' followed by ^ and/or >. File values in extrapolated cells are replaced by derived
            ' ones.
            If m_FirstElement.Contains("^"c) Then
                chkTWAExtrapolation.Checked = True
            End If
            If m_FirstElement.Contains(">"c) Then
                chkTWSExtrapolation.Checked = True
            End If
            .EndUpdate()
        End With
        SetHeader(True)
    End Sub

    ''' <summary>
    ''' Calculate data needed for the polar plot.
    ''' </summary>
    Private Sub CalcPaintData()
        m_OffsetX = CSng(Math.Floor(lblPolarPlot_2.ClientSize.Width / 2))
        m_OffsetY = CSng(Math.Floor(lblPolarPlot_2.ClientSize.Height / 2.0F))
        'Define range of displayed wind speeds
        m_PlotStartIndex = cbxFrom_2.SelectedIndex + 1
        ' cbxTo_2 lists speeds starting at the From speed, so To index t means TWS index From + 1
        ' + t. Example: From 3, To 6 plots TWS indices 4 to 10.
        m_PlotEndIndex = cbxFrom_2.SelectedIndex + cbxTo_2.SelectedIndex + 1
        'Find maximum value for m_PolarData
        m_MaxValue = 4
        For i As Integer = m_PlotStartIndex To m_PlotEndIndex
            ' Values below 4, including the -0.00001 placeholders, never set the scale. TWA index
            ' 0 is left out.
            For j As Integer = 1 To m_PolarData.GetUpperBound(1)
                If m_PolarData(i, j) > m_MaxValue Then m_MaxValue = m_PolarData(i, j)
            Next
        Next
        'Adjust maxValue
        m_MaxValue = Math.Ceiling(m_MaxValue + 0.5)
        ' Pixels per knot, so the outer ring reaches the plot edge: width 400 and max 9 give 22.2.
        m_Scale = (lblPolarPlot_2.ClientSize.Width / 2.0F) / CSng(m_MaxValue)
        'Create GraphicsPath object from displayed wind speeds
        Using Gr As Graphics = lblPolarPlot_2.CreateGraphics
            With Gr
                m_ListOfPath.ForEach(Sub(OldPath) OldPath.Dispose())
                m_ListOfPath.Clear()
                .SmoothingMode = SmoothingMode.HighQuality
                .InterpolationMode = InterpolationMode.HighQualityBicubic
                For count As Integer = m_PlotStartIndex To m_PlotEndIndex
                    ' Holds 2n-1 points for n TWAs: the right half in TWA order, then the mirrored
                    ' left half in reverse, sharing slot n-1. With 24 TWAs that is 47 points, with
                    ' index 23 in the middle.
                    Dim path() As PointF = New PointF(AppConstants.TWA.Length * 2 - 2) {}
                    For j As Integer = 0 To AppConstants.TWA.Length - 1
                        ' TWA is measured clockwise from straight up, so sine gives the x offset
                        ' and cosine the upward y offset. Example: 6 kn at TWA 90 with scale 20
                        ' lands 120 px right of centre.
                        path(j) = New PointF(m_OffsetX + m_Scale * CSng(Me.m_PolarData(count, j) * Me.m_Sine(j)), m_OffsetY - Me.m_Scale * CSng(Me.m_PolarData(count, j) * Me.m_Cosine(j)))
                        ' Mirror across the vertical axis. For the last TWA this writes the shared
                        ' middle slot, so the mirrored point replaces the right-hand one; the two
                        ' coincide only when that TWA's sine is 0.
                        path(path.Length - 1 - j) = New PointF(m_OffsetX - m_Scale * CSng(Me.m_PolarData(count, j) * m_Sine(j)), path(j).Y)
                    Next
                    Dim gPath As New GraphicsPath()
                    gPath.AddCurve(path, 0.4F)
                    m_ListOfPath.Add(gPath)
                    'Find maximum speed upwind & downwind and corresponding TWA's
                    Dim maxDownwind As New PointF(m_OffsetX, m_OffsetY)
                    Dim maxUpwind As New PointF(m_OffsetX, m_OffsetY)
                    ' PathPoints holds the spline's Bézier points, control points included, and
                    ' its first half covers the right-hand side. The search starts at the centre,
                    ' so a curve that never leaves it gives angle 0 and speed 0, which the key
                    ' shows as ----.
                    For k As Integer = 0 To (gPath.PathPoints.Length - 1) \ 2
                        Dim PathPoint As PointF = gPath.PathPoints(k)
                        ' Lowest on screen is the best downwind VMG, highest the best upwind;
                        ' ElseIf keeps one point from counting for both.
                        If PathPoint.Y > maxDownwind.Y Then
                            maxDownwind = PathPoint
                        ElseIf PathPoint.Y < maxUpwind.Y Then
                            maxUpwind = PathPoint
                        End If
                    Next
                    ' Atan2(dx, dy) gives degrees clockwise from straight up, matching TWA. VMG is
                    ' the vertical distance in knots: 50 px above centre at scale 20 is 2.5 kn.
                    Me.m_MaxUpwind(count, 0) = Math.Atan2((maxUpwind.X - m_OffsetX), (m_OffsetY - maxUpwind.Y)) * (180 / Math.PI)
                    Me.m_MaxUpwind(count, 1) = (m_OffsetY - maxUpwind.Y) / m_Scale
                    Me.m_MaxDownwind(count, 0) = Math.Atan2((maxDownwind.X - m_OffsetX), (m_OffsetY - maxDownwind.Y)) * (180 / Math.PI)
                    Me.m_MaxDownwind(count, 1) = (maxDownwind.Y - m_OffsetY) / m_Scale
                Next
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Prepare PolarData for serialization and save.
    ''' </summary>
    Private Function SerializePolarData() As String
        'Compose new text
        Dim txtData As String = "TWA/TWS"
        ' The first header field carries the extrapolation flags that ShowPolarData reads back.
        If chkTWAExtrapolation.Checked Then
            txtData = txtData & "^"
        End If
        If chkTWSExtrapolation.Checked Then
            txtData = txtData & ">"
        End If
        txtData = txtData & vbTab & String.Join(vbTab, AppConstants.TWS) & vbCrLf
        ' One line per TWA index with TWS across, the transpose of m_PolarData's order. The index
        ' 0 row and column are written too.
        For rows As Integer = m_PolarData.GetLowerBound(1) To m_PolarData.GetUpperBound(1)
            txtData = txtData & AppConstants.TWA(rows).ToString & vbTab
            For cols As Integer = m_PolarData.GetLowerBound(0) To m_PolarData.GetUpperBound(0)
                'Format Decimal with "en-US" culture to ensure a dot is used in decimal values
                'Use 4 digits to alleviate problem caused by users wrongly extrapolating
                'Minimal tab number to facilitate editing with Excel
                txtData = txtData & (m_PolarData(cols, rows).ToString("0.0", CultureInfo.CreateSpecificCulture("en-US"))).PadLeft(4, " "c) & vbTab
            Next cols
            ' Drops the last separator, so each line ends with a value.
            txtData = txtData.TrimEnd(ControlChars.Tab) & vbCrLf
        Next rows
        Return txtData
    End Function

    ''' <summary>
    ''' Allows the user to choose file name to open.
    ''' </summary>
    ''' <returns>True when the user chose a file, whose name m_PolarFileName then holds.</returns>
    Private Function GetFileNameToOpen() As Boolean
        Dim OpenFileDlg As New OpenFileDialog With {.CheckFileExists = True, .CheckPathExists = True,
                                                    .Filter = $"{My.Resources.ObteVexFile} (*.pol)|*.pol|{My.Resources.ObteVexFile} (*.sgpf)|*.sgpf"}

        ' Start folder: the current file's folder, else the saved default path, else Documents.
        If String.IsNullOrWhiteSpace(m_PolarFileName) Then
            If String.IsNullOrEmpty(My.Settings.DefaultPath) Then
                'Default path not yet set
                OpenFileDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                'Default path already set
                OpenFileDlg.InitialDirectory = My.Settings.DefaultPath
            End If
        Else
            'File path already known
            OpenFileDlg.InitialDirectory = IO.Path.GetDirectoryName(m_PolarFileName)
        End If
        OpenFileDlg.Title = My.Resources.OpenFileDialog
        OpenFileDlg.ValidateNames = True
        If OpenFileDlg.ShowDialog() = DialogResult.OK Then
            ' m_PolarFileName changes here, before the file is read, so it stays set even if
            ' OpenAndLoadFile then fails.
            m_PolarFileName = OpenFileDlg.FileName
            'Store folder for future use
            My.Settings.DefaultPath = IO.Path.GetDirectoryName(OpenFileDlg.FileName)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Allows the user to choose file name to save.
    ''' </summary>
    ''' <returns>True when the user chose a file, whose name m_PolarFileName then holds.</returns>
    Private Function GetFileNameToSave() As Boolean
        Dim SaveFileDlg As New SaveFileDialog With {.CheckFileExists = False, .CheckPathExists = True,
                                                    .Filter = $"{My.Resources.ObteVexFile} (*.pol)|*.pol|{My.Resources.ObteVexFile} (*.sgpf)|*.sgpf"}

        If String.IsNullOrEmpty(m_PolarFileName) Then
            If String.IsNullOrEmpty(My.Settings.DefaultPath) Then
                'Default path not yet set
                SaveFileDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                'Default path already set
                SaveFileDlg.InitialDirectory = My.Settings.DefaultPath
            End If
        Else
            'File path already known
            SaveFileDlg.InitialDirectory = IO.Path.GetDirectoryName(m_PolarFileName)
            ' Prefills the current name without extension and picks the filter that matches its
            ' extension.
            SaveFileDlg.FileName = IO.Path.GetFileNameWithoutExtension(m_PolarFileName)
            If m_PolarFileName.EndsWith(".sgpf") Then
                SaveFileDlg.FilterIndex = 2
            End If
        End If
        SaveFileDlg.OverwritePrompt = True
        SaveFileDlg.Title = My.Resources.SaveFileDialog
        SaveFileDlg.ValidateNames = True

        If SaveFileDlg.ShowDialog() <> DialogResult.OK Then
            Return False
        Else
            m_PolarFileName = SaveFileDlg.FileName
            ' Adds the chosen filter's extension if it is absent. A name ending in a dot gets no
            ' second dot, so "boat." becomes "boat.pol".
            Select Case SaveFileDlg.FilterIndex
                Case 1
                    If Not m_PolarFileName.EndsWith(".pol") Then
                        If m_PolarFileName.EndsWith("."c) Then
                            m_PolarFileName &= "pol"
                        Else
                            m_PolarFileName &= ".pol"
                        End If
                    End If
                Case Else
                    If Not m_PolarFileName.EndsWith(".sgpf") Then
                        If m_PolarFileName.EndsWith("."c) Then
                            m_PolarFileName &= "sgpf"
                        Else
                            m_PolarFileName &= ".sgpf"
                        End If
                    End If
            End Select
            'Store folder for future use
            My.Settings.DefaultPath = IO.Path.GetDirectoryName(SaveFileDlg.FileName)
            SaveFileDlg = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Open existing file and load data.
    ''' </summary>
    ''' <param name="GetFileName"></param>
    Private Function OpenAndLoadFile(GetFileName As Boolean) As Boolean
        'Check if filename needs to be retrieved.
        If GetFileName Then
            ' Exit Function returns False, the Boolean default, when the dialog is cancelled.
            If Not GetFileNameToOpen() Then Exit Function
        End If
        Dim sr As IO.StreamReader = Nothing
        Dim szData As String
        Dim i As Integer
        ' A header without a tab, an empty file, or a data line with fewer than 18 fields throws
        ' and ends in the read error. Rows read before that stay in m_PolarData.
        Try
            'Create new StreamReader
            sr = New IO.StreamReader(m_PolarFileName)
            'Read 1st line with header
            szData = sr.ReadLine
            'Read 1st element in header
            m_FirstElement = szData.Substring(0, szData.IndexOf(ControlChars.Tab))
            'Loop through remaining lines of data
            Do While sr.Peek() >= 0 AndAlso i <= Me.m_PolarData.GetUpperBound(1)
                ' At most 24 data rows are read. With fewer, the remaining rows keep their earlier
                ' values.
                szData = sr.ReadLine
                'Split line of data into elements
                Dim Fields() As String = szData.Replace(","c, "."c).Split(ControlChars.Tab)
                For j As Integer = 0 To m_PolarData.GetUpperBound(0)
                    Dim value As Double
                    ' Field 0 is the TWA label, so TWS index j is field j + 1. A field that does
                    ' not parse keeps the earlier value.
                    If Double.TryParse(Fields(j + 1), NumberStyles.Number, CultureInfo.CreateSpecificCulture("en-US"), value) Then
                        Me.m_PolarData(j, i) = value
                    End If
                Next j
                i += 1
            Loop
        Catch ex As Exception
            'Some error occured
            MsgBox.Show(My.Resources.ReadError,
                        My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            'Close the stream now.
            If sr IsNot Nothing Then sr.Close()
        End Try
        ' True even when the file had no data rows.
        Return True
    End Function

    ''' <summary>
    ''' Writes polar data to file.
    ''' </summary>
    Private Function SaveFile() As Boolean
        Dim sw As IO.StreamWriter = Nothing
        Try
            'Create new StreamWriter to write to file
            sw = New IO.StreamWriter(m_PolarFileName)
            sw.Write(SerializePolarData())
            sw.Flush()
        Catch
            'Some error occured
            MsgBox.Show(My.Resources.WriteError, My.Application.Info.Title,
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure the title keeps its not-saved mark, because callers call SetHeader(True)
            ' only on True.
            Return False
        Finally
            'Close the stream.
            If sw IsNot Nothing Then sw.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Updates the App's Title
    ''' </summary>
    ''' <param name="DataSaved">Whether Data is saved (boolean).</param>
    Private Sub SetHeader(DataSaved As Boolean)
        Dim MainTitle As String = My.Application.Info.Title & "  -  "
        If String.IsNullOrEmpty(m_PolarFileName) Then
            MainTitle &= My.Resources.NewPolar
        Else
            MainTitle &= IO.Path.GetFileNameWithoutExtension(m_PolarFileName)
        End If
        If DataSaved Then
            MainTitle &= Space(1) & "[" & My.Resources.saved & "]"
        Else
            MainTitle &= Space(1) & "[" & My.Resources.notsaved & "]"
        End If
        ' The title is the only record of unsaved changes. OnFormClosing and ButtonOpen_Click look
        ' for the notsaved text, and chkExtrapolation_CheckedChanged looks for the bracket.
        Me.Text = MainTitle
    End Sub

    ''' <summary>
    ''' Takes a screenshot of the given control and returns a graphic.
    ''' </summary>
    ''' <param name="MyControl">Control.</param>
    ''' <returns>Bitmap if display rectangle is not empty.</returns>
    Private Shared Function Screenshot(MyControl As Control) As Bitmap
        If MyControl.DisplayRectangle.IsEmpty Then
            Return Nothing
        Else
            ' DrawToBitmap runs the control's own painting, Paint handlers included, so the image
            ' matches the screen at the control's client size.
            Dim Bmp As New Bitmap(MyControl.ClientRectangle.Width, MyControl.ClientRectangle.Height)
            MyControl.DrawToBitmap(Bmp, MyControl.ClientRectangle)
            ' Mono's DrawToBitmap paints the control alone, so its children are painted over it,
            ' each in its own place.
            For Each Child As Control In MyControl.Controls
                Child.DrawToBitmap(Bmp, Child.Bounds)
            Next
            Return Bmp
        End If
    End Function

    ''' <summary>
    ''' Prepare controls upon which data will be entered.
    ''' </summary>
    Private Sub LoadPolarDataTab()
        ' Initialize side labels of "Polar Data" table
        lblLeft_1.TextVertical = My.Resources.TWA
        lblRight_1.TextVertical = My.Resources.TWA
        ' Set the ToolTip text for the different controls (except the TableLayoutPanels)
        Dim tips As New ToolTip
        tips.SetToolTip(btnOpen_1, My.Resources.ToolTipOpen)
        tips.SetToolTip(btnSave_1, My.Resources.ToolTipSave)
        tips.SetToolTip(btnPrint_1, My.Resources.ToolTipPrint)
        With lpPolarData
            .BeginUpdate()
            Dim HeaderLabel As Label
            'Label column header
            For col As Integer = 1 To AppConstants.TWS.Length - 1
                HeaderLabel = New Label With {
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font(Font, FontStyle.Bold),
                    .Margin = New System.Windows.Forms.Padding(0),
                    .Size = New Size(60, 16),
                    .Text = AppConstants.TWS(col).ToString("0 kn"),
                    .TextAlign = ContentAlignment.MiddleCenter
                }
                ' TWS index col sits in grid column col + 1 and TWA index row in grid row row + 1,
                ' matching the mapping m_PolarData(c - 1, r - 1).
                lpPolarData.Controls.Add(HeaderLabel, col + 1, 1)
                'Label column footer
                HeaderLabel = New Label With {
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font(Font, FontStyle.Bold),
                    .Margin = New System.Windows.Forms.Padding(0),
                    .Size = New Size(60, 16),
                    .Text = AppConstants.TWS(col).ToString("0 kn"),
                    .TextAlign = ContentAlignment.MiddleCenter
                }
                lpPolarData.Controls.Add(HeaderLabel, col + 1, lpPolarData.RowCount - 2)
            Next
            'Label row header
            For row As Integer = 1 To AppConstants.TWA.Length - 1
                HeaderLabel = New Label With {
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font(Font, FontStyle.Bold),
                    .Margin = New System.Windows.Forms.Padding(0),
                    .Size = New Size(60, 16),
                    .Text = AppConstants.TWA(row).ToString("000°"),
                    .TextAlign = ContentAlignment.MiddleCenter
                }
                lpPolarData.Controls.Add(HeaderLabel, 1, row + 1)
                'Label row footer
                HeaderLabel = New Label With {
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font(Font, FontStyle.Bold),
                    .Margin = New System.Windows.Forms.Padding(0),
                    .Size = New Size(60, 16),
                    .Text = AppConstants.TWA(row).ToString("000°"),
                    .TextAlign = ContentAlignment.MiddleCenter
                }
                lpPolarData.Controls.Add(HeaderLabel, lpPolarData.ColumnCount - 2, row + 1)
            Next
            'Add numeric text boxes
            Dim NumberBox As ccNumBox
            For r As Integer = 2 To lpPolarData.RowCount - 3
                For c As Integer = 2 To lpPolarData.ColumnCount - 3
                    ' Boxes accept 0 to 99.9 with one decimal, the precision the extrapolation
                    ' rounds to.
                    NumberBox = New ccNumBox With {
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                        .BorderStyle = BorderStyle.None,
                        .HasSign = False,
                        .Margin = New System.Windows.Forms.Padding(0),
                        .MaxValue = 99.9,
                        .MinValue = 0,
                        .PostDecimalDigits = 1,
                        .PreDecimalDigits = 2,
                        .Size = New Size(60, 16),
                        .TextAlign = HorizontalAlignment.Center
                    }
                    lpPolarData.Controls.Add(NumberBox, c, r)
                    AddHandler NumberBox.Enter, AddressOf All_NumBox_Enter
                    AddHandler NumberBox.Leave, AddressOf All_NumBox_Leave
                    AddHandler NumberBox.Validated, AddressOf All_NumBox_Validated
                    tips.SetToolTip(NumberBox, My.Resources.Enter)
                Next c
            Next r
            'Add labels for corners
            For Corner As Integer = 1 To 4
                Dim CornerLabel As New Label With {
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                .BackColor = SystemColors.ControlDark,
                .Margin = New System.Windows.Forms.Padding(0),
                .Size = New Size(60, 16)
            }
                Select Case Corner
                    Case 1 'top left corner
                        lpPolarData.Controls.Add(CornerLabel, 1, 1)
                    Case 2 'top right corner
                        lpPolarData.Controls.Add(CornerLabel, lpPolarData.ColumnCount - 2, 1)
                    Case 3 'bottom left corner
                        lpPolarData.Controls.Add(CornerLabel, 1, lpPolarData.RowCount - 2)
                    Case 4 'bottom right corner
                        lpPolarData.Controls.Add(CornerLabel, lpPolarData.ColumnCount - 2, lpPolarData.RowCount - 2)
                End Select
            Next
            ' The checkboxes are set below only after the number boxes exist, because their
            ' CheckedChanged handler looks boxes up by grid position.
            .EndUpdate()
        End With
        'Initialize CheckBox control
        chkTWAExtrapolation.Checked = True
        chkTWSExtrapolation.Checked = True
    End Sub

    ''' <summary>
    ''' Prepare controls for polar plot and key.
    ''' </summary>
    Private Sub LoadDiagramTab()
        ' Items start at TWS index 1, so combo index i means TWS index i + 1.
        For i As Integer = 1 To AppConstants.TWS.Length - 1
            cbxFrom_2.Items.Add(AppConstants.TWS(i).ToString("0 kn"))
        Next
        ' From must be set first: its handler fills cbxTo_2, which then needs at least seven items
        ' for index 6.
        cbxFrom_2.SelectedIndex = 3
        cbxTo_2.SelectedIndex = 6
        'Add ToolTip
        Dim TT As New ToolTip
        TT.SetToolTip(lblKey_2, My.Resources.ToolTipKey)
        TT.SetToolTip(btnOpen_2, My.Resources.ToolTipOpen)
        TT.SetToolTip(btnSave_2, My.Resources.ToolTipSave)
        TT.SetToolTip(btnPrint_2, My.Resources.ToolTipPrint)
    End Sub

    ''' <summary>
    ''' Prepare controls for "info" tab.
    ''' </summary>
    Private Sub LoadInfoTab()
        'Set Title of Application
        lblTitle_3.Text = My.Application.Info.Title
        'Show application version on label
        lblVersion_3.Text = String.Format(lblVersion_3.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        'Show copyright
        lblCopyright_3.Text = My.Application.Info.Copyright
        'If "fr" detected as current UI culture Then shows the French version of the copyright message
        If CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "fr" Then
            lblCopyright_3.Text = My.Resources.FrenchUI & ControlChars.NewLine & lblCopyright_3.Text
        End If
        'Apply property settings for lblWWW
        'Add web address link to LinkLabel
        Dim strWWW As String = "www.polartools.example"
        With lblWWW_3
            ' The link spans the whole text and carries the address as LinkData, which
            ' www_LinkClicked reads.
            .Links.Add(0, strWWW.Length, strWWW)
            .Text = strWWW
        End With
        'Initialize chkAutoUpdate
        chkAutoUpdate.Checked = My.Settings.AutoUpdate
    End Sub

#End Region

End Class
