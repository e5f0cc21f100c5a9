<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewVerticalGroup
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
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject15 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject16 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions5 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject17 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject18 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject19 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject20 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions6 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject21 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject22 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject23 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject24 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewVerticalGroup))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.pnlCenterlineSelection = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.lstCenterlines = New DevExpress.XtraGrid.GridControl()
        Me.LstCenterlines_V = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.tbVinches = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.tbinches = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdGenerateTemp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.tbDwgNoPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.tbPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.DdBorder = New DevExpress.XtraEditors.LookUpEdit()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDesc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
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
        Me.tbScale = New DevExpress.XtraEditors.SpinEdit()
        Me.pnlCenterlineInfo = New DevExpress.XtraEditors.PanelControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lblTotLF = New DevExpress.XtraEditors.TextEdit()
        Me.lblTotLFSS = New DevExpress.XtraEditors.TextEdit()
        Me.lblEsta = New DevExpress.XtraEditors.TextEdit()
        Me.lblBsta = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.pnlCenterlineSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCenterlineSelection.SuspendLayout()
        CType(Me.lstCenterlines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LstCenterlines_V, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbVinches.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbinches.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlCenterlineInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCenterlineInfo.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.pnlCenterlineSelection)
        Me.PanelControl1.Controls.Add(Me.tbVinches)
        Me.PanelControl1.Controls.Add(Me.LabelControl5)
        Me.PanelControl1.Controls.Add(Me.tbinches)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.cmdGenerateTemp)
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoPrefix)
        Me.PanelControl1.Controls.Add(Me.tbPrefix)
        Me.PanelControl1.Controls.Add(Me.DdBorder)
        Me.PanelControl1.Controls.Add(Me.tbName)
        Me.PanelControl1.Controls.Add(Me.LabelControl6)
        Me.PanelControl1.Controls.Add(Me.LabelControl12)
        Me.PanelControl1.Controls.Add(Me.LabelControl11)
        Me.PanelControl1.Controls.Add(Me.LabelControl10)
        Me.PanelControl1.Controls.Add(Me.LabelControl9)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.tbDesc)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.LabelControl21)
        Me.PanelControl1.Controls.Add(Me.btnBorderRefresh)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo)
        Me.PanelControl1.Controls.Add(Me.grpmatchlines)
        Me.PanelControl1.Controls.Add(Me.GrpStationType)
        Me.PanelControl1.Controls.Add(Me.tbDir)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoIncr)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo_old)
        Me.PanelControl1.Controls.Add(Me.tbScale)
        Me.PanelControl1.Controls.Add(Me.pnlCenterlineInfo)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(717, 547)
        Me.PanelControl1.TabIndex = 4
        '
        'pnlCenterlineSelection
        '
        Me.pnlCenterlineSelection.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCenterlineSelection.Controls.Add(Me.LabelControl7)
        Me.pnlCenterlineSelection.Controls.Add(Me.lstCenterlines)
        Me.pnlCenterlineSelection.Location = New System.Drawing.Point(384, 14)
        Me.pnlCenterlineSelection.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlCenterlineSelection.Name = "pnlCenterlineSelection"
        Me.pnlCenterlineSelection.Size = New System.Drawing.Size(327, 194)
        Me.pnlCenterlineSelection.TabIndex = 99
        '
        'LabelControl7
        '
        Me.LabelControl7.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl7.LineLocation = DevExpress.XtraEditors.LineLocation.Top
        Me.LabelControl7.Location = New System.Drawing.Point(8, 14)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(119, 16)
        Me.LabelControl7.TabIndex = 96
        Me.LabelControl7.Text = "Centerline Selection:"
        '
        'lstCenterlines
        '
        Me.lstCenterlines.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstCenterlines.Location = New System.Drawing.Point(7, 32)
        Me.lstCenterlines.MainView = Me.LstCenterlines_V
        Me.lstCenterlines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstCenterlines.Name = "lstCenterlines"
        Me.lstCenterlines.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.lstCenterlines.Size = New System.Drawing.Size(317, 156)
        Me.lstCenterlines.TabIndex = 98
        Me.lstCenterlines.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LstCenterlines_V})
        '
        'LstCenterlines_V
        '
        Me.LstCenterlines_V.DetailHeight = 431
        Me.LstCenterlines_V.GridControl = Me.lstCenterlines
        Me.LstCenterlines_V.Name = "LstCenterlines_V"
        Me.LstCenterlines_V.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseUp
        Me.LstCenterlines_V.OptionsSelection.MultiSelect = True
        Me.LstCenterlines_V.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.LstCenterlines_V.OptionsView.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowAlways
        Me.LstCenterlines_V.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'tbVinches
        '
        Me.tbVinches.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbVinches.Location = New System.Drawing.Point(190, 244)
        Me.tbVinches.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbVinches.Name = "tbVinches"
        Me.tbVinches.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbVinches.Size = New System.Drawing.Size(117, 23)
        Me.tbVinches.TabIndex = 95
        Me.tbVinches.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(31, 249)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(157, 16)
        Me.LabelControl5.TabIndex = 94
        Me.LabelControl5.Text = "Vertical Units used Per Sht:"
        '
        'tbinches
        '
        Me.tbinches.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbinches.Location = New System.Drawing.Point(190, 212)
        Me.tbinches.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbinches.Name = "tbinches"
        Me.tbinches.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbinches.Size = New System.Drawing.Size(117, 23)
        Me.tbinches.TabIndex = 93
        Me.tbinches.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(76, 217)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(110, 16)
        Me.LabelControl4.TabIndex = 92
        Me.LabelControl4.Text = "Units used Per Sht:"
        '
        'cmdGenerateTemp
        '
        Me.cmdGenerateTemp.Location = New System.Drawing.Point(146, 494)
        Me.cmdGenerateTemp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdGenerateTemp.Name = "cmdGenerateTemp"
        Me.cmdGenerateTemp.Size = New System.Drawing.Size(127, 28)
        Me.cmdGenerateTemp.TabIndex = 91
        Me.cmdGenerateTemp.Text = "Generate Templates"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(404, 494)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(87, 28)
        Me.cmdCancel.TabIndex = 90
        Me.cmdCancel.Text = "Cancel"
        '
        'tbDwgNoPrefix
        '
        Me.tbDwgNoPrefix.Location = New System.Drawing.Point(190, 343)
        Me.tbDwgNoPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDwgNoPrefix.Name = "tbDwgNoPrefix"
        Me.tbDwgNoPrefix.Size = New System.Drawing.Size(117, 23)
        Me.tbDwgNoPrefix.TabIndex = 83
        Me.tbDwgNoPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbPrefix
        '
        Me.tbPrefix.Location = New System.Drawing.Point(190, 310)
        Me.tbPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPrefix.Name = "tbPrefix"
        Me.tbPrefix.Size = New System.Drawing.Size(117, 23)
        Me.tbPrefix.TabIndex = 81
        Me.tbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'DdBorder
        '
        Me.DdBorder.Location = New System.Drawing.Point(98, 169)
        Me.DdBorder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DdBorder.Name = "DdBorder"
        Me.DdBorder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Delete)})
        Me.DdBorder.Properties.NullText = ""
        Me.DdBorder.Properties.NullValuePrompt = "Select Border for Group"
        Me.DdBorder.Size = New System.Drawing.Size(250, 23)
        Me.DdBorder.TabIndex = 78
        Me.DdBorder.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(98, 41)
        Me.tbName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.MaxLength = 50
        Me.tbName.Properties.NullValuePrompt = "Group Name "
        Me.tbName.Size = New System.Drawing.Size(250, 23)
        Me.tbName.TabIndex = 75
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(97, 281)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(91, 16)
        Me.LabelControl6.TabIndex = 68
        Me.LabelControl6.Text = "Viewport Scale:"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(79, 415)
        Me.LabelControl12.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(105, 16)
        Me.LabelControl12.TabIndex = 71
        Me.LabelControl12.Text = "Drawing No. Incr.:"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(78, 382)
        Me.LabelControl11.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl11.TabIndex = 69
        Me.LabelControl11.Text = "Start Drawing No.:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(94, 348)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(89, 16)
        Me.LabelControl10.TabIndex = 70
        Me.LabelControl10.Text = "Dwg No. Prefix:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(89, 315)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(98, 16)
        Me.LabelControl9.TabIndex = 74
        Me.LabelControl9.Text = "File Name Prefix:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(16, 124)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(122, 16)
        Me.LabelControl3.TabIndex = 72
        Me.LabelControl3.Text = "Directory For Sheets:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(23, 86)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(68, 16)
        Me.LabelControl2.TabIndex = 73
        Me.LabelControl2.Text = "Description:"
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(98, 84)
        Me.tbDesc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.MaxLength = 255
        Me.tbDesc.Properties.NullValuePrompt = "Group Description"
        Me.tbDesc.Size = New System.Drawing.Size(250, 23)
        Me.tbDesc.TabIndex = 76
        Me.tbDesc.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(54, 43)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl1.TabIndex = 67
        Me.LabelControl1.Text = "Name:"
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(48, 171)
        Me.LabelControl21.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(43, 16)
        Me.LabelControl21.TabIndex = 89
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
        Me.btnBorderRefresh.Location = New System.Drawing.Point(349, 167)
        Me.btnBorderRefresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnBorderRefresh.Name = "btnBorderRefresh"
        Me.btnBorderRefresh.Size = New System.Drawing.Size(27, 28)
        Me.btnBorderRefresh.TabIndex = 88
        Me.btnBorderRefresh.Text = "P"
        Me.btnBorderRefresh.ToolTip = "Refresh Text Style"
        Me.btnBorderRefresh.Visible = False
        '
        'tbDWGNo
        '
        Me.tbDWGNo.EditValue = "1"
        Me.tbDWGNo.Location = New System.Drawing.Point(190, 377)
        Me.tbDWGNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDWGNo.Name = "tbDWGNo"
        Me.tbDWGNo.Properties.MaxLength = 255
        Me.tbDWGNo.Properties.NullValuePrompt = "Group Description"
        Me.tbDWGNo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbDWGNo.Size = New System.Drawing.Size(115, 23)
        Me.tbDWGNo.TabIndex = 84
        Me.tbDWGNo.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'grpmatchlines
        '
        Me.grpmatchlines.Controls.Add(Me.tbOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbToEdge)
        Me.grpmatchlines.Controls.Add(Me.obOverlap)
        Me.grpmatchlines.Controls.Add(Me.cbMLPerp)
        Me.grpmatchlines.Location = New System.Drawing.Point(384, 214)
        Me.grpmatchlines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.grpmatchlines.Name = "grpmatchlines"
        Me.grpmatchlines.Size = New System.Drawing.Size(324, 130)
        Me.grpmatchlines.TabIndex = 87
        Me.grpmatchlines.Text = "Matchlines"
        '
        'tbOverlap
        '
        Me.tbOverlap.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbOverlap.Location = New System.Drawing.Point(161, 31)
        Me.tbOverlap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbOverlap.Name = "tbOverlap"
        Me.tbOverlap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbOverlap.Size = New System.Drawing.Size(96, 23)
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
        Me.cbToEdge.Size = New System.Drawing.Size(148, 20)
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
        Me.obOverlap.Size = New System.Drawing.Size(148, 20)
        Me.obOverlap.TabIndex = 15
        '
        'cbMLPerp
        '
        Me.cbMLPerp.EditValue = True
        Me.cbMLPerp.Location = New System.Drawing.Point(24, 94)
        Me.cbMLPerp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbMLPerp.Name = "cbMLPerp"
        Me.cbMLPerp.Properties.Caption = "Match Lines Perpendicular to Route"
        Me.cbMLPerp.Size = New System.Drawing.Size(223, 20)
        Me.cbMLPerp.TabIndex = 18
        '
        'GrpStationType
        '
        Me.GrpStationType.Controls.Add(Me.obHorizontal)
        Me.GrpStationType.Controls.Add(Me.obSlope)
        Me.GrpStationType.Location = New System.Drawing.Point(384, 354)
        Me.GrpStationType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpStationType.Name = "GrpStationType"
        Me.GrpStationType.Size = New System.Drawing.Size(325, 85)
        Me.GrpStationType.TabIndex = 86
        Me.GrpStationType.Text = "Station Type:"
        '
        'obHorizontal
        '
        Me.obHorizontal.EditValue = True
        Me.obHorizontal.Location = New System.Drawing.Point(34, 42)
        Me.obHorizontal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.obHorizontal.Name = "obHorizontal"
        Me.obHorizontal.Properties.Caption = "Horizontal Stations"
        Me.obHorizontal.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Standard
        Me.obHorizontal.Properties.RadioGroupIndex = 0
        Me.obHorizontal.Size = New System.Drawing.Size(128, 20)
        Me.obHorizontal.TabIndex = 19
        '
        'obSlope
        '
        Me.obSlope.Location = New System.Drawing.Point(169, 42)
        Me.obSlope.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.obSlope.Name = "obSlope"
        Me.obSlope.Properties.Caption = "Slope Stations"
        Me.obSlope.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Standard
        Me.obSlope.Properties.RadioGroupIndex = 0
        Me.obSlope.Size = New System.Drawing.Size(223, 20)
        Me.obSlope.TabIndex = 10
        Me.obSlope.TabStop = False
        '
        'tbDir
        '
        Me.tbDir.Location = New System.Drawing.Point(146, 122)
        Me.tbDir.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDir.Name = "tbDir"
        Me.tbDir.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbDir.Size = New System.Drawing.Size(202, 23)
        Me.tbDir.TabIndex = 77
        Me.tbDir.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDwgNoIncr
        '
        Me.tbDwgNoIncr.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Location = New System.Drawing.Point(190, 410)
        Me.tbDwgNoIncr.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDwgNoIncr.Name = "tbDwgNoIncr"
        Me.tbDwgNoIncr.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject13, SerializableAppearanceObject14, SerializableAppearanceObject15, SerializableAppearanceObject16, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDwgNoIncr.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.tbDwgNoIncr.Properties.NullText = "1"
        Me.tbDwgNoIncr.Size = New System.Drawing.Size(115, 23)
        Me.tbDwgNoIncr.TabIndex = 85
        Me.tbDwgNoIncr.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDWGNo_old
        '
        Me.tbDWGNo_old.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbDWGNo_old.Location = New System.Drawing.Point(190, 377)
        Me.tbDWGNo_old.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbDWGNo_old.Name = "tbDWGNo_old"
        Me.tbDWGNo_old.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions5, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject17, SerializableAppearanceObject18, SerializableAppearanceObject19, SerializableAppearanceObject20, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDWGNo_old.Size = New System.Drawing.Size(115, 23)
        Me.tbDWGNo_old.TabIndex = 82
        Me.tbDWGNo_old.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbScale
        '
        Me.tbScale.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbScale.Location = New System.Drawing.Point(190, 277)
        Me.tbScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbScale.Name = "tbScale"
        Me.tbScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions6, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject21, SerializableAppearanceObject22, SerializableAppearanceObject23, SerializableAppearanceObject24, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbScale.Size = New System.Drawing.Size(117, 23)
        Me.tbScale.TabIndex = 80
        Me.tbScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'pnlCenterlineInfo
        '
        Me.pnlCenterlineInfo.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCenterlineInfo.Controls.Add(Me.GroupControl1)
        Me.pnlCenterlineInfo.Location = New System.Drawing.Point(384, 14)
        Me.pnlCenterlineInfo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlCenterlineInfo.Name = "pnlCenterlineInfo"
        Me.pnlCenterlineInfo.Size = New System.Drawing.Size(327, 194)
        Me.pnlCenterlineInfo.TabIndex = 100
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.lblTotLF)
        Me.GroupControl1.Controls.Add(Me.lblTotLFSS)
        Me.GroupControl1.Controls.Add(Me.lblEsta)
        Me.GroupControl1.Controls.Add(Me.lblBsta)
        Me.GroupControl1.Controls.Add(Me.LabelControl17)
        Me.GroupControl1.Controls.Add(Me.LabelControl14)
        Me.GroupControl1.Controls.Add(Me.LabelControl15)
        Me.GroupControl1.Controls.Add(Me.LabelControl13)
        Me.GroupControl1.Location = New System.Drawing.Point(7, 23)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(316, 160)
        Me.GroupControl1.TabIndex = 79
        Me.GroupControl1.Text = "Centerline Info:"
        '
        'lblTotLF
        '
        Me.lblTotLF.Location = New System.Drawing.Point(97, 94)
        Me.lblTotLF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblTotLF.Name = "lblTotLF"
        Me.lblTotLF.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLF.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLF.Properties.ReadOnly = True
        Me.lblTotLF.Size = New System.Drawing.Size(189, 23)
        Me.lblTotLF.TabIndex = 5
        '
        'lblTotLFSS
        '
        Me.lblTotLFSS.Location = New System.Drawing.Point(97, 122)
        Me.lblTotLFSS.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblTotLFSS.Name = "lblTotLFSS"
        Me.lblTotLFSS.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLFSS.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLFSS.Properties.ReadOnly = True
        Me.lblTotLFSS.Size = New System.Drawing.Size(189, 23)
        Me.lblTotLFSS.TabIndex = 4
        '
        'lblEsta
        '
        Me.lblEsta.Location = New System.Drawing.Point(97, 65)
        Me.lblEsta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblEsta.Name = "lblEsta"
        Me.lblEsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblEsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblEsta.Properties.ReadOnly = True
        Me.lblEsta.Size = New System.Drawing.Size(189, 23)
        Me.lblEsta.TabIndex = 1
        '
        'lblBsta
        '
        Me.lblBsta.Location = New System.Drawing.Point(97, 36)
        Me.lblBsta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblBsta.Name = "lblBsta"
        Me.lblBsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblBsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblBsta.Properties.ReadOnly = True
        Me.lblBsta.Size = New System.Drawing.Size(189, 23)
        Me.lblBsta.TabIndex = 1
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(15, 127)
        Me.LabelControl17.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl17.TabIndex = 2
        Me.LabelControl17.Text = "Slope Length:"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(23, 70)
        Me.LabelControl14.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl14.TabIndex = 0
        Me.LabelControl14.Text = "End Station:"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(13, 98)
        Me.LabelControl15.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl15.TabIndex = 3
        Me.LabelControl15.Text = "Horiz. Length:"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(14, 41)
        Me.LabelControl13.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl13.TabIndex = 0
        Me.LabelControl13.Text = "Begin Station:"
        '
        'NewVerticalGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(717, 547)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("NewVerticalGroup.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewVerticalGroup"
        Me.Text = "New Vertical Group"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.pnlCenterlineSelection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCenterlineSelection.ResumeLayout(False)
        Me.pnlCenterlineSelection.PerformLayout()
        CType(Me.lstCenterlines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LstCenterlines_V, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbVinches.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbinches.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlCenterlineInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCenterlineInfo.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdGenerateTemp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbDwgNoPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DdBorder As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl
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
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblEsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblBsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDir As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents tbDwgNoIncr As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbDWGNo_old As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbinches As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbVinches As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lstCenterlines As DevExpress.XtraGrid.GridControl
    Friend WithEvents LstCenterlines_V As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents pnlCenterlineInfo As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlCenterlineSelection As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblTotLF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTotLFSS As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
End Class
