<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ObteVexPolarForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObteVexPolarForm))
        Me.tabControl = New ccTabControl()
        Me.tabPolarData = New System.Windows.Forms.TabPage()
        Me.chkTWSExtrapolation = New System.Windows.Forms.CheckBox()
        Me.chkTWAExtrapolation = New System.Windows.Forms.CheckBox()
        Me.lpPolarData = New ccLayoutPanel()
        Me.lblLeft_1 = New ccLabelVerticalText()
        Me.lblTop_1 = New System.Windows.Forms.Label()
        Me.lblBottom_1 = New System.Windows.Forms.Label()
        Me.lblRight_1 = New ccLabelVerticalText()
        Me.btnOpen_1 = New System.Windows.Forms.Button()
        Me.btnSave_1 = New System.Windows.Forms.Button()
        Me.btnPrint_1 = New System.Windows.Forms.Button()
        Me.tabPolarDiagram = New System.Windows.Forms.TabPage()
        Me.lblKey_2 = New System.Windows.Forms.Label()
        Me.btnOpen_2 = New System.Windows.Forms.Button()
        Me.btnSave_2 = New System.Windows.Forms.Button()
        Me.btnPrint_2 = New System.Windows.Forms.Button()
        Me.lblTo_2 = New System.Windows.Forms.Label()
        Me.lblFrom_2 = New System.Windows.Forms.Label()
        Me.cbxTo_2 = New ccComboBox()
        Me.cbxFrom_2 = New ccComboBox()
        Me.lblPolarPlot_2 = New System.Windows.Forms.Label()
        Me.tabInfo = New System.Windows.Forms.TabPage()
        Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblLogo_3 = New System.Windows.Forms.Label()
        Me.lblWWW_3 = New System.Windows.Forms.LinkLabel()
        Me.lblInfo_3 = New System.Windows.Forms.Label()
        Me.lblCopyright_3 = New System.Windows.Forms.Label()
        Me.lblLicense_3 = New System.Windows.Forms.Label()
        Me.TitleLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTitle_3 = New System.Windows.Forms.Label()
        Me.lblVersion_3 = New System.Windows.Forms.Label()
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.tabControl.SuspendLayout()
        Me.tabPolarData.SuspendLayout()
        Me.lpPolarData.SuspendLayout()
        Me.tabPolarDiagram.SuspendLayout()
        Me.tabInfo.SuspendLayout()
        Me.MainLayoutPanel.SuspendLayout()
        Me.TitleLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabPolarData)
        Me.tabControl.Controls.Add(Me.tabPolarDiagram)
        Me.tabControl.Controls.Add(Me.tabInfo)
        resources.ApplyResources(Me.tabControl, "tabControl")
        Me.tabControl.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tabPolarData
        '
        Me.tabPolarData.BackColor = System.Drawing.SystemColors.Control
        Me.tabPolarData.Controls.Add(Me.chkTWSExtrapolation)
        Me.tabPolarData.Controls.Add(Me.chkTWAExtrapolation)
        Me.tabPolarData.Controls.Add(Me.lpPolarData)
        Me.tabPolarData.Controls.Add(Me.btnOpen_1)
        Me.tabPolarData.Controls.Add(Me.btnSave_1)
        Me.tabPolarData.Controls.Add(Me.btnPrint_1)
        resources.ApplyResources(Me.tabPolarData, "tabPolarData")
        Me.tabPolarData.Name = "tabPolarData"
        '
        'chkTWSExtrapolation
        '
        resources.ApplyResources(Me.chkTWSExtrapolation, "chkTWSExtrapolation")
        Me.chkTWSExtrapolation.Name = "chkTWSExtrapolation"
        Me.chkTWSExtrapolation.UseVisualStyleBackColor = True
        '
        'chkTWAExtrapolation
        '
        resources.ApplyResources(Me.chkTWAExtrapolation, "chkTWAExtrapolation")
        Me.chkTWAExtrapolation.Name = "chkTWAExtrapolation"
        Me.chkTWAExtrapolation.UseVisualStyleBackColor = True
        '
        'lpPolarData
        '
        resources.ApplyResources(Me.lpPolarData, "lpPolarData")
        Me.lpPolarData.BackColor = System.Drawing.SystemColors.Control
        Me.lpPolarData.Controls.Add(Me.lblLeft_1, 0, 0)
        Me.lpPolarData.Controls.Add(Me.lblTop_1, 1, 0)
        Me.lpPolarData.Controls.Add(Me.lblBottom_1, 1, 26)
        Me.lpPolarData.Controls.Add(Me.lblRight_1, 19, 0)
        Me.lpPolarData.Name = "lpPolarData"
        '
        'lblLeft_1
        '
        resources.ApplyResources(Me.lblLeft_1, "lblLeft_1")
        Me.lblLeft_1.DrawMode = ccLabelVerticalText.TextDrawMode.BottomUp
        Me.lblLeft_1.Name = "lblLeft_1"
        Me.lpPolarData.SetRowSpan(Me.lblLeft_1, 27)
        Me.lblLeft_1.TextVertical = "True Wind Angle (TWA)"
        '
        'lblTop_1
        '
        resources.ApplyResources(Me.lblTop_1, "lblTop_1")
        Me.lpPolarData.SetColumnSpan(Me.lblTop_1, 18)
        Me.lblTop_1.Name = "lblTop_1"
        '
        'lblBottom_1
        '
        resources.ApplyResources(Me.lblBottom_1, "lblBottom_1")
        Me.lpPolarData.SetColumnSpan(Me.lblBottom_1, 18)
        Me.lblBottom_1.Name = "lblBottom_1"
        '
        'lblRight_1
        '
        resources.ApplyResources(Me.lblRight_1, "lblRight_1")
        Me.lblRight_1.DrawMode = ccLabelVerticalText.TextDrawMode.TopDown
        Me.lblRight_1.Name = "lblRight_1"
        Me.lpPolarData.SetRowSpan(Me.lblRight_1, 27)
        Me.lblRight_1.TextVertical = "True Wind Angle (TWA)"
        '
        'btnOpen_1
        '
        resources.ApplyResources(Me.btnOpen_1, "btnOpen_1")
        Me.btnOpen_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOpen_1.Name = "btnOpen_1"
        Me.btnOpen_1.UseVisualStyleBackColor = True
        '
        'btnSave_1
        '
        resources.ApplyResources(Me.btnSave_1, "btnSave_1")
        Me.btnSave_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave_1.Name = "btnSave_1"
        Me.btnSave_1.UseVisualStyleBackColor = True
        '
        'btnPrint_1
        '
        resources.ApplyResources(Me.btnPrint_1, "btnPrint_1")
        Me.btnPrint_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint_1.Name = "btnPrint_1"
        Me.btnPrint_1.UseVisualStyleBackColor = True
        '
        'tabPolarDiagram
        '
        Me.tabPolarDiagram.BackColor = System.Drawing.SystemColors.Control
        Me.tabPolarDiagram.Controls.Add(Me.lblKey_2)
        Me.tabPolarDiagram.Controls.Add(Me.btnOpen_2)
        Me.tabPolarDiagram.Controls.Add(Me.btnSave_2)
        Me.tabPolarDiagram.Controls.Add(Me.btnPrint_2)
        Me.tabPolarDiagram.Controls.Add(Me.lblTo_2)
        Me.tabPolarDiagram.Controls.Add(Me.lblFrom_2)
        Me.tabPolarDiagram.Controls.Add(Me.cbxTo_2)
        Me.tabPolarDiagram.Controls.Add(Me.cbxFrom_2)
        Me.tabPolarDiagram.Controls.Add(Me.lblPolarPlot_2)
        resources.ApplyResources(Me.tabPolarDiagram, "tabPolarDiagram")
        Me.tabPolarDiagram.Name = "tabPolarDiagram"
        '
        'lblKey_2
        '
        resources.ApplyResources(Me.lblKey_2, "lblKey_2")
        Me.lblKey_2.Name = "lblKey_2"
        '
        'btnOpen_2
        '
        resources.ApplyResources(Me.btnOpen_2, "btnOpen_2")
        Me.btnOpen_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOpen_2.Name = "btnOpen_2"
        Me.btnOpen_2.UseVisualStyleBackColor = True
        '
        'btnSave_2
        '
        resources.ApplyResources(Me.btnSave_2, "btnSave_2")
        Me.btnSave_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave_2.Name = "btnSave_2"
        Me.btnSave_2.UseVisualStyleBackColor = True
        '
        'btnPrint_2
        '
        resources.ApplyResources(Me.btnPrint_2, "btnPrint_2")
        Me.btnPrint_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint_2.Name = "btnPrint_2"
        Me.btnPrint_2.UseVisualStyleBackColor = True
        '
        'lblTo_2
        '
        resources.ApplyResources(Me.lblTo_2, "lblTo_2")
        Me.lblTo_2.Name = "lblTo_2"
        '
        'lblFrom_2
        '
        resources.ApplyResources(Me.lblFrom_2, "lblFrom_2")
        Me.lblFrom_2.Name = "lblFrom_2"
        '
        'cbxTo_2
        '
        resources.ApplyResources(Me.cbxTo_2, "cbxTo_2")
        Me.cbxTo_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbxTo_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxTo_2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbxTo_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTo_2.FormattingEnabled = True
        Me.cbxTo_2.Name = "cbxTo_2"
        '
        'cbxFrom_2
        '
        resources.ApplyResources(Me.cbxFrom_2, "cbxFrom_2")
        Me.cbxFrom_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbxFrom_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxFrom_2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbxFrom_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFrom_2.FormattingEnabled = True
        Me.cbxFrom_2.Name = "cbxFrom_2"
        '
        'lblPolarPlot_2
        '
        resources.ApplyResources(Me.lblPolarPlot_2, "lblPolarPlot_2")
        Me.lblPolarPlot_2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblPolarPlot_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPolarPlot_2.Name = "lblPolarPlot_2"
        '
        'tabInfo
        '
        Me.tabInfo.BackColor = System.Drawing.SystemColors.Control
        Me.tabInfo.Controls.Add(Me.MainLayoutPanel)
        resources.ApplyResources(Me.tabInfo, "tabInfo")
        Me.tabInfo.Name = "tabInfo"
        '
        'MainLayoutPanel
        '
        resources.ApplyResources(Me.MainLayoutPanel, "MainLayoutPanel")
        Me.MainLayoutPanel.Controls.Add(Me.lblLogo_3, 0, 1)
        Me.MainLayoutPanel.Controls.Add(Me.lblWWW_3, 0, 2)
        Me.MainLayoutPanel.Controls.Add(Me.lblInfo_3, 0, 3)
        Me.MainLayoutPanel.Controls.Add(Me.lblCopyright_3, 2, 2)
        Me.MainLayoutPanel.Controls.Add(Me.lblLicense_3, 2, 3)
        Me.MainLayoutPanel.Controls.Add(Me.TitleLayoutPanel, 2, 1)
        Me.MainLayoutPanel.Controls.Add(Me.chkAutoUpdate, 2, 4)
        Me.MainLayoutPanel.Name = "MainLayoutPanel"
        '
        'lblLogo_3
        '
        resources.ApplyResources(Me.lblLogo_3, "lblLogo_3")
        Me.lblLogo_3.Name = "lblLogo_3"
        '
        'lblWWW_3
        '
        resources.ApplyResources(Me.lblWWW_3, "lblWWW_3")
        Me.lblWWW_3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblWWW_3.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblWWW_3.Name = "lblWWW_3"
        Me.lblWWW_3.TabStop = True
        '
        'lblInfo_3
        '
        resources.ApplyResources(Me.lblInfo_3, "lblInfo_3")
        Me.lblInfo_3.Name = "lblInfo_3"
        Me.MainLayoutPanel.SetRowSpan(Me.lblInfo_3, 2)
        '
        'lblCopyright_3
        '
        resources.ApplyResources(Me.lblCopyright_3, "lblCopyright_3")
        Me.lblCopyright_3.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright_3.Name = "lblCopyright_3"
        '
        'lblLicense_3
        '
        resources.ApplyResources(Me.lblLicense_3, "lblLicense_3")
        Me.lblLicense_3.Name = "lblLicense_3"
        '
        'TitleLayoutPanel
        '
        resources.ApplyResources(Me.TitleLayoutPanel, "TitleLayoutPanel")
        Me.TitleLayoutPanel.Controls.Add(Me.lblTitle_3, 0, 0)
        Me.TitleLayoutPanel.Controls.Add(Me.lblVersion_3, 0, 1)
        Me.TitleLayoutPanel.Name = "TitleLayoutPanel"
        '
        'lblTitle_3
        '
        resources.ApplyResources(Me.lblTitle_3, "lblTitle_3")
        Me.lblTitle_3.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle_3.Name = "lblTitle_3"
        '
        'lblVersion_3
        '
        resources.ApplyResources(Me.lblVersion_3, "lblVersion_3")
        Me.lblVersion_3.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion_3.Name = "lblVersion_3"
        '
        'chkAutoUpdate
        '
        resources.ApplyResources(Me.chkAutoUpdate, "chkAutoUpdate")
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.UseVisualStyleBackColor = True
        '
        'ObteVexPolarForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tabControl)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "ObteVexPolarForm"
        Me.tabControl.ResumeLayout(False)
        Me.tabPolarData.ResumeLayout(False)
        Me.tabPolarData.PerformLayout()
        Me.lpPolarData.ResumeLayout(False)
        Me.lpPolarData.PerformLayout()
        Me.tabPolarDiagram.ResumeLayout(False)
        Me.tabInfo.ResumeLayout(False)
        Me.MainLayoutPanel.ResumeLayout(False)
        Me.MainLayoutPanel.PerformLayout()
        Me.TitleLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPolarPlot_2 As Label
    Friend WithEvents lblTop_1 As Label
    Friend WithEvents lblBottom_1 As Label
    Friend WithEvents lpPolarData As ccLayoutPanel
    Friend WithEvents lblLeft_1 As ccLabelVerticalText
    Friend WithEvents btnOpen_1 As Button
    Friend WithEvents btnSave_1 As Button
    Friend WithEvents btnPrint_1 As Button
    Friend WithEvents lblRight_1 As ccLabelVerticalText
    Friend WithEvents tabControl As ccTabControl
    Friend WithEvents tabPolarData As TabPage
    Friend WithEvents tabPolarDiagram As TabPage
    Friend WithEvents tabInfo As TabPage
    Friend WithEvents chkTWAExtrapolation As CheckBox
    Friend WithEvents chkTWSExtrapolation As CheckBox
    Friend WithEvents MainLayoutPanel As TableLayoutPanel
    Friend WithEvents lblLogo_3 As Label
    Friend WithEvents TitleLayoutPanel As TableLayoutPanel
    Friend WithEvents lblTitle_3 As Label
    Friend WithEvents lblCopyright_3 As Label
    Friend WithEvents lblWWW_3 As LinkLabel
    Friend WithEvents lblInfo_3 As Label
    Friend WithEvents lblLicense_3 As Label
    Friend WithEvents lblVersion_3 As Label
    Friend WithEvents lblTo_2 As Label
    Friend WithEvents lblFrom_2 As Label
    Friend WithEvents cbxTo_2 As ccComboBox
    Friend WithEvents cbxFrom_2 As ccComboBox
    Friend WithEvents btnOpen_2 As Button
    Friend WithEvents btnSave_2 As Button
    Friend WithEvents btnPrint_2 As Button
    Friend WithEvents lblKey_2 As Label
    Friend WithEvents chkAutoUpdate As CheckBox
End Class
