<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewGroup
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
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject15 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject16 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject17 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject18 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject19 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject20 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject21 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject22 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject23 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject24 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject25 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject26 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject27 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject28 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject29 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject30 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject31 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject32 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewGroup))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.chkEditApplyFilter = New DevExpress.XtraEditors.CheckEdit()
        Me.radGrpLeftRightGroup = New DevExpress.XtraEditors.RadioGroup()
        Me.chkStaionRange = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl21 = New DevExpress.XtraEditors.LabelControl()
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
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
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
        Me.tbPSXREF = New DevExpress.XtraEditors.TextEdit()
        Me.tbMSXREF = New DevExpress.XtraEditors.TextEdit()
        Me.TextEdit2 = New DevExpress.XtraEditors.TextEdit()
        Me.tbMSImage = New DevExpress.XtraEditors.TextEdit()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.tbDwgNoPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.tbPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.DdBorder = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmdBorder = New DevExpress.XtraEditors.SimpleButton()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDwgNoIncr = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl20 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDWGNo = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDesc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.chkEditApplyFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.radGrpLeftRightGroup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkStaionRange.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpmatchlines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpmatchlines.SuspendLayout()
        CType(Me.tbOverlap.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbToEdge.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obOverlap.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMLPerp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpStationType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpStationType.SuspendLayout()
        CType(Me.obHorizontal.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obSlope.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDir.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoIncr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo_old.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEndDis.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbBegDis.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tblf.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbinches.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblNoShts.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPSXREF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMSXREF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMSImage.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.chkEditApplyFilter)
        Me.PanelControl1.Controls.Add(Me.radGrpLeftRightGroup)
        Me.PanelControl1.Controls.Add(Me.chkStaionRange)
        Me.PanelControl1.Controls.Add(Me.LabelControl21)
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
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.cmdOK)
        Me.PanelControl1.Controls.Add(Me.GroupControl1)
        Me.PanelControl1.Controls.Add(Me.tbPSXREF)
        Me.PanelControl1.Controls.Add(Me.tbMSXREF)
        Me.PanelControl1.Controls.Add(Me.TextEdit2)
        Me.PanelControl1.Controls.Add(Me.tbMSImage)
        Me.PanelControl1.Controls.Add(Me.TextEdit1)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoPrefix)
        Me.PanelControl1.Controls.Add(Me.tbPrefix)
        Me.PanelControl1.Controls.Add(Me.DdBorder)
        Me.PanelControl1.Controls.Add(Me.cmdBorder)
        Me.PanelControl1.Controls.Add(Me.tbName)
        Me.PanelControl1.Controls.Add(Me.LabelControl6)
        Me.PanelControl1.Controls.Add(Me.LabelControl8)
        Me.PanelControl1.Controls.Add(Me.LabelControl7)
        Me.PanelControl1.Controls.Add(Me.lblDwgNoIncr)
        Me.PanelControl1.Controls.Add(Me.LabelControl20)
        Me.PanelControl1.Controls.Add(Me.LabelControl19)
        Me.PanelControl1.Controls.Add(Me.LabelControl18)
        Me.PanelControl1.Controls.Add(Me.lblDWGNo)
        Me.PanelControl1.Controls.Add(Me.LabelControl10)
        Me.PanelControl1.Controls.Add(Me.LabelControl9)
        Me.PanelControl1.Controls.Add(Me.LabelControl5)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.tbDesc)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(703, 607)
        Me.PanelControl1.TabIndex = 4
        '
        'chkEditApplyFilter
        '
        Me.chkEditApplyFilter.Location = New System.Drawing.Point(14, 44)
        Me.chkEditApplyFilter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkEditApplyFilter.Name = "chkEditApplyFilter"
        Me.chkEditApplyFilter.Properties.AutoHeight = False
        Me.chkEditApplyFilter.Properties.Caption = ""
        Me.chkEditApplyFilter.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.chkEditApplyFilter.Size = New System.Drawing.Size(323, 46)
        Me.chkEditApplyFilter.TabIndex = 35
        '
        'radGrpLeftRightGroup
        '
        Me.radGrpLeftRightGroup.Enabled = False
        Me.radGrpLeftRightGroup.Location = New System.Drawing.Point(65, 96)
        Me.radGrpLeftRightGroup.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radGrpLeftRightGroup.Name = "radGrpLeftRightGroup"
        Me.radGrpLeftRightGroup.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(0, Short), "Left of Centerline"), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(1, Short), "Right of Centerline")})
        Me.radGrpLeftRightGroup.Size = New System.Drawing.Size(272, 28)
        Me.radGrpLeftRightGroup.TabIndex = 34
        Me.radGrpLeftRightGroup.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.radGrpLeftRightGroup.ToolTipTitle = "Apply filter to this group of sheets with negative offset (Left) or positive offs" &
    "et (Right) crossings"
        '
        'chkStaionRange
        '
        Me.chkStaionRange.AutoSizeInLayoutControl = True
        Me.chkStaionRange.Location = New System.Drawing.Point(14, 443)
        Me.chkStaionRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkStaionRange.Name = "chkStaionRange"
        Me.chkStaionRange.Properties.Caption = "Using Stations Range in Sheet Name/Drawing No."
        Me.chkStaionRange.Size = New System.Drawing.Size(306, 24)
        Me.chkStaionRange.TabIndex = 33
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(37, 194)
        Me.LabelControl21.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(43, 16)
        Me.LabelControl21.TabIndex = 32
        Me.LabelControl21.Text = "Border:"
        '
        'btnBorderRefresh
        '
        Me.btnBorderRefresh.Appearance.Font = New System.Drawing.Font("Wingdings 3", 11.0!)
        Me.btnBorderRefresh.Appearance.Options.UseFont = True
        Me.btnBorderRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnBorderRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnBorderRefresh.Enabled = False
        Me.btnBorderRefresh.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnBorderRefresh.Location = New System.Drawing.Point(343, 187)
        Me.btnBorderRefresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnBorderRefresh.Name = "btnBorderRefresh"
        Me.btnBorderRefresh.Size = New System.Drawing.Size(27, 28)
        Me.btnBorderRefresh.TabIndex = 31
        Me.btnBorderRefresh.Text = "P"
        Me.btnBorderRefresh.ToolTip = "Refresh Text Style"
        Me.btnBorderRefresh.Visible = False
        '
        'tbDWGNo
        '
        Me.tbDWGNo.EditValue = "1"
        Me.tbDWGNo.Location = New System.Drawing.Point(176, 473)
        Me.tbDWGNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDWGNo.Name = "tbDWGNo"
        Me.tbDWGNo.Properties.MaxLength = 255
        Me.tbDWGNo.Properties.NullValuePrompt = "Group Description"
        Me.tbDWGNo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbDWGNo.Size = New System.Drawing.Size(115, 22)
        Me.tbDWGNo.TabIndex = 13
        Me.tbDWGNo.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'grpmatchlines
        '
        Me.grpmatchlines.Controls.Add(Me.tbOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbToEdge)
        Me.grpmatchlines.Controls.Add(Me.obOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbMLPerp)
        Me.grpmatchlines.Location = New System.Drawing.Point(376, 224)
        Me.grpmatchlines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.grpmatchlines.Name = "grpmatchlines"
        Me.grpmatchlines.Size = New System.Drawing.Size(316, 140)
        Me.grpmatchlines.TabIndex = 15
        Me.grpmatchlines.Text = "Matchlines"
        '
        'tbOverlap
        '
        Me.tbOverlap.EditValue = CType(0, Long)
        Me.tbOverlap.Location = New System.Drawing.Point(161, 31)
        Me.tbOverlap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbOverlap.Name = "tbOverlap"
        Me.tbOverlap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbOverlap.Size = New System.Drawing.Size(96, 22)
        Me.tbOverlap.TabIndex = 16
        Me.tbOverlap.ToolTip = "Specify the measure of overlap in the World Units On Sheet Units Example: 20 for " &
    "20 Feet or 20 Metres"
        Me.tbOverlap.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbOverlap.ToolTipTitle = "Matchline Overlap"
        '
        'cbToEdge
        '
        Me.cbToEdge.Location = New System.Drawing.Point(24, 63)
        Me.cbToEdge.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbToEdge.Name = "cbToEdge"
        Me.cbToEdge.Properties.Caption = "Viewport To Edge"
        Me.cbToEdge.Size = New System.Drawing.Size(148, 24)
        Me.cbToEdge.TabIndex = 17
        Me.cbToEdge.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw are" &
    "a."
        Me.cbToEdge.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'obOverlap
        '
        Me.obOverlap.Location = New System.Drawing.Point(6, 30)
        Me.obOverlap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.obOverlap.Name = "obOverlap"
        Me.obOverlap.Properties.Caption = "Match Line Overlap"
        Me.obOverlap.Size = New System.Drawing.Size(148, 24)
        Me.obOverlap.TabIndex = 15
        '
        'cbMLPerp
        '
        Me.cbMLPerp.Location = New System.Drawing.Point(24, 94)
        Me.cbMLPerp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbMLPerp.Name = "cbMLPerp"
        Me.cbMLPerp.Properties.Caption = "Match Lines Perpendicular to Route"
        Me.cbMLPerp.Size = New System.Drawing.Size(223, 24)
        Me.cbMLPerp.TabIndex = 18
        '
        'GrpStationType
        '
        Me.GrpStationType.Controls.Add(Me.obHorizontal)
        Me.GrpStationType.Controls.Add(Me.obSlope)
        Me.GrpStationType.Location = New System.Drawing.Point(376, 375)
        Me.GrpStationType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpStationType.Name = "GrpStationType"
        Me.GrpStationType.Size = New System.Drawing.Size(316, 85)
        Me.GrpStationType.TabIndex = 14
        Me.GrpStationType.Text = "Station Type:"
        '
        'obHorizontal
        '
        Me.obHorizontal.EditValue = True
        Me.obHorizontal.Location = New System.Drawing.Point(34, 42)
        Me.obHorizontal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.obHorizontal.Name = "obHorizontal"
        Me.obHorizontal.Properties.Caption = "Horizontal Stations"
        Me.obHorizontal.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obHorizontal.Properties.RadioGroupIndex = 0
        Me.obHorizontal.Size = New System.Drawing.Size(128, 24)
        Me.obHorizontal.TabIndex = 19
        '
        'obSlope
        '
        Me.obSlope.Location = New System.Drawing.Point(169, 42)
        Me.obSlope.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.obSlope.Name = "obSlope"
        Me.obSlope.Properties.Caption = "Slope Stations"
        Me.obSlope.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obSlope.Properties.RadioGroupIndex = 0
        Me.obSlope.Size = New System.Drawing.Size(125, 24)
        Me.obSlope.TabIndex = 10
        Me.obSlope.TabStop = False
        '
        'tbDir
        '
        Me.tbDir.Location = New System.Drawing.Point(135, 161)
        Me.tbDir.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDir.Name = "tbDir"
        Me.tbDir.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbDir.Size = New System.Drawing.Size(202, 22)
        Me.tbDir.TabIndex = 3
        Me.tbDir.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDwgNoIncr
        '
        Me.tbDwgNoIncr.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Location = New System.Drawing.Point(176, 505)
        Me.tbDwgNoIncr.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDwgNoIncr.Name = "tbDwgNoIncr"
        Me.tbDwgNoIncr.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDwgNoIncr.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.tbDwgNoIncr.Properties.NullText = "1"
        Me.tbDwgNoIncr.Size = New System.Drawing.Size(115, 22)
        Me.tbDwgNoIncr.TabIndex = 14
        Me.tbDwgNoIncr.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDWGNo_old
        '
        Me.tbDWGNo_old.EditValue = CType(0, Long)
        Me.tbDWGNo_old.Location = New System.Drawing.Point(176, 473)
        Me.tbDWGNo_old.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDWGNo_old.Name = "tbDWGNo_old"
        Me.tbDWGNo_old.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDWGNo_old.Size = New System.Drawing.Size(115, 22)
        Me.tbDWGNo_old.TabIndex = 12
        Me.tbDWGNo_old.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbEndDis
        '
        Me.tbEndDis.EditValue = CType(0, Long)
        Me.tbEndDis.Location = New System.Drawing.Point(176, 352)
        Me.tbEndDis.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbEndDis.Name = "tbEndDis"
        Me.tbEndDis.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject13, SerializableAppearanceObject14, SerializableAppearanceObject15, SerializableAppearanceObject16, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbEndDis.Size = New System.Drawing.Size(117, 22)
        Me.tbEndDis.TabIndex = 10
        Me.tbEndDis.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbBegDis
        '
        Me.tbBegDis.EditValue = CType(0, Long)
        Me.tbBegDis.Location = New System.Drawing.Point(176, 320)
        Me.tbBegDis.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbBegDis.Name = "tbBegDis"
        Me.tbBegDis.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject17, SerializableAppearanceObject18, SerializableAppearanceObject19, SerializableAppearanceObject20, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbBegDis.Size = New System.Drawing.Size(117, 22)
        Me.tbBegDis.TabIndex = 9
        Me.tbBegDis.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbScale
        '
        Me.tbScale.EditValue = CType(0, Long)
        Me.tbScale.Location = New System.Drawing.Point(176, 288)
        Me.tbScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbScale.Name = "tbScale"
        Me.tbScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject21, SerializableAppearanceObject22, SerializableAppearanceObject23, SerializableAppearanceObject24, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbScale.Size = New System.Drawing.Size(117, 22)
        Me.tbScale.TabIndex = 8
        Me.tbScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'Tblf
        '
        Me.Tblf.EditValue = CType(0, Long)
        Me.Tblf.Location = New System.Drawing.Point(176, 256)
        Me.Tblf.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Tblf.Name = "Tblf"
        Me.Tblf.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject25, SerializableAppearanceObject26, SerializableAppearanceObject27, SerializableAppearanceObject28, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.Tblf.Size = New System.Drawing.Size(117, 22)
        Me.Tblf.TabIndex = 7
        Me.Tblf.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbinches
        '
        Me.tbinches.EditValue = CType(0, Long)
        Me.tbinches.Location = New System.Drawing.Point(176, 222)
        Me.tbinches.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbinches.Name = "tbinches"
        Me.tbinches.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject29, SerializableAppearanceObject30, SerializableAppearanceObject31, SerializableAppearanceObject32, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbinches.Size = New System.Drawing.Size(117, 22)
        Me.tbinches.TabIndex = 6
        Me.tbinches.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(376, 551)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(87, 28)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(157, 551)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(136, 28)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "Generate Templates"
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
        Me.GroupControl1.Location = New System.Drawing.Point(376, 15)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(316, 202)
        Me.GroupControl1.TabIndex = 7
        Me.GroupControl1.Text = "Centerline Info:"
        '
        'lblTotLFSS
        '
        Me.lblTotLFSS.Location = New System.Drawing.Point(97, 162)
        Me.lblTotLFSS.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblTotLFSS.Name = "lblTotLFSS"
        Me.lblTotLFSS.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLFSS.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLFSS.Properties.ReadOnly = True
        Me.lblTotLFSS.Size = New System.Drawing.Size(189, 22)
        Me.lblTotLFSS.TabIndex = 1
        '
        'lblNoShts
        '
        Me.lblNoShts.Location = New System.Drawing.Point(97, 130)
        Me.lblNoShts.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblNoShts.Name = "lblNoShts"
        Me.lblNoShts.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblNoShts.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblNoShts.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblNoShts.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblNoShts.Properties.ReadOnly = True
        Me.lblNoShts.Size = New System.Drawing.Size(189, 22)
        Me.lblNoShts.TabIndex = 1
        '
        'lblTotLF
        '
        Me.lblTotLF.Location = New System.Drawing.Point(97, 98)
        Me.lblTotLF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblTotLF.Name = "lblTotLF"
        Me.lblTotLF.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLF.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLF.Properties.ReadOnly = True
        Me.lblTotLF.Size = New System.Drawing.Size(189, 22)
        Me.lblTotLF.TabIndex = 1
        '
        'lblEsta
        '
        Me.lblEsta.Location = New System.Drawing.Point(97, 66)
        Me.lblEsta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblEsta.Name = "lblEsta"
        Me.lblEsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblEsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblEsta.Properties.ReadOnly = True
        Me.lblEsta.Size = New System.Drawing.Size(189, 22)
        Me.lblEsta.TabIndex = 1
        '
        'lblBsta
        '
        Me.lblBsta.Location = New System.Drawing.Point(97, 37)
        Me.lblBsta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblBsta.Name = "lblBsta"
        Me.lblBsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblBsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblBsta.Properties.ReadOnly = True
        Me.lblBsta.Size = New System.Drawing.Size(189, 22)
        Me.lblBsta.TabIndex = 1
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(12, 166)
        Me.LabelControl17.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl17.TabIndex = 0
        Me.LabelControl17.Text = "Slope Length:"
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(12, 134)
        Me.LabelControl16.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(82, 16)
        Me.LabelControl16.TabIndex = 0
        Me.LabelControl16.Text = "No. of Sheets:"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(12, 102)
        Me.LabelControl15.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl15.TabIndex = 0
        Me.LabelControl15.Text = "Horiz. Length:"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(12, 70)
        Me.LabelControl14.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl14.TabIndex = 0
        Me.LabelControl14.Text = "End Station:"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(12, 41)
        Me.LabelControl13.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl13.TabIndex = 0
        Me.LabelControl13.Text = "Begin Station:"
        '
        'tbPSXREF
        '
        Me.tbPSXREF.Location = New System.Drawing.Point(730, 441)
        Me.tbPSXREF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPSXREF.Name = "tbPSXREF"
        Me.tbPSXREF.Size = New System.Drawing.Size(117, 22)
        Me.tbPSXREF.TabIndex = 6
        Me.tbPSXREF.Visible = False
        '
        'tbMSXREF
        '
        Me.tbMSXREF.Location = New System.Drawing.Point(730, 409)
        Me.tbMSXREF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMSXREF.Name = "tbMSXREF"
        Me.tbMSXREF.Size = New System.Drawing.Size(117, 22)
        Me.tbMSXREF.TabIndex = 6
        Me.tbMSXREF.Visible = False
        '
        'TextEdit2
        '
        Me.TextEdit2.Location = New System.Drawing.Point(730, 409)
        Me.TextEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextEdit2.Name = "TextEdit2"
        Me.TextEdit2.Size = New System.Drawing.Size(117, 22)
        Me.TextEdit2.TabIndex = 6
        Me.TextEdit2.Visible = False
        '
        'tbMSImage
        '
        Me.tbMSImage.Location = New System.Drawing.Point(730, 377)
        Me.tbMSImage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMSImage.Name = "tbMSImage"
        Me.tbMSImage.Size = New System.Drawing.Size(117, 22)
        Me.tbMSImage.TabIndex = 6
        Me.tbMSImage.Visible = False
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(730, 377)
        Me.TextEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(117, 22)
        Me.TextEdit1.TabIndex = 6
        Me.TextEdit1.Visible = False
        '
        'tbDwgNoPrefix
        '
        Me.tbDwgNoPrefix.Location = New System.Drawing.Point(176, 414)
        Me.tbDwgNoPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDwgNoPrefix.Name = "tbDwgNoPrefix"
        Me.tbDwgNoPrefix.Size = New System.Drawing.Size(117, 22)
        Me.tbDwgNoPrefix.TabIndex = 12
        Me.tbDwgNoPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbPrefix
        '
        Me.tbPrefix.Location = New System.Drawing.Point(176, 382)
        Me.tbPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPrefix.Name = "tbPrefix"
        Me.tbPrefix.Size = New System.Drawing.Size(117, 22)
        Me.tbPrefix.TabIndex = 11
        Me.tbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'DdBorder
        '
        Me.DdBorder.Location = New System.Drawing.Point(87, 192)
        Me.DdBorder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DdBorder.Name = "DdBorder"
        Me.DdBorder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DdBorder.Properties.NullText = ""
        Me.DdBorder.Properties.NullValuePrompt = "Select Border for Group"
        Me.DdBorder.Size = New System.Drawing.Size(250, 22)
        Me.DdBorder.TabIndex = 5
        Me.DdBorder.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdBorder
        '
        Me.cmdBorder.Enabled = False
        Me.cmdBorder.Location = New System.Drawing.Point(37, 551)
        Me.cmdBorder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdBorder.Name = "cmdBorder"
        Me.cmdBorder.Size = New System.Drawing.Size(87, 28)
        Me.cmdBorder.TabIndex = 4
        Me.cmdBorder.Text = "Border"
        Me.cmdBorder.Visible = False
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(87, 17)
        Me.tbName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.MaxLength = 50
        Me.tbName.Properties.NullValuePrompt = "Group Name "
        Me.tbName.Size = New System.Drawing.Size(250, 22)
        Me.tbName.TabIndex = 1
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(83, 288)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(91, 16)
        Me.LabelControl6.TabIndex = 0
        Me.LabelControl6.Text = "Viewport Scale:"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(14, 352)
        Me.LabelControl8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(157, 16)
        Me.LabelControl8.TabIndex = 0
        Me.LabelControl8.Text = "Distance to Pad Last Sheet:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(13, 320)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(159, 16)
        Me.LabelControl7.TabIndex = 0
        Me.LabelControl7.Text = "Distance to Pad First Sheet:"
        '
        'lblDwgNoIncr
        '
        Me.lblDwgNoIncr.Location = New System.Drawing.Point(65, 506)
        Me.lblDwgNoIncr.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblDwgNoIncr.Name = "lblDwgNoIncr"
        Me.lblDwgNoIncr.Size = New System.Drawing.Size(105, 16)
        Me.lblDwgNoIncr.TabIndex = 0
        Me.lblDwgNoIncr.Text = "Drawing No. Incr.:"
        '
        'LabelControl20
        '
        Me.LabelControl20.Location = New System.Drawing.Point(724, 554)
        Me.LabelControl20.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl20.Name = "LabelControl20"
        Me.LabelControl20.Size = New System.Drawing.Size(90, 16)
        Me.LabelControl20.TabIndex = 0
        Me.LabelControl20.Text = "PS XREF Prefix:"
        Me.LabelControl20.Visible = False
        '
        'LabelControl19
        '
        Me.LabelControl19.Location = New System.Drawing.Point(730, 522)
        Me.LabelControl19.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(93, 16)
        Me.LabelControl19.TabIndex = 0
        Me.LabelControl19.Text = "MS XREF Prefix:"
        Me.LabelControl19.Visible = False
        '
        'LabelControl18
        '
        Me.LabelControl18.Location = New System.Drawing.Point(730, 490)
        Me.LabelControl18.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(99, 16)
        Me.LabelControl18.TabIndex = 0
        Me.LabelControl18.Text = "MS Image Prefix:"
        Me.LabelControl18.Visible = False
        '
        'lblDWGNo
        '
        Me.lblDWGNo.Location = New System.Drawing.Point(64, 474)
        Me.lblDWGNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblDWGNo.Name = "lblDWGNo"
        Me.lblDWGNo.Size = New System.Drawing.Size(107, 16)
        Me.lblDWGNo.TabIndex = 0
        Me.lblDWGNo.Text = "Start Drawing No.:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(80, 416)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(89, 16)
        Me.LabelControl10.TabIndex = 0
        Me.LabelControl10.Text = "Dwg No. Prefix:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(75, 384)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(98, 16)
        Me.LabelControl9.TabIndex = 0
        Me.LabelControl9.Text = "File Name Prefix:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(55, 256)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(118, 16)
        Me.LabelControl5.TabIndex = 0
        Me.LabelControl5.Text = "Linear Units Per Sht:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(62, 224)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(110, 16)
        Me.LabelControl4.TabIndex = 0
        Me.LabelControl4.Text = "Units used Per Sht:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(6, 164)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(122, 16)
        Me.LabelControl3.TabIndex = 0
        Me.LabelControl3.Text = "Directory For Sheets:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(13, 130)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(68, 16)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Description:"
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(87, 128)
        Me.tbDesc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.MaxLength = 255
        Me.tbDesc.Properties.NullValuePrompt = "Group Description"
        Me.tbDesc.Size = New System.Drawing.Size(250, 22)
        Me.tbDesc.TabIndex = 2
        Me.tbDesc.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(43, 20)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Name:"
        '
        'NewGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 607)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IconOptions.Icon = CType(resources.GetObject("NewGroup.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewGroup"
        Me.Text = "New Group"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.chkEditApplyFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.radGrpLeftRightGroup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkStaionRange.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpmatchlines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpmatchlines.ResumeLayout(False)
        CType(Me.tbOverlap.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbToEdge.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obOverlap.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMLPerp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpStationType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpStationType.ResumeLayout(False)
        CType(Me.obHorizontal.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obSlope.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDir.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoIncr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo_old.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEndDis.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbBegDis.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tblf.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbinches.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblNoShts.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPSXREF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMSXREF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMSImage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnBorderRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbDWGNo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpmatchlines As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tbOverlap As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbToEdge As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obOverlap As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbMLPerp As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GrpStationType As DevExpress.XtraEditors.GroupControl
    Friend WithEvents obHorizontal As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obSlope As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbDir As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents tbDwgNoIncr As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbDWGNo_old As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbEndDis As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbBegDis As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Tblf As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbinches As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblTotLFSS As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblNoShts As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTotLF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblEsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblBsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbPSXREF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbMSXREF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEdit2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbMSImage As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDwgNoPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DdBorder As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdBorder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDwgNoIncr As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl20 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDWGNo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkStaionRange As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents radGrpLeftRightGroup As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents chkEditApplyFilter As DevExpress.XtraEditors.CheckEdit
End Class
