Partial Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(NewSmartGroup))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl21 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdShowTemp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteGroup = New DevExpress.XtraEditors.SimpleButton()
        Me.dbGroup = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdGenerateTemp = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupGrid = New DevExpress.XtraGrid.GridControl()
        Me.GroupGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnBorderRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.tbDWGNo = New DevExpress.XtraEditors.TextEdit()
        Me.grpmatchlines = New DevExpress.XtraEditors.GroupControl()
        Me.tbOverlap = New DevExpress.XtraEditors.SpinEdit()
        Me.cbToEdge = New DevExpress.XtraEditors.CheckEdit()
        Me.obOverlap = New DevExpress.XtraEditors.CheckEdit()
        Me.cbMLPerp = New DevExpress.XtraEditors.CheckEdit()
        Me.GrpStationType = New DevExpress.XtraEditors.GroupControl()
        Me.obHorizontal = New DevExpress.XtraEditors.CheckEdit()
        Me.obSlope = New DevExpress.XtraEditors.CheckEdit()
        Me.tbDir = New DevExpress.XtraEditors.ButtonEdit()
        Me.tbDwgNoIncr = New DevExpress.XtraEditors.SpinEdit()
        Me.tbDWGNo_old = New DevExpress.XtraEditors.SpinEdit()
        Me.tbEndDis = New DevExpress.XtraEditors.SpinEdit()
        Me.tbBegDis = New DevExpress.XtraEditors.SpinEdit()
        Me.tbScale = New DevExpress.XtraEditors.SpinEdit()
        Me.Tblf = New DevExpress.XtraEditors.SpinEdit()
        Me.tbinches = New DevExpress.XtraEditors.SpinEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lblTotLFSS = New DevExpress.XtraEditors.TextEdit()
        Me.lblNoShts = New DevExpress.XtraEditors.TextEdit()
        Me.lblTotLF = New DevExpress.XtraEditors.TextEdit()
        Me.lblEsta = New DevExpress.XtraEditors.TextEdit()
        Me.lblBsta = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDwgNoPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.tbPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.DdBorder = New DevExpress.XtraEditors.LookUpEdit()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDesc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.PanelControl1, ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.dbGroup.Properties, ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GroupGrid, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupGridView, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpmatchlines, ComponentModel.ISupportInitialize).BeginInit()
        Me.grpmatchlines.SuspendLayout()
        CType(Me.tbOverlap.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbToEdge.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obOverlap.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMLPerp.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpStationType, ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpStationType.SuspendLayout()
        CType(Me.obHorizontal.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obSlope.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDir.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoIncr.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo_old.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEndDis.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbBegDis.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbScale.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tblf.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbinches.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.lblTotLFSS.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblNoShts.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTotLF.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblEsta.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBsta.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoPrefix.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPrefix.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DdBorder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDesc.Properties, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl21)
        Me.PanelControl1.Controls.Add(Me.cmdShowTemp)
        Me.PanelControl1.Controls.Add(Me.cmdDeleteGroup)
        Me.PanelControl1.Controls.Add(Me.dbGroup)
        Me.PanelControl1.Controls.Add(Me.LabelControl18)
        Me.PanelControl1.Controls.Add(Me.cmdGenerateTemp)
        Me.PanelControl1.Controls.Add(Me.GroupBox1)
        Me.PanelControl1.Controls.Add(Me.btnBorderRefresh)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo)
        Me.PanelControl1.Controls.Add(Me.grpmatchlines)
        Me.PanelControl1.Controls.Add(Me.GrpStationType)
        Me.PanelControl1.Controls.Add(Me.tbDir)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoIncr)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo_old)
        Me.PanelControl1.Controls.Add(Me.tbEndDis)
        Me.PanelControl1.Controls.Add(Me.tbBegDis)
        Me.PanelControl1.Controls.Add(Me.tbScale)
        Me.PanelControl1.Controls.Add(Me.Tblf)
        Me.PanelControl1.Controls.Add(Me.tbinches)
        Me.PanelControl1.Controls.Add(Me.GroupControl1)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoPrefix)
        Me.PanelControl1.Controls.Add(Me.tbPrefix)
        Me.PanelControl1.Controls.Add(Me.DdBorder)
        Me.PanelControl1.Controls.Add(Me.tbName)
        Me.PanelControl1.Controls.Add(Me.LabelControl6)
        Me.PanelControl1.Controls.Add(Me.LabelControl8)
        Me.PanelControl1.Controls.Add(Me.LabelControl7)
        Me.PanelControl1.Controls.Add(Me.LabelControl12)
        Me.PanelControl1.Controls.Add(Me.LabelControl11)
        Me.PanelControl1.Controls.Add(Me.LabelControl10)
        Me.PanelControl1.Controls.Add(Me.LabelControl9)
        Me.PanelControl1.Controls.Add(Me.LabelControl5)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.tbDesc)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(650, 664)
        Me.PanelControl1.TabIndex = 5
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(42, 118)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(36, 13)
        Me.LabelControl21.TabIndex = 62
        Me.LabelControl21.Text = "Border:"
        '
        'cmdShowTemp
        '
        Me.cmdShowTemp.Enabled = False
        Me.cmdShowTemp.Location = New System.Drawing.Point(336, 396)
        Me.cmdShowTemp.Name = "cmdShowTemp"
        Me.cmdShowTemp.Size = New System.Drawing.Size(109, 23)
        Me.cmdShowTemp.TabIndex = 57
        Me.cmdShowTemp.Text = "Show Templates"
        Me.cmdShowTemp.Visible = False
        '
        'cmdDeleteGroup
        '
        Me.cmdDeleteGroup.Location = New System.Drawing.Point(463, 430)
        Me.cmdDeleteGroup.Name = "cmdDeleteGroup"
        Me.cmdDeleteGroup.Size = New System.Drawing.Size(135, 23)
        Me.cmdDeleteGroup.TabIndex = 59
        Me.cmdDeleteGroup.Text = "Delete Selected Group"
        '
        'dbGroup
        '
        Me.dbGroup.Location = New System.Drawing.Point(84, 431)
        Me.dbGroup.Name = "dbGroup"
        Me.dbGroup.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.dbGroup.Properties.NullText = ""
        Me.dbGroup.Properties.NullValuePrompt = "Select Group"
        Me.dbGroup.Properties.NullValuePromptShowForEmptyValue = True
        Me.dbGroup.Size = New System.Drawing.Size(370, 20)
        Me.dbGroup.TabIndex = 58
        Me.dbGroup.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl18
        '
        Me.LabelControl18.Location = New System.Drawing.Point(37, 436)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(33, 13)
        Me.LabelControl18.TabIndex = 60
        Me.LabelControl18.Text = "Group:"
        '
        'cmdGenerateTemp
        '
        Me.cmdGenerateTemp.Location = New System.Drawing.Point(75, 396)
        Me.cmdGenerateTemp.Name = "cmdGenerateTemp"
        Me.cmdGenerateTemp.Size = New System.Drawing.Size(109, 23)
        Me.cmdGenerateTemp.TabIndex = 56
        Me.cmdGenerateTemp.Text = "Generate Templates"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupGrid)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 466)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(591, 174)
        Me.GroupBox1.TabIndex = 61
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sheets Info"
        '
        'GroupGrid
        '
        Me.GroupGrid.Location = New System.Drawing.Point(13, 18)
        Me.GroupGrid.MainView = Me.GroupGridView
        Me.GroupGrid.Name = "GroupGrid"
        Me.GroupGrid.Size = New System.Drawing.Size(561, 150)
        Me.GroupGrid.TabIndex = 52
        Me.GroupGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GroupGridView})
        '
        'GroupGridView
        '
        Me.GroupGridView.GridControl = Me.GroupGrid
        Me.GroupGridView.Name = "GroupGridView"
        Me.GroupGridView.OptionsBehavior.Editable = False
        Me.GroupGridView.OptionsCustomization.AllowGroup = False
        Me.GroupGridView.OptionsView.ShowGroupPanel = False
        '
        'btnBorderRefresh
        '
        Me.btnBorderRefresh.Appearance.Font = New Drawing.Font("Wingdings 3", 11.0!)
        Me.btnBorderRefresh.Appearance.Options.UseFont = True
        Me.btnBorderRefresh.BackgroundImageLayout = ImageLayout.None
        Me.btnBorderRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnBorderRefresh.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnBorderRefresh.Location = New System.Drawing.Point(303, 115)
        Me.btnBorderRefresh.Name = "btnBorderRefresh"
        Me.btnBorderRefresh.Size = New System.Drawing.Size(23, 23)
        Me.btnBorderRefresh.TabIndex = 31
        Me.btnBorderRefresh.Text = "P"
        Me.btnBorderRefresh.ToolTip = "Refresh Text Style"
        '
        'tbDWGNo
        '
        Me.tbDWGNo.EditValue = "1"
        Me.tbDWGNo.Location = New System.Drawing.Point(160, 327)
        Me.tbDWGNo.Name = "tbDWGNo"
        Me.tbDWGNo.Properties.MaxLength = 255
        Me.tbDWGNo.Properties.NullValuePrompt = "Group Description"
        Me.tbDWGNo.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbDWGNo.RightToLeft = RightToLeft.Yes
        Me.tbDWGNo.Size = New System.Drawing.Size(99, 20)
        Me.tbDWGNo.TabIndex = 13
        Me.tbDWGNo.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'grpmatchlines
        '
        Me.grpmatchlines.Controls.Add(Me.tbOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbToEdge)
        Me.grpmatchlines.Controls.Add(Me.obOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbMLPerp)
        Me.grpmatchlines.Location = New System.Drawing.Point(336, 180)
        Me.grpmatchlines.Name = "grpmatchlines"
        Me.grpmatchlines.Size = New System.Drawing.Size(271, 114)
        Me.grpmatchlines.TabIndex = 15
        Me.grpmatchlines.Text = "Matchlines"
        '
        'tbOverlap
        '
        Me.tbOverlap.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbOverlap.Location = New System.Drawing.Point(138, 25)
        Me.tbOverlap.Name = "tbOverlap"
        Me.tbOverlap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.tbOverlap.Size = New System.Drawing.Size(82, 20)
        Me.tbOverlap.TabIndex = 16
        Me.tbOverlap.ToolTip = "Specify the measure of overlap in the World Units On Sheet Units Example: 20 for " &
    "20 Feet or 20 Metres"
        Me.tbOverlap.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbOverlap.ToolTipTitle = "Matchline Overlap"
        '
        'cbToEdge
        '
        Me.cbToEdge.Location = New System.Drawing.Point(21, 51)
        Me.cbToEdge.Name = "cbToEdge"
        Me.cbToEdge.Properties.Caption = "Viewport To Edge"
        Me.cbToEdge.Size = New System.Drawing.Size(127, 19)
        Me.cbToEdge.TabIndex = 17
        Me.cbToEdge.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw are" &
    "a."
        Me.cbToEdge.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'obOverlap
        '
        Me.obOverlap.Location = New System.Drawing.Point(5, 24)
        Me.obOverlap.Name = "obOverlap"
        Me.obOverlap.Properties.Caption = "Match Line Overlap"
        Me.obOverlap.Size = New System.Drawing.Size(127, 19)
        Me.obOverlap.TabIndex = 15
        '
        'cbMLPerp
        '
        Me.cbMLPerp.Location = New System.Drawing.Point(21, 76)
        Me.cbMLPerp.Name = "cbMLPerp"
        Me.cbMLPerp.Properties.Caption = "Match Lines Perpendicular to Route"
        Me.cbMLPerp.Size = New System.Drawing.Size(191, 19)
        Me.cbMLPerp.TabIndex = 18
        '
        'GrpStationType
        '
        Me.GrpStationType.Controls.Add(Me.obHorizontal)
        Me.GrpStationType.Controls.Add(Me.obSlope)
        Me.GrpStationType.Location = New System.Drawing.Point(336, 303)
        Me.GrpStationType.Name = "GrpStationType"
        Me.GrpStationType.Size = New System.Drawing.Size(271, 69)
        Me.GrpStationType.TabIndex = 14
        Me.GrpStationType.Text = "Station Type:"
        '
        'obHorizontal
        '
        Me.obHorizontal.EditValue = True
        Me.obHorizontal.Location = New System.Drawing.Point(29, 34)
        Me.obHorizontal.Name = "obHorizontal"
        Me.obHorizontal.Properties.Caption = "Horizontal Stations"
        Me.obHorizontal.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obHorizontal.Properties.RadioGroupIndex = 0
        Me.obHorizontal.Size = New System.Drawing.Size(110, 19)
        Me.obHorizontal.TabIndex = 19
        '
        'obSlope
        '
        Me.obSlope.Location = New System.Drawing.Point(145, 34)
        Me.obSlope.Name = "obSlope"
        Me.obSlope.Properties.Caption = "Slope Stations"
        Me.obSlope.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obSlope.Properties.RadioGroupIndex = 0
        Me.obSlope.Size = New System.Drawing.Size(191, 19)
        Me.obSlope.TabIndex = 10
        Me.obSlope.TabStop = False
        '
        'tbDir
        '
        Me.tbDir.Location = New System.Drawing.Point(125, 81)
        Me.tbDir.Name = "tbDir"
        Me.tbDir.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbDir.Size = New System.Drawing.Size(173, 20)
        Me.tbDir.TabIndex = 3
        Me.tbDir.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDwgNoIncr
        '
        Me.tbDwgNoIncr.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Location = New System.Drawing.Point(160, 353)
        Me.tbDwgNoIncr.Name = "tbDwgNoIncr"
        Me.tbDwgNoIncr.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.tbDwgNoIncr.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.tbDwgNoIncr.Properties.NullText = "1"
        Me.tbDwgNoIncr.Size = New System.Drawing.Size(99, 20)
        Me.tbDwgNoIncr.TabIndex = 14
        Me.tbDwgNoIncr.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDWGNo_old
        '
        Me.tbDWGNo_old.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbDWGNo_old.Location = New System.Drawing.Point(160, 327)
        Me.tbDWGNo_old.Name = "tbDWGNo_old"
        Me.tbDWGNo_old.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject3, "", Nothing, Nothing, True)})
        Me.tbDWGNo_old.Size = New System.Drawing.Size(99, 20)
        Me.tbDWGNo_old.TabIndex = 12
        Me.tbDWGNo_old.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbEndDis
        '
        Me.tbEndDis.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbEndDis.Location = New System.Drawing.Point(160, 250)
        Me.tbEndDis.Name = "tbEndDis"
        Me.tbEndDis.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject4, "", Nothing, Nothing, True)})
        Me.tbEndDis.Size = New System.Drawing.Size(100, 20)
        Me.tbEndDis.TabIndex = 10
        Me.tbEndDis.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbBegDis
        '
        Me.tbBegDis.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbBegDis.Location = New System.Drawing.Point(160, 224)
        Me.tbBegDis.Name = "tbBegDis"
        Me.tbBegDis.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject5, "", Nothing, Nothing, True)})
        Me.tbBegDis.Size = New System.Drawing.Size(100, 20)
        Me.tbBegDis.TabIndex = 9
        Me.tbBegDis.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbScale
        '
        Me.tbScale.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbScale.Location = New System.Drawing.Point(160, 198)
        Me.tbScale.Name = "tbScale"
        Me.tbScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject6, "", Nothing, Nothing, True)})
        Me.tbScale.Size = New System.Drawing.Size(100, 20)
        Me.tbScale.TabIndex = 8
        Me.tbScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'Tblf
        '
        Me.Tblf.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Tblf.Location = New System.Drawing.Point(160, 172)
        Me.Tblf.Name = "Tblf"
        Me.Tblf.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject7, "", Nothing, Nothing, True)})
        Me.Tblf.Size = New System.Drawing.Size(100, 20)
        Me.Tblf.TabIndex = 7
        Me.Tblf.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbinches
        '
        Me.tbinches.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbinches.Location = New System.Drawing.Point(160, 145)
        Me.tbinches.Name = "tbinches"
        Me.tbinches.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject8, "", Nothing, Nothing, True)})
        Me.tbinches.Size = New System.Drawing.Size(100, 20)
        Me.tbinches.TabIndex = 6
        Me.tbinches.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.lblTotLFSS)
        Me.GroupControl1.Controls.Add(Me.lblNoShts)
        Me.GroupControl1.Controls.Add(Me.lblTotLF)
        Me.GroupControl1.Controls.Add(Me.lblEsta)
        Me.GroupControl1.Controls.Add(Me.lblBsta)
        Me.GroupControl1.Controls.Add(Me.LabelControl17)
        Me.GroupControl1.Controls.Add(Me.LabelControl16)
        Me.GroupControl1.Controls.Add(Me.LabelControl15)
        Me.GroupControl1.Controls.Add(Me.LabelControl14)
        Me.GroupControl1.Controls.Add(Me.LabelControl13)
        Me.GroupControl1.Location = New System.Drawing.Point(336, 11)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(271, 164)
        Me.GroupControl1.TabIndex = 7
        Me.GroupControl1.Text = "Centerline Info:"
        '
        'lblTotLFSS
        '
        Me.lblTotLFSS.Location = New System.Drawing.Point(83, 132)
        Me.lblTotLFSS.Name = "lblTotLFSS"
        Me.lblTotLFSS.Properties.AppearanceReadOnly.BorderColor = Drawing.Color.Transparent
        Me.lblTotLFSS.Properties.AppearanceReadOnly.ForeColor = Drawing.Color.Black
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLFSS.Properties.ReadOnly = True
        Me.lblTotLFSS.Size = New System.Drawing.Size(162, 20)
        Me.lblTotLFSS.TabIndex = 1
        '
        'lblNoShts
        '
        Me.lblNoShts.Location = New System.Drawing.Point(83, 106)
        Me.lblNoShts.Name = "lblNoShts"
        Me.lblNoShts.Properties.AppearanceReadOnly.BorderColor = Drawing.Color.Transparent
        Me.lblNoShts.Properties.AppearanceReadOnly.ForeColor = Drawing.Color.Black
        Me.lblNoShts.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblNoShts.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblNoShts.Properties.ReadOnly = True
        Me.lblNoShts.Size = New System.Drawing.Size(162, 20)
        Me.lblNoShts.TabIndex = 1
        '
        'lblTotLF
        '
        Me.lblTotLF.Location = New System.Drawing.Point(83, 80)
        Me.lblTotLF.Name = "lblTotLF"
        Me.lblTotLF.Properties.AppearanceReadOnly.BorderColor = Drawing.Color.Transparent
        Me.lblTotLF.Properties.AppearanceReadOnly.ForeColor = Drawing.Color.Black
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLF.Properties.ReadOnly = True
        Me.lblTotLF.Size = New System.Drawing.Size(162, 20)
        Me.lblTotLF.TabIndex = 1
        '
        'lblEsta
        '
        Me.lblEsta.Location = New System.Drawing.Point(83, 54)
        Me.lblEsta.Name = "lblEsta"
        Me.lblEsta.Properties.AppearanceReadOnly.BorderColor = Drawing.Color.Transparent
        Me.lblEsta.Properties.AppearanceReadOnly.ForeColor = Drawing.Color.Black
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblEsta.Properties.ReadOnly = True
        Me.lblEsta.Size = New System.Drawing.Size(162, 20)
        Me.lblEsta.TabIndex = 1
        '
        'lblBsta
        '
        Me.lblBsta.Location = New System.Drawing.Point(83, 30)
        Me.lblBsta.Name = "lblBsta"
        Me.lblBsta.Properties.AppearanceReadOnly.BorderColor = Drawing.Color.Transparent
        Me.lblBsta.Properties.AppearanceReadOnly.ForeColor = Drawing.Color.Black
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblBsta.Properties.ReadOnly = True
        Me.lblBsta.Size = New System.Drawing.Size(162, 20)
        Me.lblBsta.TabIndex = 1
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(10, 135)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl17.TabIndex = 0
        Me.LabelControl17.Text = "Slope Length:"
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(10, 109)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl16.TabIndex = 0
        Me.LabelControl16.Text = "No. of Sheets:"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(10, 83)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(68, 13)
        Me.LabelControl15.TabIndex = 0
        Me.LabelControl15.Text = "Horiz. Length:"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(10, 57)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl14.TabIndex = 0
        Me.LabelControl14.Text = "End Station:"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(10, 33)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl13.TabIndex = 0
        Me.LabelControl13.Text = "Begin Station:"
        '
        'tbDwgNoPrefix
        '
        Me.tbDwgNoPrefix.Location = New System.Drawing.Point(160, 301)
        Me.tbDwgNoPrefix.Name = "tbDwgNoPrefix"
        Me.tbDwgNoPrefix.Size = New System.Drawing.Size(100, 20)
        Me.tbDwgNoPrefix.TabIndex = 12
        Me.tbDwgNoPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbPrefix
        '
        Me.tbPrefix.Location = New System.Drawing.Point(160, 275)
        Me.tbPrefix.Name = "tbPrefix"
        Me.tbPrefix.Size = New System.Drawing.Size(100, 20)
        Me.tbPrefix.TabIndex = 11
        Me.tbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'DdBorder
        '
        Me.DdBorder.Location = New System.Drawing.Point(84, 115)
        Me.DdBorder.Name = "DdBorder"
        Me.DdBorder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.DdBorder.Properties.NullText = ""
        Me.DdBorder.Properties.NullValuePrompt = "Select Border for Group"
        Me.DdBorder.Properties.NullValuePromptShowForEmptyValue = True
        Me.DdBorder.Size = New System.Drawing.Size(215, 20)
        Me.DdBorder.TabIndex = 5
        Me.DdBorder.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(84, 19)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.MaxLength = 50
        Me.tbName.Properties.NullValuePrompt = "Group Name "
        Me.tbName.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbName.Size = New System.Drawing.Size(214, 20)
        Me.tbName.TabIndex = 1
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(81, 198)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(74, 13)
        Me.LabelControl6.TabIndex = 0
        Me.LabelControl6.Text = "Viewport Scale:"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(21, 250)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(133, 13)
        Me.LabelControl8.TabIndex = 0
        Me.LabelControl8.Text = "Distance to Pad Last Sheet:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(21, 224)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(134, 13)
        Me.LabelControl7.TabIndex = 0
        Me.LabelControl7.Text = "Distance to Pad First Sheet:"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(65, 354)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(89, 13)
        Me.LabelControl12.TabIndex = 0
        Me.LabelControl12.Text = "Drawing No. Incr.:"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(64, 328)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(90, 13)
        Me.LabelControl11.TabIndex = 0
        Me.LabelControl11.Text = "Start Drawing No.:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(78, 302)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(76, 13)
        Me.LabelControl10.TabIndex = 0
        Me.LabelControl10.Text = "Dwg No. Prefix:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(74, 276)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(81, 13)
        Me.LabelControl9.TabIndex = 0
        Me.LabelControl9.Text = "File Name Prefix:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(57, 172)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(98, 13)
        Me.LabelControl5.TabIndex = 0
        Me.LabelControl5.Text = "Linear Units Per Sht:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(63, 146)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(92, 13)
        Me.LabelControl4.TabIndex = 0
        Me.LabelControl4.Text = "Units used Per Sht:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(15, 84)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(103, 13)
        Me.LabelControl3.TabIndex = 0
        Me.LabelControl3.Text = "Directory For Sheets:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(21, 54)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(57, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Description:"
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(84, 52)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.MaxLength = 255
        Me.tbDesc.Properties.NullValuePrompt = "Group Description"
        Me.tbDesc.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbDesc.Size = New System.Drawing.Size(214, 20)
        Me.tbDesc.TabIndex = 2
        Me.tbDesc.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(46, 20)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Name:"
        '
        'NewSmartGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 664)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), Drawing.Icon)
        Me.Margin = New Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewSmartGroup"
        Me.Text = "New Smart Group"
        CType(Me.PanelControl1, ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.dbGroup.Properties, ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GroupGrid, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupGridView, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpmatchlines, ComponentModel.ISupportInitialize).EndInit()
        Me.grpmatchlines.ResumeLayout(False)
        CType(Me.tbOverlap.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbToEdge.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obOverlap.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMLPerp.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpStationType, ComponentModel.ISupportInitialize).EndInit()
        Me.GrpStationType.ResumeLayout(False)
        CType(Me.obHorizontal.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obSlope.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDir.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoIncr.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo_old.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEndDis.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbBegDis.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbScale.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tblf.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbinches.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.lblTotLFSS.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblNoShts.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTotLF.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblEsta.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBsta.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoPrefix.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPrefix.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdBorder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDesc.Properties, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
