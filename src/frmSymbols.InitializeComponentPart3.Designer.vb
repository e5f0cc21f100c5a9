Imports System.ComponentModel

Partial Public Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(frmSymbols))
        '
        'cbborder
        '
        cbborder.Tag = "Border"
        '
        'CbPipeBand
        '
        Me.CbPipeBand.Location = New System.Drawing.Point(15, 491)
        Me.CbPipeBand.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPipeBand.Name = "CbPipeBand"
        Me.CbPipeBand.Properties.Caption = "Pipe Band"
        Me.CbPipeBand.Size = New System.Drawing.Size(146, 20)
        Me.CbPipeBand.TabIndex = 45
        Me.CbPipeBand.Tag = "PipeBand"
        Me.CbPipeBand.Visible = False
        '
        'CbOwnership
        '
        Me.CbOwnership.Location = New System.Drawing.Point(15, 247)
        Me.CbOwnership.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbOwnership.Name = "CbOwnership"
        Me.CbOwnership.Properties.Caption = "Ownership"
        Me.CbOwnership.Size = New System.Drawing.Size(146, 20)
        Me.CbOwnership.TabIndex = 44
        Me.CbOwnership.Tag = "OwnerShip"
        '
        'CbEfeatures
        '
        Me.CbEfeatures.Location = New System.Drawing.Point(15, 193)
        Me.CbEfeatures.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbEfeatures.Name = "CbEfeatures"
        Me.CbEfeatures.Properties.Caption = "Event Feature"
        Me.CbEfeatures.Size = New System.Drawing.Size(146, 20)
        Me.CbEfeatures.TabIndex = 43
        Me.CbEfeatures.Tag = "EFeatures"
        '
        'CbStation
        '
        Me.CbStation.Location = New System.Drawing.Point(15, 220)
        Me.CbStation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbStation.Name = "CbStation"
        Me.CbStation.Properties.Caption = "Stationing"
        Me.CbStation.Size = New System.Drawing.Size(146, 20)
        Me.CbStation.TabIndex = 42
        Me.CbStation.Tag = "Station"
        '
        'cbnorth
        '
        Me.cbnorth.Location = New System.Drawing.Point(15, 464)
        Me.cbnorth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbnorth.Name = "cbnorth"
        Me.cbnorth.Properties.Caption = "North Arrow"
        Me.cbnorth.Size = New System.Drawing.Size(146, 20)
        Me.cbnorth.TabIndex = 41
        Me.cbnorth.Tag = "North"
        '
        'CbHyperlink
        '
        Me.CbHyperlink.Location = New System.Drawing.Point(15, 518)
        Me.CbHyperlink.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbHyperlink.Name = "CbHyperlink"
        Me.CbHyperlink.Properties.Caption = "HyperLinks"
        Me.CbHyperlink.Size = New System.Drawing.Size(146, 20)
        Me.CbHyperlink.TabIndex = 40
        Me.CbHyperlink.Tag = "Hyperlink"
        Me.CbHyperlink.Visible = False
        '
        'CbEnvironment
        '
        Me.CbEnvironment.Location = New System.Drawing.Point(15, 301)
        Me.CbEnvironment.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbEnvironment.Name = "CbEnvironment"
        Me.CbEnvironment.Properties.Caption = "Environmental"
        Me.CbEnvironment.Size = New System.Drawing.Size(146, 20)
        Me.CbEnvironment.TabIndex = 39
        Me.CbEnvironment.Tag = "Environment"
        '
        'CbUpMatchlines
        '
        Me.CbUpMatchlines.Location = New System.Drawing.Point(15, 329)
        Me.CbUpMatchlines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUpMatchlines.Name = "CbUpMatchlines"
        Me.CbUpMatchlines.Properties.Caption = "Match Lines"
        Me.CbUpMatchlines.Size = New System.Drawing.Size(146, 20)
        Me.CbUpMatchlines.TabIndex = 50
        Me.CbUpMatchlines.Tag = "MatchLines"
        '
        'CbProfile
        '
        Me.CbProfile.Location = New System.Drawing.Point(15, 139)
        Me.CbProfile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbProfile.Name = "CbProfile"
        Me.CbProfile.Properties.Caption = "Profile"
        Me.CbProfile.Size = New System.Drawing.Size(146, 20)
        Me.CbProfile.TabIndex = 46
        Me.CbProfile.Tag = "Profile"
        '
        'CmeUnSelectall1
        '
        Me.CmeUnSelectall1.Location = New System.Drawing.Point(480, 769)
        Me.CmeUnSelectall1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmeUnSelectall1.Name = "CmeUnSelectall1"
        Me.CmeUnSelectall1.Size = New System.Drawing.Size(87, 23)
        Me.CmeUnSelectall1.TabIndex = 5
        Me.CmeUnSelectall1.Text = "Unselect All"
        '
        'CmdSelectAll1
        '
        Me.CmdSelectAll1.Location = New System.Drawing.Point(371, 769)
        Me.CmdSelectAll1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdSelectAll1.Name = "CmdSelectAll1"
        Me.CmdSelectAll1.Size = New System.Drawing.Size(87, 23)
        Me.CmdSelectAll1.TabIndex = 4
        Me.CmdSelectAll1.Text = "Select All"
        '
        'CmdExecute
        '
        Me.CmdExecute.Location = New System.Drawing.Point(44, 769)
        Me.CmdExecute.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdExecute.Name = "CmdExecute"
        Me.CmdExecute.Size = New System.Drawing.Size(184, 23)
        Me.CmdExecute.TabIndex = 3
        Me.CmdExecute.Text = "Create / Update Sheets"
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.XtraTabControl1.HeaderButtons = DevExpress.XtraTab.TabButtons.None
        Me.XtraTabControl1.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Horizontal
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.MultiLine = DevExpress.Utils.DefaultBoolean.[True]
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.pageSheets
        Me.XtraTabControl1.Size = New System.Drawing.Size(740, 759)
        Me.XtraTabControl1.TabIndex = 1
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.pageSheets, Me.pageProfile, Me.pageSurfaceDef, Me.pageEventFeatures, Me.pageStationing, Me.pageOwnership, Me.pagePI, Me.pageEnvironmental, Me.pageMatchlines, Me.pageUserDefined, Me.pageWeld, Me.pageKeyPlan})
        '
        'pageSheets
        '
        Me.pageSheets.Controls.Add(Me.lstsheets)
        Me.pageSheets.Name = "pageSheets"
        Me.pageSheets.Size = New System.Drawing.Size(733, 698)
        Me.pageSheets.Text = "Sheets"
        '
        'lstsheets
        '
        Me.lstsheets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstsheets.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstsheets.Location = New System.Drawing.Point(0, 0)
        Me.lstsheets.LookAndFeel.SkinName = "Black"
        Me.lstsheets.MainView = Me.Lstsheets_V
        Me.lstsheets.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstsheets.Name = "lstsheets"
        Me.lstsheets.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.lstsheets.Size = New System.Drawing.Size(733, 698)
        Me.lstsheets.TabIndex = 1
        Me.lstsheets.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.Lstsheets_V})
        '
        'Lstsheets_V
        '
        Me.Lstsheets_V.GridControl = Me.lstsheets
        Me.Lstsheets_V.Name = "Lstsheets_V"
        Me.Lstsheets_V.OptionsSelection.MultiSelect = True
        Me.Lstsheets_V.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        Me.Lstsheets_V.OptionsView.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowAlways
        Me.Lstsheets_V.OptionsView.ShowGroupPanel = False
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'pageProfile
        '
        Me.pageProfile.Controls.Add(Me.PanelControl11)
        Me.pageProfile.Name = "pageProfile"
        Me.pageProfile.PageEnabled = False
        Me.pageProfile.PageVisible = False
        Me.pageProfile.Size = New System.Drawing.Size(733, 698)
        Me.pageProfile.Text = "Profile"
        '
        'PanelControl11
        '
        Me.PanelControl11.Controls.Add(Me.XtraScrollableControl1)
        Me.PanelControl11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl11.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl11.Name = "PanelControl11"
        Me.PanelControl11.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl11.TabIndex = 2
        '
        'XtraScrollableControl1
        '
        Me.XtraScrollableControl1.Controls.Add(Me.GroupControl15)
        Me.XtraScrollableControl1.Controls.Add(Me.GroupControl13)
        Me.XtraScrollableControl1.Controls.Add(Me.GroupControl12)
        Me.XtraScrollableControl1.Controls.Add(Me.GroupControl11)
        Me.XtraScrollableControl1.Controls.Add(Me.GroupControl10)
        Me.XtraScrollableControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl1.Location = New System.Drawing.Point(2, 2)
        Me.XtraScrollableControl1.Name = "XtraScrollableControl1"
        Me.XtraScrollableControl1.Size = New System.Drawing.Size(729, 694)
        Me.XtraScrollableControl1.TabIndex = 0
        '
        'GroupControl15
        '
        Me.GroupControl15.Controls.Add(Me.GridControl1)
        Me.GroupControl15.Controls.Add(Me.CmdProgen)
        Me.GroupControl15.Controls.Add(Me.cbProgenDB)
        Me.GroupControl15.Location = New System.Drawing.Point(2, 1032)
        Me.GroupControl15.Name = "GroupControl15"
        Me.GroupControl15.Size = New System.Drawing.Size(703, 242)
        Me.GroupControl15.TabIndex = 28
        Me.GroupControl15.Text = "Progen"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.Location = New System.Drawing.Point(2, 60)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(699, 180)
        Me.GridControl1.TabIndex = 4
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'CmdProgen
        '
        Me.CmdProgen.Location = New System.Drawing.Point(264, 31)
        Me.CmdProgen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdProgen.Name = "CmdProgen"
        Me.CmdProgen.Size = New System.Drawing.Size(169, 23)
        Me.CmdProgen.TabIndex = 3
        Me.CmdProgen.Text = "Progen"
        Me.CmdProgen.ToolTip = "Progen Multiline Profile with advanced features."
        Me.CmdProgen.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CmdProgen.ToolTipTitle = "Progen"
        '
        'cbProgenDB
        '
        Me.cbProgenDB.Location = New System.Drawing.Point(226, 34)
        Me.cbProgenDB.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbProgenDB.Name = "cbProgenDB"
        Me.cbProgenDB.Properties.Caption = ""
        Me.cbProgenDB.Size = New System.Drawing.Size(18, 19)
        Me.cbProgenDB.TabIndex = 2
        Me.cbProgenDB.Tag = "ProgenDB"
        Me.cbProgenDB.ToolTip = "Progen Multiline Profile with advanced features."
        Me.cbProgenDB.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbProgenDB.ToolTipTitle = "Progen"
        '
        'GroupControl13
        '
        Me.GroupControl13.Controls.Add(Me.GroupControl14)
        Me.GroupControl13.Controls.Add(Me.cbIncludecl)
        Me.GroupControl13.Controls.Add(Me.cbSmooth)
        Me.GroupControl13.Location = New System.Drawing.Point(2, 829)
        Me.GroupControl13.Name = "GroupControl13"
        Me.GroupControl13.Size = New System.Drawing.Size(703, 197)
        Me.GroupControl13.TabIndex = 27
        Me.GroupControl13.Text = "Simple Profile"
        '
        'GroupControl14
        '
        Me.GroupControl14.Controls.Add(Me.TbOffset)
        Me.GroupControl14.Controls.Add(Me.tbMaxElev)
        Me.GroupControl14.Controls.Add(Me.LabelControl29)
        Me.GroupControl14.Controls.Add(Me.tbMinElev)
        Me.GroupControl14.Controls.Add(Me.LabelControl30)
        Me.GroupControl14.Controls.Add(Me.LabelControl31)
        Me.GroupControl14.Location = New System.Drawing.Point(299, 60)
        Me.GroupControl14.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl14.Name = "GroupControl14"
        Me.GroupControl14.Size = New System.Drawing.Size(247, 125)
        Me.GroupControl14.TabIndex = 6
        Me.GroupControl14.Text = "Sampling Corridor"
        '
        'TbOffset
        '
        Me.TbOffset.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbOffset.Location = New System.Drawing.Point(123, 92)
        Me.TbOffset.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbOffset.Name = "TbOffset"
        Me.TbOffset.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbOffset.Properties.NullText = "10"
        Me.TbOffset.Properties.NullValuePrompt = "Maximum Offset Left and Right"
        Me.TbOffset.Properties.NullValuePromptShowForEmptyValue = True
        Me.TbOffset.Size = New System.Drawing.Size(117, 22)
        Me.TbOffset.TabIndex = 2
        Me.TbOffset.Tag = "Offset"
        '
        'tbMaxElev
        '
        Me.tbMaxElev.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMaxElev.Location = New System.Drawing.Point(123, 62)
        Me.tbMaxElev.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMaxElev.Name = "tbMaxElev"
        Me.tbMaxElev.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMaxElev.Size = New System.Drawing.Size(117, 22)
        Me.tbMaxElev.TabIndex = 1
        Me.tbMaxElev.Tag = "MaxElev"
        '
        'LabelControl29
        '
        Me.LabelControl29.Location = New System.Drawing.Point(26, 95)
        Me.LabelControl29.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl29.Name = "LabelControl29"
        Me.LabelControl29.Size = New System.Drawing.Size(93, 16)
        Me.LabelControl29.TabIndex = 0
        Me.LabelControl29.Text = "Maximum Offset"
        '
        'tbMinElev
        '
        Me.tbMinElev.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMinElev.Location = New System.Drawing.Point(123, 35)
        Me.tbMinElev.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMinElev.Name = "tbMinElev"
        Me.tbMinElev.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMinElev.Size = New System.Drawing.Size(117, 22)
        Me.tbMinElev.TabIndex = 0
        Me.tbMinElev.Tag = "MinElev"
        '
        'LabelControl30
        '
        Me.LabelControl30.Location = New System.Drawing.Point(9, 65)
        Me.LabelControl30.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl30.Name = "LabelControl30"
        Me.LabelControl30.Size = New System.Drawing.Size(110, 16)
        Me.LabelControl30.TabIndex = 0
        Me.LabelControl30.Text = "Maximum Elevation"
        '
        'LabelControl31
        '
        Me.LabelControl31.Location = New System.Drawing.Point(12, 38)
        Me.LabelControl31.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl31.Name = "LabelControl31"
        Me.LabelControl31.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl31.TabIndex = 0
        Me.LabelControl31.Text = "Minimum Elevation"
        '
        'cbIncludecl
        '
        Me.cbIncludecl.Location = New System.Drawing.Point(40, 144)
        Me.cbIncludecl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbIncludecl.Name = "cbIncludecl"
        Me.cbIncludecl.Properties.Caption = "Include Centerline Points"
        Me.cbIncludecl.Size = New System.Drawing.Size(184, 20)
        Me.cbIncludecl.TabIndex = 5
        Me.cbIncludecl.Tag = "IncludeCL"
        Me.cbIncludecl.ToolTip = "Include the Centerline points when creating the profile."
        Me.cbIncludecl.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbIncludecl.ToolTipTitle = "Profile"
        '
        'cbSmooth
        '
        Me.cbSmooth.Location = New System.Drawing.Point(40, 111)
        Me.cbSmooth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbSmooth.Name = "cbSmooth"
        Me.cbSmooth.Properties.Caption = "Smooth"
        Me.cbSmooth.Size = New System.Drawing.Size(87, 20)
        Me.cbSmooth.TabIndex = 4
        Me.cbSmooth.Tag = "Smooth"
        Me.cbSmooth.ToolTip = "This will Slpine the polyline in the Profile. It is not recommened unless you hav" &
    "e several data points through bends."
        Me.cbSmooth.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Warning
        Me.cbSmooth.ToolTipTitle = "Warning!"
        '
        'GroupControl12
        '
        Me.GroupControl12.Controls.Add(Me.CbElevationTextStyle)
        Me.GroupControl12.Controls.Add(Me.btnRefreshElevation)
        Me.GroupControl12.Controls.Add(Me.CmdTextStyle1)
        Me.GroupControl12.Controls.Add(Me.LabelControl28)
        Me.GroupControl12.Controls.Add(Me.cbfirstelevations)
        Me.GroupControl12.Controls.Add(Me.TbElevPrec)
        Me.GroupControl12.Controls.Add(Me.LbSample)
        Me.GroupControl12.Controls.Add(Me.GrpShowElevationsOn)
        Me.GroupControl12.Location = New System.Drawing.Point(2, 588)
        Me.GroupControl12.Name = "GroupControl12"
        Me.GroupControl12.Size = New System.Drawing.Size(703, 235)
        Me.GroupControl12.TabIndex = 26
        Me.GroupControl12.Text = "Elevations"
        '
        'CbElevationTextStyle
        '
        Me.CbElevationTextStyle.Location = New System.Drawing.Point(283, 38)
        Me.CbElevationTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbElevationTextStyle.Name = "CbElevationTextStyle"
        Me.CbElevationTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbElevationTextStyle.Properties.NullText = "<Select Text Style>"
        Me.CbElevationTextStyle.Properties.NullValuePrompt = "<Select Text Style>"
        Me.CbElevationTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbElevationTextStyle.Size = New System.Drawing.Size(143, 22)
        Me.CbElevationTextStyle.TabIndex = 10
        Me.CbElevationTextStyle.Tag = "ChainageStationingTextStyle"
        Me.CbElevationTextStyle.ToolTip = "Select the Text Style for Chainage Band"
        Me.CbElevationTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbElevationTextStyle.ToolTipTitle = "Text Style"
        '
        'btnRefreshElevation
        '
        Me.btnRefreshElevation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshElevation.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshElevation.Image = CType(resources.GetObject("btnRefreshElevation.Image"), System.Drawing.Image)
        Me.btnRefreshElevation.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshElevation.Location = New System.Drawing.Point(433, 37)
        Me.btnRefreshElevation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshElevation.Name = "btnRefreshElevation"
        Me.btnRefreshElevation.Size = New System.Drawing.Size(27, 28)
        Me.btnRefreshElevation.TabIndex = 11
        Me.btnRefreshElevation.ToolTip = "Refresh Text Style"
        '
        'CmdTextStyle1
        '
        Me.CmdTextStyle1.Location = New System.Drawing.Point(283, 70)
        Me.CmdTextStyle1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyle1.Name = "CmdTextStyle1"
        Me.CmdTextStyle1.Size = New System.Drawing.Size(117, 23)
        Me.CmdTextStyle1.TabIndex = 13
        Me.CmdTextStyle1.Text = "Text Style"
        '
        'LabelControl28
        '
        Me.LabelControl28.Location = New System.Drawing.Point(43, 73)
        Me.LabelControl28.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl28.Name = "LabelControl28"
        Me.LabelControl28.Size = New System.Drawing.Size(135, 16)
        Me.LabelControl28.TabIndex = 12
        Me.LabelControl28.Text = "First Elevation Precision"
        '
        'cbfirstelevations
        '
        Me.cbfirstelevations.Location = New System.Drawing.Point(40, 39)
        Me.cbfirstelevations.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbfirstelevations.Name = "cbfirstelevations"
        Me.cbfirstelevations.Properties.Caption = "Show First Elevation values"
        Me.cbfirstelevations.Size = New System.Drawing.Size(216, 20)
        Me.cbfirstelevations.TabIndex = 7
        Me.cbfirstelevations.Tag = "ShowFirstElevValues"
        Me.cbfirstelevations.ToolTip = "Show First Elevation values at first station in the Profile grid"
        Me.cbfirstelevations.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'TbElevPrec
        '
        Me.TbElevPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbElevPrec.Location = New System.Drawing.Point(181, 70)
        Me.TbElevPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbElevPrec.Name = "TbElevPrec"
        Me.TbElevPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbElevPrec.Properties.IsFloatValue = False
        Me.TbElevPrec.Properties.Mask.EditMask = "N00"
        Me.TbElevPrec.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.TbElevPrec.Properties.NullText = "0"
        Me.TbElevPrec.Properties.NullValuePrompt = "Decimal Precision for First Elevation"
        Me.TbElevPrec.Properties.NullValuePromptShowForEmptyValue = True
        Me.TbElevPrec.Properties.SpinStyle = DevExpress.XtraEditors.Controls.SpinStyles.Vertical
        Me.TbElevPrec.Size = New System.Drawing.Size(78, 22)
        Me.TbElevPrec.TabIndex = 8
        Me.TbElevPrec.Tag = "ElevationPrec"
        Me.TbElevPrec.ToolTip = "Select the Decimal Precision of the First Elevation Value"
        Me.TbElevPrec.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbElevPrec.ToolTipTitle = "Decimal Precision:"
        '
        'LbSample
        '
        Me.LbSample.Location = New System.Drawing.Point(181, 102)
        Me.LbSample.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbSample.Name = "LbSample"
        Me.LbSample.Size = New System.Drawing.Size(64, 16)
        Me.LbSample.TabIndex = 9
        Me.LbSample.Text = "Example: 0"
        '
        'GrpShowElevationsOn
        '
        Me.GrpShowElevationsOn.Controls.Add(Me.OpBoth)
        Me.GrpShowElevationsOn.Controls.Add(Me.OpRight)
        Me.GrpShowElevationsOn.Controls.Add(Me.OpLeft)
        Me.GrpShowElevationsOn.Location = New System.Drawing.Point(43, 136)
        Me.GrpShowElevationsOn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpShowElevationsOn.Name = "GrpShowElevationsOn"
        Me.GrpShowElevationsOn.Size = New System.Drawing.Size(439, 75)
        Me.GrpShowElevationsOn.TabIndex = 14
        Me.GrpShowElevationsOn.Text = "Show Elevation Range on"
        '
        'OpBoth
        '
        Me.OpBoth.Location = New System.Drawing.Point(256, 43)
        Me.OpBoth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OpBoth.Name = "OpBoth"
        Me.OpBoth.Properties.Caption = "Left + Right Sides"
        Me.OpBoth.Properties.RadioGroupIndex = 0
        Me.OpBoth.Size = New System.Drawing.Size(134, 20)
        Me.OpBoth.TabIndex = 2
        Me.OpBoth.TabStop = False
        Me.OpBoth.Tag = "ElevationBoth"
        Me.OpBoth.ToolTip = "Show Elevations on Both Side of the Grid"
        Me.OpBoth.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.OpBoth.ToolTipTitle = "Grid Elevations"
        '
        'OpRight
        '
        Me.OpRight.Location = New System.Drawing.Point(138, 43)
        Me.OpRight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OpRight.Name = "OpRight"
        Me.OpRight.Properties.Caption = "Right Side"
        Me.OpRight.Properties.RadioGroupIndex = 0
        Me.OpRight.Size = New System.Drawing.Size(87, 20)
        Me.OpRight.TabIndex = 1
        Me.OpRight.TabStop = False
        Me.OpRight.Tag = "ElevationRight"
        Me.OpRight.ToolTip = "Show Elevations on the Right Side Only"
        Me.OpRight.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.OpRight.ToolTipTitle = "Grid Elevations"
        '
        'OpLeft
        '
        Me.OpLeft.Location = New System.Drawing.Point(26, 43)
        Me.OpLeft.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OpLeft.Name = "OpLeft"
        Me.OpLeft.Properties.Caption = "Left Side"
        Me.OpLeft.Properties.RadioGroupIndex = 0
        Me.OpLeft.Size = New System.Drawing.Size(87, 20)
        Me.OpLeft.TabIndex = 0
        Me.OpLeft.TabStop = False
        Me.OpLeft.Tag = "ElevationLeft"
        Me.OpLeft.ToolTip = "Show Elevations on the Left Side Only"
        Me.OpLeft.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.OpLeft.ToolTipTitle = "Grid Elevations"
        '
        'GroupControl11
        '
        Me.GroupControl11.Controls.Add(Me.btnRefreshEQLinearStyle)
        Me.GroupControl11.Controls.Add(Me.btnRefreshEQTextStyle)
        Me.GroupControl11.Controls.Add(Me.cbEQLinearStyle)
        Me.GroupControl11.Controls.Add(Me.cbEQTextStyle)
        Me.GroupControl11.Controls.Add(Me.btnEQLinearStyle)
        Me.GroupControl11.Controls.Add(Me.btnEQTextStyle)
        Me.GroupControl11.Controls.Add(Me.cbEq)
        Me.GroupControl11.Controls.Add(Me.Cbstationsoff)
        Me.GroupControl11.Controls.Add(Me.cbStaLocation)
        Me.GroupControl11.Controls.Add(Me.cbMlProfile)
        Me.GroupControl11.Controls.Add(Me.tbGridStaTxtHt)
        Me.GroupControl11.Controls.Add(Me.tbGridStaTxtAng)
        Me.GroupControl11.Controls.Add(Me.TbMLProftext)
        Me.GroupControl11.Controls.Add(Me.tbGridStaFont)
        Me.GroupControl11.Controls.Add(Me.tbstaoffset)
        Me.GroupControl11.Controls.Add(Me.LbGridStationFont)
        Me.GroupControl11.Controls.Add(Me.LabelControl20)
        Me.GroupControl11.Controls.Add(Me.LabelControl21)
        Me.GroupControl11.Controls.Add(Me.LabelControl25)
        Me.GroupControl11.Controls.Add(Me.LabelControl26)
        Me.GroupControl11.Controls.Add(Me.LabelControl27)
        Me.GroupControl11.Controls.Add(Me.DDTTF)
        Me.GroupControl11.Location = New System.Drawing.Point(2, 267)
        Me.GroupControl11.Name = "GroupControl11"
        Me.GroupControl11.Size = New System.Drawing.Size(703, 315)
        Me.GroupControl11.TabIndex = 25
        Me.GroupControl11.Text = "Grid Stations"
        '
        'btnRefreshEQLinearStyle
        '
        Me.btnRefreshEQLinearStyle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshEQLinearStyle.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshEQLinearStyle.Image = CType(resources.GetObject("btnRefreshEQLinearStyle.Image"), System.Drawing.Image)
        Me.btnRefreshEQLinearStyle.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshEQLinearStyle.Location = New System.Drawing.Point(268, 149)
        Me.btnRefreshEQLinearStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshEQLinearStyle.Name = "btnRefreshEQLinearStyle"
        Me.btnRefreshEQLinearStyle.Size = New System.Drawing.Size(27, 22)
        Me.btnRefreshEQLinearStyle.TabIndex = 47
        Me.btnRefreshEQLinearStyle.ToolTip = "Refresh Text Style"
        '
        'btnRefreshEQTextStyle
        '
        Me.btnRefreshEQTextStyle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshEQTextStyle.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshEQTextStyle.Image = CType(resources.GetObject("btnRefreshEQTextStyle.Image"), System.Drawing.Image)
        Me.btnRefreshEQTextStyle.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshEQTextStyle.Location = New System.Drawing.Point(268, 117)
        Me.btnRefreshEQTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshEQTextStyle.Name = "btnRefreshEQTextStyle"
        Me.btnRefreshEQTextStyle.Size = New System.Drawing.Size(27, 22)
        Me.btnRefreshEQTextStyle.TabIndex = 46
        Me.btnRefreshEQTextStyle.ToolTip = "Refresh Text Style"
        '
        'cbEQLinearStyle
        '
        Me.cbEQLinearStyle.EditValue = "-1"
        Me.cbEQLinearStyle.Enabled = False
        Me.cbEQLinearStyle.Location = New System.Drawing.Point(134, 149)
        Me.cbEQLinearStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbEQLinearStyle.Name = "cbEQLinearStyle"
        Me.cbEQLinearStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbEQLinearStyle.Size = New System.Drawing.Size(128, 22)
        Me.cbEQLinearStyle.TabIndex = 29
        '
        'cbEQTextStyle
        '
        Me.cbEQTextStyle.EditValue = "-1"
        Me.cbEQTextStyle.Enabled = False
        Me.cbEQTextStyle.Location = New System.Drawing.Point(134, 117)
        Me.cbEQTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbEQTextStyle.Name = "cbEQTextStyle"
        Me.cbEQTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbEQTextStyle.Size = New System.Drawing.Size(128, 22)
        Me.cbEQTextStyle.TabIndex = 28
        '
        'btnEQLinearStyle
        '
        Me.btnEQLinearStyle.Enabled = False
        Me.btnEQLinearStyle.Location = New System.Drawing.Point(52, 148)
        Me.btnEQLinearStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnEQLinearStyle.Name = "btnEQLinearStyle"
        Me.btnEQLinearStyle.Size = New System.Drawing.Size(75, 23)
        Me.btnEQLinearStyle.TabIndex = 45
        Me.btnEQLinearStyle.Text = "Line Style"
        '
        'btnEQTextStyle
        '
        Me.btnEQTextStyle.Enabled = False
        Me.btnEQTextStyle.Location = New System.Drawing.Point(52, 117)
        Me.btnEQTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnEQTextStyle.Name = "btnEQTextStyle"
        Me.btnEQTextStyle.Size = New System.Drawing.Size(75, 23)
        Me.btnEQTextStyle.TabIndex = 44
        Me.btnEQTextStyle.Text = "Text Style"
        '
        'cbEq
        '
        Me.cbEq.Location = New System.Drawing.Point(29, 86)
        Me.cbEq.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbEq.Name = "cbEq"
        Me.cbEq.Properties.Caption = "Include Equations on Grid"
        Me.cbEq.Size = New System.Drawing.Size(196, 20)
        Me.cbEq.TabIndex = 27
        Me.cbEq.Tag = "EQGrid"
        '
        'Cbstationsoff
        '
        Me.Cbstationsoff.Location = New System.Drawing.Point(9, 38)
        Me.Cbstationsoff.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cbstationsoff.Name = "Cbstationsoff"
        Me.Cbstationsoff.Properties.Caption = "Stations Off"
        Me.Cbstationsoff.Size = New System.Drawing.Size(148, 20)
        Me.Cbstationsoff.TabIndex = 26
        Me.Cbstationsoff.Tag = "StaOFF"
        Me.Cbstationsoff.ToolTip = "No Station on the Profile Grid"
        Me.Cbstationsoff.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.Cbstationsoff.ToolTipTitle = "Grid Stations"
        '
        'cbStaLocation
        '
        Me.cbStaLocation.Location = New System.Drawing.Point(29, 62)
        Me.cbStaLocation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbStaLocation.Name = "cbStaLocation"
        Me.cbStaLocation.Properties.Caption = "Stations Above Grid"
        Me.cbStaLocation.Size = New System.Drawing.Size(148, 20)
        Me.cbStaLocation.TabIndex = 30
        Me.cbStaLocation.Tag = "StaLocation"
        Me.cbStaLocation.ToolTip = "Place Stations on the top of the Profile Grid Exact placement can be changed usin" &
    "g the grid station offset. Located on the Grid Text Tab."
        Me.cbStaLocation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbStaLocation.ToolTipTitle = "Grid Stations"
        '
        'cbMlProfile
        '
        Me.cbMlProfile.Location = New System.Drawing.Point(312, 165)
        Me.cbMlProfile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbMlProfile.Name = "cbMlProfile"
        Me.cbMlProfile.Properties.Caption = "Show Matchline Station On Profile"
        Me.cbMlProfile.Size = New System.Drawing.Size(240, 20)
        Me.cbMlProfile.TabIndex = 43
        Me.cbMlProfile.Tag = "CBMLProfile"
        Me.cbMlProfile.ToolTip = "Show Matchline Station On Profile"
        Me.cbMlProfile.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbMlProfile.ToolTipTitle = "Grid Matchline Text"
        '
        'tbGridStaTxtHt
        '
        Me.tbGridStaTxtHt.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbGridStaTxtHt.Location = New System.Drawing.Point(465, 37)
        Me.tbGridStaTxtHt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbGridStaTxtHt.Name = "tbGridStaTxtHt"
        Me.tbGridStaTxtHt.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbGridStaTxtHt.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.tbGridStaTxtHt.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.tbGridStaTxtHt.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 262144})
        Me.tbGridStaTxtHt.Properties.NullText = ".08"
        Me.tbGridStaTxtHt.Properties.NullValuePrompt = "Text Size"
        Me.tbGridStaTxtHt.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbGridStaTxtHt.Size = New System.Drawing.Size(65, 22)
        Me.tbGridStaTxtHt.TabIndex = 39
        Me.tbGridStaTxtHt.Tag = "GridStaTxtHt"
        Me.tbGridStaTxtHt.ToolTip = "Grid Station Text Height"
        Me.tbGridStaTxtHt.ToolTipTitle = "Station Text"
        '
        'tbGridStaTxtAng
        '
        Me.tbGridStaTxtAng.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbGridStaTxtAng.Location = New System.Drawing.Point(465, 69)
        Me.tbGridStaTxtAng.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbGridStaTxtAng.Name = "tbGridStaTxtAng"
        Me.tbGridStaTxtAng.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbGridStaTxtAng.Properties.MaxValue = New Decimal(New Integer() {359, 0, 0, 0})
        Me.tbGridStaTxtAng.Properties.NullText = "Text Angle"
        Me.tbGridStaTxtAng.Properties.NullValuePrompt = "Text Angle"
        Me.tbGridStaTxtAng.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbGridStaTxtAng.Size = New System.Drawing.Size(65, 22)
        Me.tbGridStaTxtAng.TabIndex = 40
        Me.tbGridStaTxtAng.Tag = "GridStaTxtAng"
        Me.tbGridStaTxtAng.ToolTip = "Grid Station Text Angle in Degrees"
        Me.tbGridStaTxtAng.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbGridStaTxtAng.ToolTipTitle = "Station Text"
        '
        'TbMLProftext
        '
        Me.TbMLProftext.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbMLProftext.Location = New System.Drawing.Point(465, 133)
        Me.TbMLProftext.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbMLProftext.Name = "TbMLProftext"
        Me.TbMLProftext.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbMLProftext.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.TbMLProftext.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TbMLProftext.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.TbMLProftext.Properties.NullText = "Mtchline Text Size"
        Me.TbMLProftext.Properties.NullValuePrompt = "Mtchline Text Size"
        Me.TbMLProftext.Properties.NullValuePromptShowForEmptyValue = True
        Me.TbMLProftext.Size = New System.Drawing.Size(65, 22)
        Me.TbMLProftext.TabIndex = 42
        Me.TbMLProftext.Tag = "MLProfText"
        Me.TbMLProftext.ToolTip = "grid Matchline Text Size."
        Me.TbMLProftext.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbMLProftext.ToolTipTitle = "Grid Matchline Text"
        '
        'tbGridStaFont
        '
        Me.tbGridStaFont.Location = New System.Drawing.Point(11, 207)
        Me.tbGridStaFont.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbGridStaFont.Name = "tbGridStaFont"
        Me.tbGridStaFont.Size = New System.Drawing.Size(157, 22)
        Me.tbGridStaFont.TabIndex = 31
        Me.tbGridStaFont.Tag = "GridStaFont"
        Me.tbGridStaFont.ToolTip = "Font to use for the Station text."
        Me.tbGridStaFont.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbGridStaFont.ToolTipTitle = "Station Text"
        '
        'tbstaoffset
        '
        Me.tbstaoffset.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbstaoffset.Location = New System.Drawing.Point(465, 101)
        Me.tbstaoffset.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbstaoffset.Name = "tbstaoffset"
        Me.tbstaoffset.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbstaoffset.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.tbstaoffset.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.tbstaoffset.Properties.MinValue = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.tbstaoffset.Properties.NullText = "Text Angle"
        Me.tbstaoffset.Properties.NullValuePrompt = "Text Angle"
        Me.tbstaoffset.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbstaoffset.Size = New System.Drawing.Size(65, 22)
        Me.tbstaoffset.TabIndex = 41
        Me.tbstaoffset.Tag = "StaOffset"
        Me.tbstaoffset.ToolTip = "Grid Station Text Angle in Degrees"
        Me.tbstaoffset.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbstaoffset.ToolTipTitle = "Station Text"
        '
        'LbGridStationFont
        '
        Me.LbGridStationFont.Location = New System.Drawing.Point(11, 183)
        Me.LbGridStationFont.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbGridStationFont.Name = "LbGridStationFont"
        Me.LbGridStationFont.Size = New System.Drawing.Size(101, 16)
        Me.LbGridStationFont.TabIndex = 38
        Me.LbGridStationFont.Text = "Grid Station Font:"
        '
        'LabelControl20
        '
        Me.LabelControl20.Location = New System.Drawing.Point(333, 40)
        Me.LabelControl20.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl20.Name = "LabelControl20"
        Me.LabelControl20.Size = New System.Drawing.Size(129, 16)
        Me.LabelControl20.TabIndex = 36
        Me.LabelControl20.Text = "Grid Station Text Size:"
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(324, 72)
        Me.LabelControl21.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(137, 16)
        Me.LabelControl21.TabIndex = 35
        Me.LabelControl21.Text = "Grid Station Text Angle:"
        '
        'LabelControl25
        '
        Me.LabelControl25.Location = New System.Drawing.Point(319, 104)
        Me.LabelControl25.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl25.Name = "LabelControl25"
        Me.LabelControl25.Size = New System.Drawing.Size(139, 16)
        Me.LabelControl25.TabIndex = 34
        Me.LabelControl25.Text = "Grid Station Text Offset:"
        '
        'LabelControl26
        '
        Me.LabelControl26.Location = New System.Drawing.Point(346, 136)
        Me.LabelControl26.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl26.Name = "LabelControl26"
        Me.LabelControl26.Size = New System.Drawing.Size(116, 16)
        Me.LabelControl26.TabIndex = 33
        Me.LabelControl26.Text = "Matchline Text Size:"
        '
        'LabelControl27
        '
        Me.LabelControl27.Location = New System.Drawing.Point(11, 239)
        Me.LabelControl27.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl27.Name = "LabelControl27"
        Me.LabelControl27.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl27.TabIndex = 37
        Me.LabelControl27.Text = "Grid Station Layer:"
        '
        'DDTTF
        '
        Me.DDTTF.Location = New System.Drawing.Point(176, 203)
        Me.DDTTF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DDTTF.Name = "DDTTF"
        Me.DDTTF.Size = New System.Drawing.Size(86, 28)
        Me.DDTTF.TabIndex = 32
        Me.DDTTF.Text = "..."
        '
        'GroupControl10
        '
        Me.GroupControl10.Controls.Add(Me.cmdCalRange)
        Me.GroupControl10.Controls.Add(Me.lblRange)
        Me.GroupControl10.Controls.Add(Me.LabelControl24)
        Me.GroupControl10.Controls.Add(Me.txtVertRangeMax)
    End Sub
End Class
