<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PI_table_Form
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PI_table_Form))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.cmdHelp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.cbLatLongFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.GrpTextStyle = New DevExpress.XtraEditors.GroupControl()
        Me.btnRefreshTextStyles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnTextStyles = New DevExpress.XtraEditors.SimpleButton()
        Me.cboTextStyles = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbDefAngleFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl25 = New DevExpress.XtraEditors.LabelControl()
        Me.seCRVPrec = New DevExpress.XtraEditors.SpinEdit()
        Me.seNEPrec = New DevExpress.XtraEditors.SpinEdit()
        Me.seLLPrec = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl24 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl23 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl22 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.cbLayer = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.tbRowHeight = New DevExpress.XtraEditors.TextEdit()
        Me.tbScale = New DevExpress.XtraEditors.TextEdit()
        Me.tbDistance = New DevExpress.XtraEditors.TextEdit()
        Me.CheckEdit2 = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.ceLines = New DevExpress.XtraEditors.CheckEdit()
        Me.ceTitles = New DevExpress.XtraEditors.CheckEdit()
        Me.seColumn = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.F1 = New System.Windows.Forms.Panel()
        Me.seColWidth1 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.F2 = New System.Windows.Forms.Panel()
        Me.seColWidth2 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.F6 = New System.Windows.Forms.Panel()
        Me.seColWidth6 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn6 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.F5 = New System.Windows.Forms.Panel()
        Me.seColWidth5 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn5 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.F4 = New System.Windows.Forms.Panel()
        Me.seColWidth4 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn4 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.F3 = New System.Windows.Forms.Panel()
        Me.seColWidth3 = New DevExpress.XtraEditors.SpinEdit()
        Me.cbColumn3 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.ceSuffix = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.cbLatLongFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpTextStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpTextStyle.SuspendLayout()
        CType(Me.cboTextStyles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDefAngleFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seCRVPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seNEPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seLLPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.cbLayer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbRowHeight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDistance.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceLines.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTitles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seColumn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        Me.F1.SuspendLayout()
        CType(Me.seColWidth1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F2.SuspendLayout()
        CType(Me.seColWidth2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F6.SuspendLayout()
        CType(Me.seColWidth6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F5.SuspendLayout()
        CType(Me.seColWidth5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F4.SuspendLayout()
        CType(Me.seColWidth4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F3.SuspendLayout()
        CType(Me.seColWidth3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.cmdHelp)
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.cmdOk)
        Me.PanelControl1.Controls.Add(Me.GroupControl3)
        Me.PanelControl1.Controls.Add(Me.GroupControl2)
        Me.PanelControl1.Controls.Add(Me.GroupControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(685, 362)
        Me.PanelControl1.TabIndex = 1
        '
        'cmdHelp
        '
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Location = New System.Drawing.Point(401, 329)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 31
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(304, 329)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 30
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(205, 329)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.TabIndex = 29
        Me.cmdOk.Text = "OK"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.cbLatLongFormat)
        Me.GroupControl3.Controls.Add(Me.LabelControl18)
        Me.GroupControl3.Controls.Add(Me.GrpTextStyle)
        Me.GroupControl3.Controls.Add(Me.cbDefAngleFormat)
        Me.GroupControl3.Controls.Add(Me.LabelControl25)
        Me.GroupControl3.Controls.Add(Me.seCRVPrec)
        Me.GroupControl3.Controls.Add(Me.seNEPrec)
        Me.GroupControl3.Controls.Add(Me.seLLPrec)
        Me.GroupControl3.Controls.Add(Me.LabelControl24)
        Me.GroupControl3.Controls.Add(Me.LabelControl23)
        Me.GroupControl3.Controls.Add(Me.LabelControl22)
        Me.GroupControl3.Location = New System.Drawing.Point(351, 154)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(322, 160)
        Me.GroupControl3.TabIndex = 2
        Me.GroupControl3.Text = "Text:"
        '
        'cbLatLongFormat
        '
        Me.cbLatLongFormat.EditValue = ""
        Me.cbLatLongFormat.Location = New System.Drawing.Point(142, 134)
        Me.cbLatLongFormat.Name = "cbLatLongFormat"
        Me.cbLatLongFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLatLongFormat.Properties.Items.AddRange(New Object() {"DD°MM'SS""", "DD°MM'", "DD°", "Decimal Degree"})
        Me.cbLatLongFormat.Size = New System.Drawing.Size(82, 20)
        Me.cbLatLongFormat.TabIndex = 33
        '
        'LabelControl18
        '
        Me.LabelControl18.Location = New System.Drawing.Point(52, 137)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl18.TabIndex = 32
        Me.LabelControl18.Text = "Lat/Long Format:"
        '
        'GrpTextStyle
        '
        Me.GrpTextStyle.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GrpTextStyle.Controls.Add(Me.btnRefreshTextStyles)
        Me.GrpTextStyle.Controls.Add(Me.btnTextStyles)
        Me.GrpTextStyle.Controls.Add(Me.cboTextStyles)
        Me.GrpTextStyle.Location = New System.Drawing.Point(5, 29)
        Me.GrpTextStyle.Name = "GrpTextStyle"
        Me.GrpTextStyle.Size = New System.Drawing.Size(312, 40)
        Me.GrpTextStyle.TabIndex = 31
        Me.GrpTextStyle.Text = "GrpTextStyle"
        '
        'btnRefreshTextStyles
        '
        Me.btnRefreshTextStyles.Appearance.Font = New System.Drawing.Font("Wingdings 3", 11.0!)
        Me.btnRefreshTextStyles.Appearance.Options.UseFont = True
        Me.btnRefreshTextStyles.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextStyles.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextStyles.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextStyles.Location = New System.Drawing.Point(281, 8)
        Me.btnRefreshTextStyles.Name = "btnRefreshTextStyles"
        Me.btnRefreshTextStyles.Size = New System.Drawing.Size(23, 23)
        Me.btnRefreshTextStyles.TabIndex = 2
        Me.btnRefreshTextStyles.Text = "P"
        '
        'btnTextStyles
        '
        Me.btnTextStyles.Location = New System.Drawing.Point(12, 8)
        Me.btnTextStyles.Name = "btnTextStyles"
        Me.btnTextStyles.Size = New System.Drawing.Size(63, 23)
        Me.btnTextStyles.TabIndex = 0
        Me.btnTextStyles.Text = "Text Style"
        '
        'cboTextStyles
        '
        Me.cboTextStyles.Location = New System.Drawing.Point(81, 10)
        Me.cboTextStyles.Name = "cboTextStyles"
        Me.cboTextStyles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTextStyles.Properties.NullText = "Select Text Style"
        Me.cboTextStyles.Properties.NullValuePrompt = "Select Text Style"
        Me.cboTextStyles.Size = New System.Drawing.Size(194, 20)
        Me.cboTextStyles.TabIndex = 1
        Me.cboTextStyles.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cboTextStyles.ToolTipTitle = "Match Line"
        '
        'cbDefAngleFormat
        '
        Me.cbDefAngleFormat.EditValue = ""
        Me.cbDefAngleFormat.Location = New System.Drawing.Point(142, 109)
        Me.cbDefAngleFormat.Name = "cbDefAngleFormat"
        Me.cbDefAngleFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbDefAngleFormat.Properties.Items.AddRange(New Object() {"DD°MM'SS""", "DD°MM'", "DD°", "Decimal Degree"})
        Me.cbDefAngleFormat.Size = New System.Drawing.Size(82, 20)
        Me.cbDefAngleFormat.TabIndex = 30
        '
        'LabelControl25
        '
        Me.LabelControl25.Location = New System.Drawing.Point(16, 112)
        Me.LabelControl25.Name = "LabelControl25"
        Me.LabelControl25.Size = New System.Drawing.Size(119, 13)
        Me.LabelControl25.TabIndex = 29
        Me.LabelControl25.Text = "Deflection Angle Format:"
        '
        'seCRVPrec
        '
        Me.seCRVPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seCRVPrec.Location = New System.Drawing.Point(265, 79)
        Me.seCRVPrec.Name = "seCRVPrec"
        Me.seCRVPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seCRVPrec.Size = New System.Drawing.Size(39, 20)
        Me.seCRVPrec.TabIndex = 28
        '
        'seNEPrec
        '
        Me.seNEPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seNEPrec.Location = New System.Drawing.Point(155, 79)
        Me.seNEPrec.Name = "seNEPrec"
        Me.seNEPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seNEPrec.Size = New System.Drawing.Size(39, 20)
        Me.seNEPrec.TabIndex = 27
        '
        'seLLPrec
        '
        Me.seLLPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seLLPrec.Location = New System.Drawing.Point(54, 79)
        Me.seLLPrec.Name = "seLLPrec"
        Me.seLLPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seLLPrec.Size = New System.Drawing.Size(39, 20)
        Me.seLLPrec.TabIndex = 26
        '
        'LabelControl24
        '
        Me.LabelControl24.Location = New System.Drawing.Point(216, 82)
        Me.LabelControl24.Name = "LabelControl24"
        Me.LabelControl24.Size = New System.Drawing.Size(45, 13)
        Me.LabelControl24.TabIndex = 3
        Me.LabelControl24.Text = "CRVPrec:"
        '
        'LabelControl23
        '
        Me.LabelControl23.Location = New System.Drawing.Point(114, 82)
        Me.LabelControl23.Name = "LabelControl23"
        Me.LabelControl23.Size = New System.Drawing.Size(38, 13)
        Me.LabelControl23.TabIndex = 3
        Me.LabelControl23.Text = "NEPrec:"
        '
        'LabelControl22
        '
        Me.LabelControl22.Location = New System.Drawing.Point(16, 82)
        Me.LabelControl22.Name = "LabelControl22"
        Me.LabelControl22.Size = New System.Drawing.Size(35, 13)
        Me.LabelControl22.TabIndex = 3
        Me.LabelControl22.Text = "LLPrec:"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.ceSuffix)
        Me.GroupControl2.Controls.Add(Me.cbLayer)
        Me.GroupControl2.Controls.Add(Me.tbRowHeight)
        Me.GroupControl2.Controls.Add(Me.tbScale)
        Me.GroupControl2.Controls.Add(Me.tbDistance)
        Me.GroupControl2.Controls.Add(Me.CheckEdit2)
        Me.GroupControl2.Controls.Add(Me.LabelControl16)
        Me.GroupControl2.Controls.Add(Me.LabelControl15)
        Me.GroupControl2.Controls.Add(Me.LabelControl17)
        Me.GroupControl2.Controls.Add(Me.LabelControl14)
        Me.GroupControl2.Controls.Add(Me.CheckEdit1)
        Me.GroupControl2.Controls.Add(Me.ceLines)
        Me.GroupControl2.Controls.Add(Me.ceTitles)
        Me.GroupControl2.Controls.Add(Me.seColumn)
        Me.GroupControl2.Controls.Add(Me.LabelControl13)
        Me.GroupControl2.Location = New System.Drawing.Point(12, 154)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(333, 160)
        Me.GroupControl2.TabIndex = 1
        Me.GroupControl2.Text = "Options:"
        '
        'cbLayer
        '
        Me.cbLayer.Location = New System.Drawing.Point(182, 37)
        Me.cbLayer.Name = "cbLayer"
        Me.cbLayer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLayer.Size = New System.Drawing.Size(134, 20)
        Me.cbLayer.TabIndex = 14
        '
        'tbRowHeight
        '
        Me.tbRowHeight.Location = New System.Drawing.Point(182, 92)
        Me.tbRowHeight.Name = "tbRowHeight"
        Me.tbRowHeight.Size = New System.Drawing.Size(44, 20)
        Me.tbRowHeight.TabIndex = 19
        '
        'tbScale
        '
        Me.tbScale.Location = New System.Drawing.Point(271, 70)
        Me.tbScale.Name = "tbScale"
        Me.tbScale.Size = New System.Drawing.Size(44, 20)
        Me.tbScale.TabIndex = 18
        '
        'tbDistance
        '
        Me.tbDistance.Location = New System.Drawing.Point(182, 71)
        Me.tbDistance.Name = "tbDistance"
        Me.tbDistance.Size = New System.Drawing.Size(44, 20)
        Me.tbDistance.TabIndex = 17
        '
        'CheckEdit2
        '
        Me.CheckEdit2.Location = New System.Drawing.Point(3, 92)
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.Caption = "Include Commas"
        Me.CheckEdit2.Size = New System.Drawing.Size(109, 20)
        Me.CheckEdit2.TabIndex = 20
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(118, 95)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl16.TabIndex = 4
        Me.LabelControl16.Text = "Row Height:"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(110, 73)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl15.TabIndex = 4
        Me.LabelControl15.Text = "Gap Distance:"
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(239, 73)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(29, 13)
        Me.LabelControl17.TabIndex = 4
        Me.LabelControl17.Text = "Scale:"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(146, 40)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl14.TabIndex = 4
        Me.LabelControl14.Text = "Layer:"
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(3, 114)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "Only Displayed PI's"
        Me.CheckEdit1.Size = New System.Drawing.Size(116, 20)
        Me.CheckEdit1.TabIndex = 21
        '
        'ceLines
        '
        Me.ceLines.Location = New System.Drawing.Point(55, 69)
        Me.ceLines.Name = "ceLines"
        Me.ceLines.Properties.Caption = "Lines"
        Me.ceLines.Size = New System.Drawing.Size(46, 20)
        Me.ceLines.TabIndex = 16
        '
        'ceTitles
        '
        Me.ceTitles.Location = New System.Drawing.Point(3, 69)
        Me.ceTitles.Name = "ceTitles"
        Me.ceTitles.Properties.Caption = "Titles"
        Me.ceTitles.Size = New System.Drawing.Size(44, 20)
        Me.ceTitles.TabIndex = 15
        '
        'seColumn
        '
        Me.seColumn.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColumn.Location = New System.Drawing.Point(60, 37)
        Me.seColumn.Name = "seColumn"
        Me.seColumn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColumn.Properties.IsFloatValue = False
        Me.seColumn.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.seColumn.Properties.MinValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.seColumn.Size = New System.Drawing.Size(41, 20)
        Me.seColumn.TabIndex = 13
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(5, 40)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(51, 13)
        Me.LabelControl13.TabIndex = 0
        Me.LabelControl13.Text = "# Columns"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.F1)
        Me.GroupControl1.Controls.Add(Me.F2)
        Me.GroupControl1.Controls.Add(Me.F6)
        Me.GroupControl1.Controls.Add(Me.F5)
        Me.GroupControl1.Controls.Add(Me.F4)
        Me.GroupControl1.Controls.Add(Me.F3)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(661, 127)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Titles:"
        '
        'F1
        '
        Me.F1.Controls.Add(Me.seColWidth1)
        Me.F1.Controls.Add(Me.cbColumn1)
        Me.F1.Controls.Add(Me.LabelControl2)
        Me.F1.Controls.Add(Me.LabelControl1)
        Me.F1.Location = New System.Drawing.Point(6, 24)
        Me.F1.Name = "F1"
        Me.F1.Size = New System.Drawing.Size(102, 100)
        Me.F1.TabIndex = 32
        '
        'seColWidth1
        '
        Me.seColWidth1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth1.Location = New System.Drawing.Point(6, 69)
        Me.seColWidth1.Name = "seColWidth1"
        Me.seColWidth1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth1.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.seColWidth1.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth1.TabIndex = 2
        '
        'cbColumn1
        '
        Me.cbColumn1.Location = New System.Drawing.Point(6, 25)
        Me.cbColumn1.Name = "cbColumn1"
        Me.cbColumn1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn1.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn1.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(9, 54)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl2.TabIndex = 7
        Me.LabelControl2.Text = "Column Width:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(25, 10)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Column 1"
        '
        'F2
        '
        Me.F2.Controls.Add(Me.seColWidth2)
        Me.F2.Controls.Add(Me.cbColumn2)
        Me.F2.Controls.Add(Me.LabelControl4)
        Me.F2.Controls.Add(Me.LabelControl3)
        Me.F2.Location = New System.Drawing.Point(116, 24)
        Me.F2.Name = "F2"
        Me.F2.Size = New System.Drawing.Size(102, 100)
        Me.F2.TabIndex = 31
        '
        'seColWidth2
        '
        Me.seColWidth2.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth2.Location = New System.Drawing.Point(6, 69)
        Me.seColWidth2.Name = "seColWidth2"
        Me.seColWidth2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth2.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth2.TabIndex = 4
        '
        'cbColumn2
        '
        Me.cbColumn2.Location = New System.Drawing.Point(6, 25)
        Me.cbColumn2.Name = "cbColumn2"
        Me.cbColumn2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn2.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn2.TabIndex = 3
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(6, 54)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl4.TabIndex = 0
        Me.LabelControl4.Text = "Column Width:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(6, 10)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl3.TabIndex = 0
        Me.LabelControl3.Text = "Column 2"
        '
        'F6
        '
        Me.F6.Controls.Add(Me.seColWidth6)
        Me.F6.Controls.Add(Me.cbColumn6)
        Me.F6.Controls.Add(Me.LabelControl12)
        Me.F6.Controls.Add(Me.LabelControl11)
        Me.F6.Location = New System.Drawing.Point(555, 25)
        Me.F6.Name = "F6"
        Me.F6.Size = New System.Drawing.Size(102, 100)
        Me.F6.TabIndex = 30
        '
        'seColWidth6
        '
        Me.seColWidth6.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth6.Location = New System.Drawing.Point(6, 68)
        Me.seColWidth6.Name = "seColWidth6"
        Me.seColWidth6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth6.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth6.TabIndex = 12
        '
        'cbColumn6
        '
        Me.cbColumn6.Location = New System.Drawing.Point(6, 24)
        Me.cbColumn6.Name = "cbColumn6"
        Me.cbColumn6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn6.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn6.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn6.TabIndex = 11
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(9, 53)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl12.TabIndex = 23
        Me.LabelControl12.Text = "Column Width:"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(23, 9)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl11.TabIndex = 24
        Me.LabelControl11.Text = "Column 6"
        '
        'F5
        '
        Me.F5.Controls.Add(Me.seColWidth5)
        Me.F5.Controls.Add(Me.cbColumn5)
        Me.F5.Controls.Add(Me.LabelControl10)
        Me.F5.Controls.Add(Me.LabelControl9)
        Me.F5.Location = New System.Drawing.Point(446, 25)
        Me.F5.Name = "F5"
        Me.F5.Size = New System.Drawing.Size(102, 100)
        Me.F5.TabIndex = 29
        '
        'seColWidth5
        '
        Me.seColWidth5.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth5.Location = New System.Drawing.Point(6, 68)
        Me.seColWidth5.Name = "seColWidth5"
        Me.seColWidth5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth5.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth5.TabIndex = 10
        '
        'cbColumn5
        '
        Me.cbColumn5.Location = New System.Drawing.Point(6, 24)
        Me.cbColumn5.Name = "cbColumn5"
        Me.cbColumn5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn5.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn5.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn5.TabIndex = 9
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(9, 53)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl10.TabIndex = 19
        Me.LabelControl10.Text = "Column Width:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(23, 9)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl9.TabIndex = 20
        Me.LabelControl9.Text = "Column 5"
        '
        'F4
        '
        Me.F4.Controls.Add(Me.seColWidth4)
        Me.F4.Controls.Add(Me.cbColumn4)
        Me.F4.Controls.Add(Me.LabelControl8)
        Me.F4.Controls.Add(Me.LabelControl7)
        Me.F4.Location = New System.Drawing.Point(337, 25)
        Me.F4.Name = "F4"
        Me.F4.Size = New System.Drawing.Size(102, 100)
        Me.F4.TabIndex = 28
        '
        'seColWidth4
        '
        Me.seColWidth4.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth4.Location = New System.Drawing.Point(6, 68)
        Me.seColWidth4.Name = "seColWidth4"
        Me.seColWidth4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth4.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth4.TabIndex = 8
        '
        'cbColumn4
        '
        Me.cbColumn4.Location = New System.Drawing.Point(6, 24)
        Me.cbColumn4.Name = "cbColumn4"
        Me.cbColumn4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn4.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn4.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn4.TabIndex = 7
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(12, 53)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl8.TabIndex = 15
        Me.LabelControl8.Text = "Column Width:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(23, 9)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl7.TabIndex = 16
        Me.LabelControl7.Text = "Column 4"
        '
        'F3
        '
        Me.F3.Controls.Add(Me.seColWidth3)
        Me.F3.Controls.Add(Me.cbColumn3)
        Me.F3.Controls.Add(Me.LabelControl6)
        Me.F3.Controls.Add(Me.LabelControl5)
        Me.F3.Location = New System.Drawing.Point(227, 24)
        Me.F3.Name = "F3"
        Me.F3.Size = New System.Drawing.Size(102, 100)
        Me.F3.TabIndex = 27
        '
        'seColWidth3
        '
        Me.seColWidth3.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth3.Location = New System.Drawing.Point(6, 69)
        Me.seColWidth3.Name = "seColWidth3"
        Me.seColWidth3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth3.Size = New System.Drawing.Size(90, 20)
        Me.seColWidth3.TabIndex = 6
        '
        'cbColumn3
        '
        Me.cbColumn3.Location = New System.Drawing.Point(6, 25)
        Me.cbColumn3.Name = "cbColumn3"
        Me.cbColumn3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn3.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn3.Size = New System.Drawing.Size(90, 20)
        Me.cbColumn3.TabIndex = 5
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(9, 54)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl6.TabIndex = 11
        Me.LabelControl6.Text = "Column Width:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(25, 10)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(44, 13)
        Me.LabelControl5.TabIndex = 12
        Me.LabelControl5.Text = "Column 3"
        '
        'ceSuffix
        '
        Me.ceSuffix.Location = New System.Drawing.Point(3, 134)
        Me.ceSuffix.Name = "ceSuffix"
        Me.ceSuffix.Properties.Caption = "Display Suffix"
        Me.ceSuffix.Size = New System.Drawing.Size(116, 20)
        Me.ceSuffix.TabIndex = 22
        '
        'PI_table_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 362)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("PI_table_Form.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "PI_table_Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PI Table Definition"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.cbLatLongFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpTextStyle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpTextStyle.ResumeLayout(False)
        CType(Me.cboTextStyles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDefAngleFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seCRVPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seNEPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seLLPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        CType(Me.cbLayer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbRowHeight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDistance.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceLines.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceTitles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seColumn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.F1.ResumeLayout(False)
        Me.F1.PerformLayout()
        CType(Me.seColWidth1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F2.ResumeLayout(False)
        Me.F2.PerformLayout()
        CType(Me.seColWidth2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F6.ResumeLayout(False)
        Me.F6.PerformLayout()
        CType(Me.seColWidth6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F5.ResumeLayout(False)
        Me.F5.PerformLayout()
        CType(Me.seColWidth5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F4.ResumeLayout(False)
        Me.F4.PerformLayout()
        CType(Me.seColWidth4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F3.ResumeLayout(False)
        Me.F3.PerformLayout()
        CType(Me.seColWidth3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbColumn3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceSuffix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdHelp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GrpTextStyle As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnRefreshTextStyles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnTextStyles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboTextStyles As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cbDefAngleFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl25 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents seCRVPrec As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents seNEPrec As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents seLLPrec As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl24 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl23 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl22 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbLayer As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents tbRowHeight As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbScale As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDistance As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CheckEdit2 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceLines As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceTitles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents seColumn As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents F1 As Windows.Forms.Panel
    Friend WithEvents seColWidth1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents F2 As Windows.Forms.Panel
    Friend WithEvents seColWidth2 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents F6 As Windows.Forms.Panel
    Friend WithEvents seColWidth6 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn6 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents F5 As Windows.Forms.Panel
    Friend WithEvents seColWidth5 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn5 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents F4 As Windows.Forms.Panel
    Friend WithEvents seColWidth4 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn4 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents F3 As Windows.Forms.Panel
    Friend WithEvents seColWidth3 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbColumn3 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbLatLongFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ceSuffix As DevExpress.XtraEditors.CheckEdit
End Class
