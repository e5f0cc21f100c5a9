Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Me.GroupControl10.Controls.Add(Me.LabelControl23)
        Me.GroupControl10.Controls.Add(Me.txtVertRangeMin)
        Me.GroupControl10.Controls.Add(Me.LabelControl12)
        Me.GroupControl10.Controls.Add(Me.LabelControl13)
        Me.GroupControl10.Controls.Add(Me.tbHorScale)
        Me.GroupControl10.Controls.Add(Me.tbVerScale)
        Me.GroupControl10.Controls.Add(Me.LabelControl15)
        Me.GroupControl10.Controls.Add(Me.LabelControl16)
        Me.GroupControl10.Controls.Add(Me.tbVSpace)
        Me.GroupControl10.Controls.Add(Me.tbHSpace)
        Me.GroupControl10.Controls.Add(Me.cbShowHorGrid)
        Me.GroupControl10.Controls.Add(Me.LabelControl14)
        Me.GroupControl10.Controls.Add(Me.tbMinorGridLn)
        Me.GroupControl10.Controls.Add(Me.LabelControl17)
        Me.GroupControl10.Controls.Add(Me.LabelControl18)
        Me.GroupControl10.Location = New System.Drawing.Point(2, 3)
        Me.GroupControl10.Name = "GroupControl10"
        Me.GroupControl10.Size = New System.Drawing.Size(703, 258)
        Me.GroupControl10.TabIndex = 24
        Me.GroupControl10.Text = "Grid Settings"
        '
        'cmdCalRange
        '
        Me.cmdCalRange.Enabled = False
        Me.cmdCalRange.Location = New System.Drawing.Point(519, 68)
        Me.cmdCalRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdCalRange.Name = "cmdCalRange"
        Me.cmdCalRange.Size = New System.Drawing.Size(109, 23)
        Me.cmdCalRange.TabIndex = 26
        Me.cmdCalRange.Text = "Calculate Range"
        Me.cmdCalRange.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'lblRange
        '
        Me.lblRange.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblRange.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblRange.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblRange.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblRange.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lblRange.Location = New System.Drawing.Point(519, 106)
        Me.lblRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(179, 137)
        Me.lblRange.TabIndex = 35
        Me.lblRange.Text = "LabelControl25"
        '
        'LabelControl24
        '
        Me.LabelControl24.Location = New System.Drawing.Point(275, 145)
        Me.LabelControl24.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl24.Name = "LabelControl24"
        Me.LabelControl24.Size = New System.Drawing.Size(159, 16)
        Me.LabelControl24.TabIndex = 34
        Me.LabelControl24.Text = "Grid Vert. Range Maximum:"
        '
        'txtVertRangeMax
        '
        Me.txtVertRangeMax.EditValue = "0"
        Me.txtVertRangeMax.Location = New System.Drawing.Point(435, 142)
        Me.txtVertRangeMax.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtVertRangeMax.Name = "txtVertRangeMax"
        Me.txtVertRangeMax.Properties.ReadOnly = True
        Me.txtVertRangeMax.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtVertRangeMax.Size = New System.Drawing.Size(78, 22)
        Me.txtVertRangeMax.TabIndex = 29
        Me.txtVertRangeMax.Tag = "GridStaFont"
        '
        'LabelControl23
        '
        Me.LabelControl23.Location = New System.Drawing.Point(280, 108)
        Me.LabelControl23.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl23.Name = "LabelControl23"
        Me.LabelControl23.Size = New System.Drawing.Size(156, 16)
        Me.LabelControl23.TabIndex = 33
        Me.LabelControl23.Text = "Grid Vert. Range Minimum:"
        '
        'txtVertRangeMin
        '
        Me.txtVertRangeMin.EditValue = "0"
        Me.txtVertRangeMin.Location = New System.Drawing.Point(435, 105)
        Me.txtVertRangeMin.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtVertRangeMin.Name = "txtVertRangeMin"
        Me.txtVertRangeMin.Properties.ReadOnly = True
        Me.txtVertRangeMin.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtVertRangeMin.Size = New System.Drawing.Size(78, 22)
        Me.txtVertRangeMin.TabIndex = 27
        Me.txtVertRangeMin.Tag = "GridStaFont"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(293, 34)
        Me.LabelControl12.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(140, 16)
        Me.LabelControl12.TabIndex = 28
        Me.LabelControl12.Text = "Horizontal Scale (Group)"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(350, 71)
        Me.LabelControl13.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(83, 16)
        Me.LabelControl13.TabIndex = 31
        Me.LabelControl13.Text = "Vertical Scale:"
        '
        'tbHorScale
        '
        Me.tbHorScale.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbHorScale.Enabled = False
        Me.tbHorScale.Location = New System.Drawing.Point(435, 31)
        Me.tbHorScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbHorScale.Name = "tbHorScale"
        Me.tbHorScale.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.tbHorScale.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.tbHorScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbHorScale.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.tbHorScale.Properties.ReadOnly = True
        Me.tbHorScale.Size = New System.Drawing.Size(78, 22)
        Me.tbHorScale.TabIndex = 24
        Me.tbHorScale.Tag = "Scale"
        '
        'tbVerScale
        '
        Me.tbVerScale.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbVerScale.Location = New System.Drawing.Point(435, 68)
        Me.tbVerScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbVerScale.Name = "tbVerScale"
        Me.tbVerScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbVerScale.Properties.MaxValue = New Decimal(New Integer() {250000, 0, 0, 0})
        Me.tbVerScale.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.tbVerScale.Size = New System.Drawing.Size(78, 22)
        Me.tbVerScale.TabIndex = 25
        Me.tbVerScale.Tag = "VerScale"
        Me.tbVerScale.ToolTip = "Smaller vertical scale will create smaller range grid for profile"
        Me.tbVerScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbVerScale.ToolTipTitle = "Vertical Scale"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(297, 183)
        Me.LabelControl15.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(136, 16)
        Me.LabelControl15.TabIndex = 20
        Me.LabelControl15.Text = "Major Grid Vert. Space:"
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(301, 220)
        Me.LabelControl16.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(132, 16)
        Me.LabelControl16.TabIndex = 19
        Me.LabelControl16.Text = "Major Grid Hor. Space:"
        '
        'tbVSpace
        '
        Me.tbVSpace.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbVSpace.Location = New System.Drawing.Point(435, 180)
        Me.tbVSpace.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbVSpace.Name = "tbVSpace"
        Me.tbVSpace.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbVSpace.Properties.IsFloatValue = False
        Me.tbVSpace.Properties.Mask.EditMask = "N00"
        Me.tbVSpace.Properties.MaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.tbVSpace.Properties.MinValue = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.tbVSpace.Size = New System.Drawing.Size(78, 22)
        Me.tbVSpace.TabIndex = 30
        Me.tbVSpace.Tag = "VSpace"
        Me.tbVSpace.ToolTip = "Vertiacl Space will set start of the grid vertically and spacing between major ho" & 
    "rizontal grid lines."
        Me.tbVSpace.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbVSpace.ToolTipTitle = "Vertical Space"
        '
        'tbHSpace
        '
        Me.tbHSpace.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbHSpace.Location = New System.Drawing.Point(435, 217)
        Me.tbHSpace.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbHSpace.Name = "tbHSpace"
        Me.tbHSpace.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbHSpace.Properties.IsFloatValue = False
        Me.tbHSpace.Properties.Mask.EditMask = "N00"
        Me.tbHSpace.Properties.MaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.tbHSpace.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbHSpace.Size = New System.Drawing.Size(78, 22)
        Me.tbHSpace.TabIndex = 32
        Me.tbHSpace.Tag = "HSpace"
        '
        'cbShowHorGrid
        '
        Me.cbShowHorGrid.Location = New System.Drawing.Point(7, 207)
        Me.cbShowHorGrid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbShowHorGrid.Name = "cbShowHorGrid"
        Me.cbShowHorGrid.Properties.Caption = "Show Minor Hor. Grid Line"
        Me.cbShowHorGrid.Size = New System.Drawing.Size(196, 20)
        Me.cbShowHorGrid.TabIndex = 23
        Me.cbShowHorGrid.Tag = "ShowHorGrid"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(9, 34)
        Me.LabelControl14.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(122, 16)
        Me.LabelControl14.TabIndex = 18
        Me.LabelControl14.Text = "Major Grid Line Layer"
        '
        'tbMinorGridLn
        '
        Me.tbMinorGridLn.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMinorGridLn.Location = New System.Drawing.Point(148, 172)
        Me.tbMinorGridLn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMinorGridLn.Name = "tbMinorGridLn"
        Me.tbMinorGridLn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMinorGridLn.Properties.IsFloatValue = False
        Me.tbMinorGridLn.Properties.Mask.EditMask = "N00"
        Me.tbMinorGridLn.Properties.MaxValue = New Decimal(New Integer() {9, 0, 0, 0})
        Me.tbMinorGridLn.Size = New System.Drawing.Size(55, 22)
        Me.tbMinorGridLn.TabIndex = 22
        Me.tbMinorGridLn.Tag = "MinorGridLN"
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(9, 175)
        Me.LabelControl17.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(137, 16)
        Me.LabelControl17.TabIndex = 21
        Me.LabelControl17.Text = "# Minor Vert. Grid Lines"
        '
        'LabelControl18
        '
        Me.LabelControl18.Location = New System.Drawing.Point(9, 96)
        Me.LabelControl18.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(121, 16)
        Me.LabelControl18.TabIndex = 17
        Me.LabelControl18.Text = "Minor Grid Line Layer"
        '
        'pageSurfaceDef
        '
        Me.pageSurfaceDef.Controls.Add(Me.PanelControl3)
        Me.pageSurfaceDef.Name = "pageSurfaceDef"
        Me.pageSurfaceDef.PageEnabled = False
        Me.pageSurfaceDef.PageVisible = False
        Me.pageSurfaceDef.Size = New System.Drawing.Size(733, 698)
        Me.pageSurfaceDef.Text = "Surface Definitions"
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.chkDesc)
        Me.PanelControl3.Controls.Add(Me.chkPI)
        Me.PanelControl3.Controls.Add(Me.chkMaterial)
        Me.PanelControl3.Controls.Add(Me.chkCrossing)
        Me.PanelControl3.Controls.Add(Me.btnTextStyle)
        Me.PanelControl3.Controls.Add(Me.chkTicPlace)
        Me.PanelControl3.Controls.Add(Me.btnRefreshChainageTextStyle)
        Me.PanelControl3.Controls.Add(Me.btnCalcDOC)
        Me.PanelControl3.Controls.Add(Me.btnRefreshTOPTextStyle)
        Me.PanelControl3.Controls.Add(Me.spinDOCPrec)
        Me.PanelControl3.Controls.Add(Me.btnRefreshNGTextStyles)
        Me.PanelControl3.Controls.Add(Me.spinNGPrec)
        Me.PanelControl3.Controls.Add(Me.btnRefreshDOCTextStyles)
        Me.PanelControl3.Controls.Add(Me.spinTOPPrec)
        Me.PanelControl3.Controls.Add(Me.cbTOPTextStyle)
        Me.PanelControl3.Controls.Add(Me.cbNGTextStyle)
        Me.PanelControl3.Controls.Add(Me.cbDOCTextStyle)
        Me.PanelControl3.Controls.Add(Me.cbChainageTextStyle)
        Me.PanelControl3.Controls.Add(Me.LabelControl19)
        Me.PanelControl3.Controls.Add(Me.chkTopOfPipe)
        Me.PanelControl3.Controls.Add(Me.meditDOC)
        Me.PanelControl3.Controls.Add(Me.chkChainage)
        Me.PanelControl3.Controls.Add(Me.spinChainagePrec)
        Me.PanelControl3.Controls.Add(Me.chkNaturalGround)
        Me.PanelControl3.Controls.Add(Me.LabelControl22)
        Me.PanelControl3.Controls.Add(Me.chkDepthOfCover)
        Me.PanelControl3.Controls.Add(Me.lblUnits)
        Me.PanelControl3.Controls.Add(Me.btnRefreshTOPSurfaces)
        Me.PanelControl3.Controls.Add(Me.cbChainageSelection)
        Me.PanelControl3.Controls.Add(Me.btnRefreshNGSurfaces)
        Me.PanelControl3.Controls.Add(Me.cbNGSurface)
        Me.PanelControl3.Controls.Add(Me.cbTOPSurface)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl3.TabIndex = 0
        '
        'chkDesc
        '
        Me.chkDesc.Enabled = False
        Me.chkDesc.Location = New System.Drawing.Point(144, 142)
        Me.chkDesc.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDesc.Name = "chkDesc"
        Me.chkDesc.Properties.Caption = "With Description"
        Me.chkDesc.Size = New System.Drawing.Size(136, 20)
        Me.chkDesc.TabIndex = 77
        Me.chkDesc.Tag = "Description"
        '
        'chkPI
        '
        Me.chkPI.Enabled = False
        Me.chkPI.Location = New System.Drawing.Point(144, 121)
        Me.chkPI.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPI.Name = "chkPI"
        Me.chkPI.Properties.Caption = "With PI"
        Me.chkPI.Size = New System.Drawing.Size(136, 20)
        Me.chkPI.TabIndex = 76
        Me.chkPI.Tag = "PI"
        '
        'chkMaterial
        '
        Me.chkMaterial.Enabled = False
        Me.chkMaterial.Location = New System.Drawing.Point(144, 100)
        Me.chkMaterial.Margin = New System.Windows.Forms.Padding(4)
        Me.chkMaterial.Name = "chkMaterial"
        Me.chkMaterial.Properties.Caption = "With Material"
        Me.chkMaterial.Size = New System.Drawing.Size(136, 20)
        Me.chkMaterial.TabIndex = 75
        Me.chkMaterial.Tag = "Material"
        '
        'chkCrossing
        '
        Me.chkCrossing.Enabled = False
        Me.chkCrossing.Location = New System.Drawing.Point(144, 79)
        Me.chkCrossing.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCrossing.Name = "chkCrossing"
        Me.chkCrossing.Properties.Caption = "With Crossing"
        Me.chkCrossing.Size = New System.Drawing.Size(136, 20)
        Me.chkCrossing.TabIndex = 74
        Me.chkCrossing.Tag = "Crossing"
        '
        'btnTextStyle
        '
        Me.btnTextStyle.Location = New System.Drawing.Point(319, 15)
        Me.btnTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.btnTextStyle.Name = "btnTextStyle"
        Me.btnTextStyle.Size = New System.Drawing.Size(133, 23)
        Me.btnTextStyle.TabIndex = 58
        Me.btnTextStyle.Text = "Text Style"
        '
        'chkTicPlace
        '
        Me.chkTicPlace.Enabled = False
        Me.chkTicPlace.Location = New System.Drawing.Point(49, 79)
        Me.chkTicPlace.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTicPlace.Name = "chkTicPlace"
        Me.chkTicPlace.Properties.Caption = "Tic Above"
        Me.chkTicPlace.Size = New System.Drawing.Size(136, 20)
        Me.chkTicPlace.TabIndex = 50
        Me.chkTicPlace.Tag = "ProfileStationingTic"
        '
        'btnRefreshChainageTextStyle
        '
        Me.btnRefreshChainageTextStyle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshChainageTextStyle.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshChainageTextStyle.Image = CType(resources.GetObject("btnRefreshChainageTextStyle.Image"), System.Drawing.Image)
        Me.btnRefreshChainageTextStyle.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshChainageTextStyle.Location = New System.Drawing.Point(460, 46)
        Me.btnRefreshChainageTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshChainageTextStyle.Name = "btnRefreshChainageTextStyle"
        Me.btnRefreshChainageTextStyle.Size = New System.Drawing.Size(31, 28)
        Me.btnRefreshChainageTextStyle.TabIndex = 60
        Me.btnRefreshChainageTextStyle.ToolTip = "Refresh Text Style"
        '
        'btnCalcDOC
        '
        Me.btnCalcDOC.Enabled = False
        Me.btnCalcDOC.Location = New System.Drawing.Point(21, 342)
        Me.btnCalcDOC.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCalcDOC.Name = "btnCalcDOC"
        Me.btnCalcDOC.Size = New System.Drawing.Size(193, 23)
        Me.btnCalcDOC.TabIndex = 72
        Me.btnCalcDOC.Text = "Calculate Depth of Cover"
        Me.btnCalcDOC.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'btnRefreshTOPTextStyle
        '
        Me.btnRefreshTOPTextStyle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTOPTextStyle.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTOPTextStyle.Image = CType(resources.GetObject("btnRefreshTOPTextStyle.Image"), System.Drawing.Image)
        Me.btnRefreshTOPTextStyle.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTOPTextStyle.Location = New System.Drawing.Point(460, 179)
        Me.btnRefreshTOPTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshTOPTextStyle.Name = "btnRefreshTOPTextStyle"
        Me.btnRefreshTOPTextStyle.Size = New System.Drawing.Size(31, 28)
        Me.btnRefreshTOPTextStyle.TabIndex = 63
        Me.btnRefreshTOPTextStyle.ToolTip = "Refresh Text Style"
        '
        'spinDOCPrec
        '
        Me.spinDOCPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinDOCPrec.Enabled = False
        Me.spinDOCPrec.Location = New System.Drawing.Point(508, 269)
        Me.spinDOCPrec.Margin = New System.Windows.Forms.Padding(4)
        Me.spinDOCPrec.Name = "spinDOCPrec"
        Me.spinDOCPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spinDOCPrec.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinDOCPrec.Size = New System.Drawing.Size(63, 22)
        Me.spinDOCPrec.TabIndex = 71
        Me.spinDOCPrec.Tag = "ChainStaPrec"
        '
        'btnRefreshNGTextStyles
        '
        Me.btnRefreshNGTextStyles.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshNGTextStyles.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshNGTextStyles.Image = CType(resources.GetObject("btnRefreshNGTextStyles.Image"), System.Drawing.Image)
        Me.btnRefreshNGTextStyles.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshNGTextStyles.Location = New System.Drawing.Point(460, 224)
        Me.btnRefreshNGTextStyles.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshNGTextStyles.Name = "btnRefreshNGTextStyles"
        Me.btnRefreshNGTextStyles.Size = New System.Drawing.Size(31, 28)
        Me.btnRefreshNGTextStyles.TabIndex = 66
        Me.btnRefreshNGTextStyles.ToolTip = "Refresh Text Style"
        '
        'spinNGPrec
        '
        Me.spinNGPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinNGPrec.Enabled = False
        Me.spinNGPrec.Location = New System.Drawing.Point(508, 226)
        Me.spinNGPrec.Margin = New System.Windows.Forms.Padding(4)
        Me.spinNGPrec.Name = "spinNGPrec"
        Me.spinNGPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spinNGPrec.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinNGPrec.Size = New System.Drawing.Size(63, 22)
        Me.spinNGPrec.TabIndex = 67
        Me.spinNGPrec.Tag = "ChainStaPrec"
        '
        'btnRefreshDOCTextStyles
        '
        Me.btnRefreshDOCTextStyles.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshDOCTextStyles.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshDOCTextStyles.Image = CType(resources.GetObject("btnRefreshDOCTextStyles.Image"), System.Drawing.Image)
        Me.btnRefreshDOCTextStyles.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshDOCTextStyles.Location = New System.Drawing.Point(460, 268)
        Me.btnRefreshDOCTextStyles.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshDOCTextStyles.Name = "btnRefreshDOCTextStyles"
        Me.btnRefreshDOCTextStyles.Size = New System.Drawing.Size(31, 28)
        Me.btnRefreshDOCTextStyles.TabIndex = 70
        Me.btnRefreshDOCTextStyles.ToolTip = "Refresh Text Style"
        '
        'spinTOPPrec
        '
        Me.spinTOPPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinTOPPrec.Enabled = False
        Me.spinTOPPrec.Location = New System.Drawing.Point(508, 181)
        Me.spinTOPPrec.Margin = New System.Windows.Forms.Padding(4)
        Me.spinTOPPrec.Name = "spinTOPPrec"
        Me.spinTOPPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spinTOPPrec.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinTOPPrec.Size = New System.Drawing.Size(63, 22)
        Me.spinTOPPrec.TabIndex = 64
        Me.spinTOPPrec.Tag = "ChainStaPrec"
        '
        'cbTOPTextStyle
        '
        Me.cbTOPTextStyle.Enabled = False
        Me.cbTOPTextStyle.Location = New System.Drawing.Point(319, 181)
        Me.cbTOPTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTOPTextStyle.Name = "cbTOPTextStyle"
        Me.cbTOPTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbTOPTextStyle.Properties.NullText = "Select Text Style"
        Me.cbTOPTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.cbTOPTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbTOPTextStyle.Size = New System.Drawing.Size(133, 22)
        Me.cbTOPTextStyle.TabIndex = 62
        Me.cbTOPTextStyle.Tag = "TOPTextStyle"
        Me.cbTOPTextStyle.ToolTip = "Select the Text Style for Top of Pipe"
        Me.cbTOPTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbTOPTextStyle.ToolTipTitle = "Text Style"
        '
        'cbNGTextStyle
        '
        Me.cbNGTextStyle.Enabled = False
        Me.cbNGTextStyle.Location = New System.Drawing.Point(319, 225)
        Me.cbNGTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbNGTextStyle.Name = "cbNGTextStyle"
        Me.cbNGTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbNGTextStyle.Properties.NullText = "Select Text Style"
        Me.cbNGTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.cbNGTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbNGTextStyle.Size = New System.Drawing.Size(133, 22)
        Me.cbNGTextStyle.TabIndex = 65
        Me.cbNGTextStyle.Tag = "NGTextStyle"
        Me.cbNGTextStyle.ToolTip = "Select the Text Style for Natural Ground"
        Me.cbNGTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbNGTextStyle.ToolTipTitle = "Text Style"
        '
        'cbDOCTextStyle
        '
        Me.cbDOCTextStyle.Enabled = False
        Me.cbDOCTextStyle.Location = New System.Drawing.Point(319, 269)
        Me.cbDOCTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbDOCTextStyle.Name = "cbDOCTextStyle"
        Me.cbDOCTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbDOCTextStyle.Properties.NullText = "Select Text Style"
        Me.cbDOCTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.cbDOCTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbDOCTextStyle.Size = New System.Drawing.Size(133, 22)
        Me.cbDOCTextStyle.TabIndex = 69
        Me.cbDOCTextStyle.Tag = "DOCTextStyle"
        Me.cbDOCTextStyle.ToolTip = "Select the Text Style for Depth of Cover"
        Me.cbDOCTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbDOCTextStyle.ToolTipTitle = "Text Style"
        '
        'cbChainageTextStyle
        '
        Me.cbChainageTextStyle.Enabled = False
        Me.cbChainageTextStyle.Location = New System.Drawing.Point(319, 47)
        Me.cbChainageTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.cbChainageTextStyle.Name = "cbChainageTextStyle"
        Me.cbChainageTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbChainageTextStyle.Properties.NullText = "Select Text Style"
        Me.cbChainageTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.cbChainageTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbChainageTextStyle.Size = New System.Drawing.Size(133, 22)
        Me.cbChainageTextStyle.TabIndex = 59
        Me.cbChainageTextStyle.Tag = "ChainageStationingTextStyle"
        Me.cbChainageTextStyle.ToolTip = "Select the Text Style for Chainage Band"
        Me.cbChainageTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbChainageTextStyle.ToolTipTitle = "Text Style"
        '
        'LabelControl19
        '
        Me.LabelControl19.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl19.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl19.Location = New System.Drawing.Point(508, 25)
        Me.LabelControl19.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(51, 16)
        Me.LabelControl19.TabIndex = 68
        Me.LabelControl19.Text = "Precision"
        '
        'chkTopOfPipe
        '
        Me.chkTopOfPipe.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.chkTopOfPipe.Location = New System.Drawing.Point(19, 182)
        Me.chkTopOfPipe.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTopOfPipe.Name = "chkTopOfPipe"
        Me.chkTopOfPipe.Properties.Caption = "Top of Pipe"
        Me.chkTopOfPipe.Size = New System.Drawing.Size(116, 20)
        Me.chkTopOfPipe.TabIndex = 51
        Me.chkTopOfPipe.Tag = "TopofPipe"
        '
        'meditDOC
        '
        Me.meditDOC.EditValue = "Select Top of Pipe and Natural Ground Surfaces"
        Me.meditDOC.Location = New System.Drawing.Point(134, 268)
        Me.meditDOC.Margin = New System.Windows.Forms.Padding(4)
        Me.meditDOC.Name = "meditDOC"
        Me.meditDOC.Properties.AllowMouseWheel = False
        Me.meditDOC.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.meditDOC.Properties.Appearance.Options.UseBackColor = True
        Me.meditDOC.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.meditDOC.Properties.ReadOnly = True
        Me.meditDOC.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.meditDOC.Size = New System.Drawing.Size(150, 40)
        Me.meditDOC.TabIndex = 73
        '
        'chkChainage
        '
        Me.chkChainage.Location = New System.Drawing.Point(19, 48)
        Me.chkChainage.Margin = New System.Windows.Forms.Padding(4)
        Me.chkChainage.Name = "chkChainage"
        Me.chkChainage.Properties.Caption = "Chainage Band"
        Me.chkChainage.Size = New System.Drawing.Size(116, 20)
        Me.chkChainage.TabIndex = 47
        Me.chkChainage.Tag = "ProfileStationing"
        '
        'spinChainagePrec
        '
        Me.spinChainagePrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinChainagePrec.Enabled = False
        Me.spinChainagePrec.Location = New System.Drawing.Point(508, 47)
        Me.spinChainagePrec.Margin = New System.Windows.Forms.Padding(4)
        Me.spinChainagePrec.Name = "spinChainagePrec"
        Me.spinChainagePrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spinChainagePrec.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinChainagePrec.Size = New System.Drawing.Size(63, 22)
        Me.spinChainagePrec.TabIndex = 61
        Me.spinChainagePrec.Tag = "ChainStaPrec"
        '
        'chkNaturalGround
        '
        Me.chkNaturalGround.Location = New System.Drawing.Point(19, 226)
        Me.chkNaturalGround.Margin = New System.Windows.Forms.Padding(4)
        Me.chkNaturalGround.Name = "chkNaturalGround"
        Me.chkNaturalGround.Properties.Caption = "Natural Ground"
        Me.chkNaturalGround.Size = New System.Drawing.Size(116, 20)
        Me.chkNaturalGround.TabIndex = 54
        Me.chkNaturalGround.Tag = "NaturalGround"
        '
        'LabelControl22
        '
        Me.LabelControl22.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl22.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl22.Location = New System.Drawing.Point(36, 23)
        Me.LabelControl22.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl22.Name = "LabelControl22"
        Me.LabelControl22.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.LabelControl22.Size = New System.Drawing.Size(55, 20)
        Me.LabelControl22.TabIndex = 46
        Me.LabelControl22.Text = "Display"
        '
        'chkDepthOfCover
        '
        Me.chkDepthOfCover.Location = New System.Drawing.Point(19, 270)
        Me.chkDepthOfCover.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDepthOfCover.Name = "chkDepthOfCover"
        Me.chkDepthOfCover.Properties.Caption = "Depth of Cover"
        Me.chkDepthOfCover.Size = New System.Drawing.Size(116, 20)
        Me.chkDepthOfCover.TabIndex = 57
        Me.chkDepthOfCover.Tag = "DepthofCover"
        '
        'lblUnits
        '
        Me.lblUnits.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnits.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblUnits.Location = New System.Drawing.Point(272, 45)
        Me.lblUnits.Margin = New System.Windows.Forms.Padding(4)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.lblUnits.Size = New System.Drawing.Size(31, 26)
        Me.lblUnits.TabIndex = 49
        Me.lblUnits.Text = "m"
        '
        'btnRefreshTOPSurfaces
        '
        Me.btnRefreshTOPSurfaces.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTOPSurfaces.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTOPSurfaces.Image = CType(resources.GetObject("btnRefreshTOPSurfaces.Image"), System.Drawing.Image)
        Me.btnRefreshTOPSurfaces.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTOPSurfaces.Location = New System.Drawing.Point(272, 181)
        Me.btnRefreshTOPSurfaces.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshTOPSurfaces.Name = "btnRefreshTOPSurfaces"
        Me.btnRefreshTOPSurfaces.Size = New System.Drawing.Size(31, 22)
        Me.btnRefreshTOPSurfaces.TabIndex = 53
        Me.btnRefreshTOPSurfaces.ToolTip = "Refresh Text Style"
        '
        'cbChainageSelection
        '
        Me.cbChainageSelection.EditValue = "5"
        Me.cbChainageSelection.Enabled = False
        Me.cbChainageSelection.Location = New System.Drawing.Point(134, 47)
        Me.cbChainageSelection.Margin = New System.Windows.Forms.Padding(4)
        Me.cbChainageSelection.Name = "cbChainageSelection"
        Me.cbChainageSelection.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbChainageSelection.Properties.Items.AddRange(New Object() {"5", "10", "15", "20", "25", "50", "75", "100"})
        Me.cbChainageSelection.Size = New System.Drawing.Size(135, 22)
        Me.cbChainageSelection.TabIndex = 48
        Me.cbChainageSelection.Tag = "ChainageSelect"
        '
        'btnRefreshNGSurfaces
        '
        Me.btnRefreshNGSurfaces.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshNGSurfaces.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshNGSurfaces.Image = CType(resources.GetObject("btnRefreshNGSurfaces.Image"), System.Drawing.Image)
        Me.btnRefreshNGSurfaces.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshNGSurfaces.Location = New System.Drawing.Point(272, 225)
        Me.btnRefreshNGSurfaces.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshNGSurfaces.Name = "btnRefreshNGSurfaces"
        Me.btnRefreshNGSurfaces.Size = New System.Drawing.Size(31, 22)
        Me.btnRefreshNGSurfaces.TabIndex = 56
        Me.btnRefreshNGSurfaces.ToolTip = "Refresh Text Style"
        '
        'cbNGSurface
        '
        Me.cbNGSurface.Enabled = False
        Me.cbNGSurface.Location = New System.Drawing.Point(134, 225)
        Me.cbNGSurface.Margin = New System.Windows.Forms.Padding(4)
        Me.cbNGSurface.Name = "cbNGSurface"
        Me.cbNGSurface.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbNGSurface.Properties.NullText = "Select Surface"
        Me.cbNGSurface.Properties.NullValuePrompt = "Select Surface"
        Me.cbNGSurface.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbNGSurface.Size = New System.Drawing.Size(135, 22)
        Me.cbNGSurface.TabIndex = 55
        Me.cbNGSurface.Tag = "NaturalGroundProgen"
        Me.cbNGSurface.ToolTip = "Select the Progen for Natural Ground"
        Me.cbNGSurface.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbNGSurface.ToolTipTitle = "Progen"
        '
        'cbTOPSurface
        '
        Me.cbTOPSurface.Enabled = False
        Me.cbTOPSurface.Location = New System.Drawing.Point(134, 181)
        Me.cbTOPSurface.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTOPSurface.Name = "cbTOPSurface"
        Me.cbTOPSurface.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbTOPSurface.Properties.NullText = "Select Surface"
        Me.cbTOPSurface.Properties.NullValuePrompt = "Select Surface"
        Me.cbTOPSurface.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbTOPSurface.Size = New System.Drawing.Size(135, 22)
        Me.cbTOPSurface.TabIndex = 52
        Me.cbTOPSurface.Tag = "TopOfPipeProgen"
        Me.cbTOPSurface.ToolTip = "Select the Progen for Top Of Pipe"
        Me.cbTOPSurface.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbTOPSurface.ToolTipTitle = "Progen"
        '
        'pageEventFeatures
        '
        Me.pageEventFeatures.Controls.Add(Me.PanelControl10)
        Me.pageEventFeatures.Name = "pageEventFeatures"
        Me.pageEventFeatures.PageEnabled = False
        Me.pageEventFeatures.PageVisible = False
        Me.pageEventFeatures.Size = New System.Drawing.Size(733, 698)
        Me.pageEventFeatures.Text = "Event Features"
        '
        'PanelControl10
        '
        Me.PanelControl10.Controls.Add(Me.XtraScrollableControl2)
        Me.PanelControl10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl10.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl10.Name = "PanelControl10"
        Me.PanelControl10.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl10.TabIndex = 2
        '
        'XtraScrollableControl2
        '
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl28)
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl26)
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl23)
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl16)
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl20)
        Me.XtraScrollableControl2.Controls.Add(Me.GroupControl17)
        Me.XtraScrollableControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl2.Location = New System.Drawing.Point(2, 2)
        Me.XtraScrollableControl2.Name = "XtraScrollableControl2"
        Me.XtraScrollableControl2.Size = New System.Drawing.Size(729, 694)
        Me.XtraScrollableControl2.TabIndex = 0
        '
        'GroupControl28
        '
        Me.GroupControl28.Controls.Add(Me.GroupControl29)
        Me.GroupControl28.Location = New System.Drawing.Point(2, 1738)
        Me.GroupControl28.Name = "GroupControl28"
        Me.GroupControl28.Size = New System.Drawing.Size(700, 98)
        Me.GroupControl28.TabIndex = 4
        Me.GroupControl28.Text = "Description Settings"
        '
        'GroupControl29
        '
        Me.GroupControl29.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GroupControl29.Appearance.Options.UseBackColor = True
        Me.GroupControl29.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl29.Controls.Add(Me.btnRefreshTextDesc)
        Me.GroupControl29.Controls.Add(Me.CmdTextStyleDesc)
        Me.GroupControl29.Controls.Add(Me.CbTextStyleDesc)
        Me.GroupControl29.Location = New System.Drawing.Point(41, 40)
        Me.GroupControl29.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl29.Name = "GroupControl29"
        Me.GroupControl29.Size = New System.Drawing.Size(431, 41)
        Me.GroupControl29.TabIndex = 45
        Me.GroupControl29.Text = "GroupControl29"
        '
        'btnRefreshTextDesc
        '
        Me.btnRefreshTextDesc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextDesc.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextDesc.Image = CType(resources.GetObject("btnRefreshTextDesc.Image"), System.Drawing.Image)
        Me.btnRefreshTextDesc.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextDesc.Location = New System.Drawing.Point(369, 10)
        Me.btnRefreshTextDesc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextDesc.Name = "btnRefreshTextDesc"
        Me.btnRefreshTextDesc.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextDesc.TabIndex = 2
        '
        'CmdTextStyleDesc
        '
        Me.CmdTextStyleDesc.Location = New System.Drawing.Point(14, 10)
        Me.CmdTextStyleDesc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleDesc.Name = "CmdTextStyleDesc"
        Me.CmdTextStyleDesc.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleDesc.TabIndex = 0
        Me.CmdTextStyleDesc.Text = "Text Style"
        '
        'CbTextStyleDesc
        '
        Me.CbTextStyleDesc.Location = New System.Drawing.Point(108, 10)
        Me.CbTextStyleDesc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStyleDesc.Name = "CbTextStyleDesc"
        Me.CbTextStyleDesc.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    End Sub

End Class
