Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        '
        'GroupControl31
        '
        Me.GroupControl31.Location = New System.Drawing.Point(64, 403)
        Me.GroupControl31.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl31.Name = "GroupControl31"
        Me.GroupControl31.Size = New System.Drawing.Size(233, 98)
        Me.GroupControl31.TabIndex = 50
        Me.GroupControl31.Text = "PI Table"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(47, 29)
        Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(87, 23)
        Me.SimpleButton1.TabIndex = 0
        Me.SimpleButton1.Text = "Insert Table"
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(21, 31)
        Me.CheckEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = ""
        Me.CheckEdit1.Size = New System.Drawing.Size(113, 19)
        Me.CheckEdit1.TabIndex = 21
        '
        'CheckEdit2
        '
        Me.CheckEdit2.Location = New System.Drawing.Point(57, 61)
        Me.CheckEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.Caption = "Insert Table Only"
        Me.CheckEdit2.Size = New System.Drawing.Size(128, 20)
        Me.CheckEdit2.TabIndex = 1
        '
        'GrpMoveStationBand
        '
        Me.GrpMoveStationBand.Controls.Add(Me.LabelControl51)
        Me.GrpMoveStationBand.Controls.Add(Me.SpMoveStationBand)
        Me.GrpMoveStationBand.Enabled = False
        Me.GrpMoveStationBand.Location = New System.Drawing.Point(64, 306)
        Me.GrpMoveStationBand.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpMoveStationBand.Name = "GrpMoveStationBand"
        Me.GrpMoveStationBand.ShowCaption = False
        Me.GrpMoveStationBand.Size = New System.Drawing.Size(392, 39)
        Me.GrpMoveStationBand.TabIndex = 45
        Me.GrpMoveStationBand.Text = "GroupControl2"
        '
        'LabelControl51
        '
        Me.LabelControl51.Location = New System.Drawing.Point(6, 12)
        Me.LabelControl51.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl51.Name = "LabelControl51"
        Me.LabelControl51.Size = New System.Drawing.Size(182, 16)
        Me.LabelControl51.TabIndex = 0
        Me.LabelControl51.Text = "Move Station Band Up or Down:"
        '
        'SpMoveStationBand
        '
        Me.SpMoveStationBand.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpMoveStationBand.Location = New System.Drawing.Point(191, 7)
        Me.SpMoveStationBand.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpMoveStationBand.Name = "SpMoveStationBand"
        Me.SpMoveStationBand.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpMoveStationBand.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.SpMoveStationBand.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.SpMoveStationBand.Properties.MinValue = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.SpMoveStationBand.Size = New System.Drawing.Size(117, 22)
        Me.SpMoveStationBand.TabIndex = 1
        '
        'CbSymbols
        '
        Me.CbSymbols.Location = New System.Drawing.Point(62, 275)
        Me.CbSymbols.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbSymbols.Name = "CbSymbols"
        Me.CbSymbols.Properties.Caption = "Display Code Symbols"
        Me.CbSymbols.Size = New System.Drawing.Size(153, 20)
        Me.CbSymbols.TabIndex = 48
        '
        'CheckEdit3
        '
        Me.CheckEdit3.Location = New System.Drawing.Point(62, 243)
        Me.CheckEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit3.Name = "CheckEdit3"
        Me.CheckEdit3.Properties.Caption = "Append Descriptions at Same Displayed Station"
        Me.CheckEdit3.Size = New System.Drawing.Size(296, 20)
        Me.CheckEdit3.TabIndex = 47
        Me.CheckEdit3.ToolTip = "Append Descriptions that due to settings have the same station. This will not app" &
    "end to  or with P.I. Descriptions."
        Me.CheckEdit3.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CheckEdit3.ToolTipTitle = "Stationing"
        '
        'CheckEdit4
        '
        Me.CheckEdit4.Location = New System.Drawing.Point(373, 148)
        Me.CheckEdit4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit4.Name = "CheckEdit4"
        Me.CheckEdit4.Properties.Caption = "Use (KP / MP) Post (not 0+00)"
        Me.CheckEdit4.Size = New System.Drawing.Size(217, 20)
        Me.CheckEdit4.TabIndex = 44
        Me.CheckEdit4.ToolTip = "Checked to Use Kilometer or Mile Post Stationing."
        Me.CheckEdit4.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CheckEdit4.ToolTipTitle = "Stationing Measure:"
        '
        'CbComma
        '
        Me.CbComma.Location = New System.Drawing.Point(373, 119)
        Me.CbComma.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbComma.Name = "CbComma"
        Me.CbComma.Properties.Caption = "Comma after Desc."
        Me.CbComma.Size = New System.Drawing.Size(153, 20)
        Me.CbComma.TabIndex = 43
        '
        'CbUpper
        '
        Me.CbUpper.Location = New System.Drawing.Point(373, 91)
        Me.CbUpper.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUpper.Name = "CbUpper"
        Me.CbUpper.Properties.Caption = "Upper Case Desc."
        Me.CbUpper.Size = New System.Drawing.Size(153, 20)
        Me.CbUpper.TabIndex = 42
        Me.CbUpper.ToolTip = "Force All Station Descriptions to Upper Case on Output to the Sheet. The Source d" &
    "ata is not changed."
        Me.CbUpper.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbUpper.ToolTipTitle = "Stationing"
        '
        'TbDescPrefix
        '
        Me.TbDescPrefix.Location = New System.Drawing.Point(151, 176)
        Me.TbDescPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbDescPrefix.Name = "TbDescPrefix"
        Me.TbDescPrefix.Size = New System.Drawing.Size(117, 22)
        Me.TbDescPrefix.TabIndex = 40
        Me.TbDescPrefix.ToolTip = "Prefix Before the Event Description ( 0+00 <prefix> EVENT DESC)"
        Me.TbDescPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbDescPrefix.ToolTipTitle = "Stationing"
        '
        'TbPrefix
        '
        Me.TbPrefix.EditValue = ""
        Me.TbPrefix.Location = New System.Drawing.Point(151, 107)
        Me.TbPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbPrefix.Name = "TbPrefix"
        Me.TbPrefix.Size = New System.Drawing.Size(117, 22)
        Me.TbPrefix.TabIndex = 38
        Me.TbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbPrefix.ToolTipTitle = "Stationing"
        '
        'LbDescPrefix
        '
        Me.LbDescPrefix.Location = New System.Drawing.Point(64, 180)
        Me.LbDescPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbDescPrefix.Name = "LbDescPrefix"
        Me.LbDescPrefix.Size = New System.Drawing.Size(72, 16)
        Me.LbDescPrefix.TabIndex = 37
        Me.LbDescPrefix.Text = "Desc. Prefix:"
        '
        'LbStaSpace
        '
        Me.LbStaSpace.Location = New System.Drawing.Point(26, 146)
        Me.LbStaSpace.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbStaSpace.Name = "LbStaSpace"
        Me.LbStaSpace.Size = New System.Drawing.Size(121, 16)
        Me.LbStaSpace.TabIndex = 36
        Me.LbStaSpace.Text = "Spaces after Station:"
        '
        'LabelControl52
        '
        Me.LabelControl52.Location = New System.Drawing.Point(64, 112)
        Me.LabelControl52.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl52.Name = "LabelControl52"
        Me.LabelControl52.Size = New System.Drawing.Size(81, 16)
        Me.LabelControl52.TabIndex = 35
        Me.LabelControl52.Text = "Station Prefix:"
        '
        'LbDecPrec
        '
        Me.LbDecPrec.Location = New System.Drawing.Point(46, 77)
        Me.LbDecPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbDecPrec.Name = "LbDecPrec"
        Me.LbDecPrec.Size = New System.Drawing.Size(105, 16)
        Me.LbDecPrec.TabIndex = 34
        Me.LbDecPrec.Text = "Decimal Precision:"
        '
        'SpSpacesAfter
        '
        Me.SpSpacesAfter.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpSpacesAfter.Location = New System.Drawing.Point(151, 141)
        Me.SpSpacesAfter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpSpacesAfter.Name = "SpSpacesAfter"
        Me.SpSpacesAfter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpSpacesAfter.Properties.SpinStyle = DevExpress.XtraEditors.Controls.SpinStyles.Vertical
        Me.SpSpacesAfter.Size = New System.Drawing.Size(117, 22)
        Me.SpSpacesAfter.TabIndex = 39
        Me.SpSpacesAfter.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.SpSpacesAfter.ToolTipTitle = "Stationing"
        '
        'StaPrec
        '
        Me.StaPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.StaPrec.Location = New System.Drawing.Point(151, 72)
        Me.StaPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.StaPrec.Name = "StaPrec"
        Me.StaPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.StaPrec.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.StaPrec.Properties.NullText = "0"
        Me.StaPrec.Properties.NullValuePrompt = "select precision"
        Me.StaPrec.Properties.SpinStyle = DevExpress.XtraEditors.Controls.SpinStyles.Vertical
        Me.StaPrec.Size = New System.Drawing.Size(117, 22)
        Me.StaPrec.TabIndex = 33
        Me.StaPrec.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.StaPrec.ToolTipTitle = "Stationing"
        '
        'pageOwnership
        '
        Me.pageOwnership.Controls.Add(Me.XtraScrollableControl4)
        Me.pageOwnership.Name = "pageOwnership"
        Me.pageOwnership.PageEnabled = False
        Me.pageOwnership.PageVisible = False
        Me.pageOwnership.Size = New System.Drawing.Size(733, 698)
        Me.pageOwnership.Text = "Ownership"
        '
        'XtraScrollableControl4
        '
        Me.XtraScrollableControl4.Controls.Add(Me.GroupControl38)
        Me.XtraScrollableControl4.Controls.Add(Me.GroupControl46)
        Me.XtraScrollableControl4.Controls.Add(Me.PanelControl8)
        Me.XtraScrollableControl4.Controls.Add(Me.GroupControl22)
        Me.XtraScrollableControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl4.Location = New System.Drawing.Point(0, 0)
        Me.XtraScrollableControl4.Name = "XtraScrollableControl4"
        Me.XtraScrollableControl4.Size = New System.Drawing.Size(733, 698)
        Me.XtraScrollableControl4.TabIndex = 24
        '
        'GroupControl38
        '
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl7)
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl6)
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl5)
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl4)
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl3)
        Me.GroupControl38.Controls.Add(Me.OwnershipDataRow_Ctrl2)
        Me.GroupControl38.Controls.Add(Me.OwnerShipDataRow_Ctrl1)
        Me.GroupControl38.Location = New System.Drawing.Point(2, 125)
        Me.GroupControl38.Name = "GroupControl38"
        Me.GroupControl38.Size = New System.Drawing.Size(708, 254)
        Me.GroupControl38.TabIndex = 22
        Me.GroupControl38.Text = "  Prefix          Field               Suffix             Text Style                 " &
    "                                       Circle Layer"
        '
        'OwnershipDataRow_Ctrl7
        '
        Me.OwnershipDataRow_Ctrl7.Location = New System.Drawing.Point(7, 199)
        Me.OwnershipDataRow_Ctrl7.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl7.Name = "OwnershipDataRow_Ctrl7"
        Me.OwnershipDataRow_Ctrl7.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl7.TabIndex = 6
        Me.OwnershipDataRow_Ctrl7.Tag = "1"
        '
        'OwnershipDataRow_Ctrl6
        '
        Me.OwnershipDataRow_Ctrl6.Location = New System.Drawing.Point(7, 170)
        Me.OwnershipDataRow_Ctrl6.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl6.Name = "OwnershipDataRow_Ctrl6"
        Me.OwnershipDataRow_Ctrl6.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl6.TabIndex = 5
        Me.OwnershipDataRow_Ctrl6.Tag = "1"
        '
        'OwnershipDataRow_Ctrl5
        '
        Me.OwnershipDataRow_Ctrl5.Location = New System.Drawing.Point(7, 143)
        Me.OwnershipDataRow_Ctrl5.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl5.Name = "OwnershipDataRow_Ctrl5"
        Me.OwnershipDataRow_Ctrl5.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl5.TabIndex = 4
        Me.OwnershipDataRow_Ctrl5.Tag = "1"
        '
        'OwnershipDataRow_Ctrl4
        '
        Me.OwnershipDataRow_Ctrl4.Location = New System.Drawing.Point(7, 114)
        Me.OwnershipDataRow_Ctrl4.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl4.Name = "OwnershipDataRow_Ctrl4"
        Me.OwnershipDataRow_Ctrl4.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl4.TabIndex = 3
        Me.OwnershipDataRow_Ctrl4.Tag = "1"
        '
        'OwnershipDataRow_Ctrl3
        '
        Me.OwnershipDataRow_Ctrl3.Location = New System.Drawing.Point(7, 86)
        Me.OwnershipDataRow_Ctrl3.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl3.Name = "OwnershipDataRow_Ctrl3"
        Me.OwnershipDataRow_Ctrl3.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl3.TabIndex = 2
        Me.OwnershipDataRow_Ctrl3.Tag = "1"
        '
        'OwnershipDataRow_Ctrl2
        '
        Me.OwnershipDataRow_Ctrl2.Location = New System.Drawing.Point(7, 58)
        Me.OwnershipDataRow_Ctrl2.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnershipDataRow_Ctrl2.Name = "OwnershipDataRow_Ctrl2"
        Me.OwnershipDataRow_Ctrl2.Size = New System.Drawing.Size(699, 30)
        Me.OwnershipDataRow_Ctrl2.TabIndex = 1
        Me.OwnershipDataRow_Ctrl2.Tag = "1"
        '
        'OwnerShipDataRow_Ctrl1
        '
        Me.OwnerShipDataRow_Ctrl1.Location = New System.Drawing.Point(7, 29)
        Me.OwnerShipDataRow_Ctrl1.Margin = New System.Windows.Forms.Padding(5)
        Me.OwnerShipDataRow_Ctrl1.Name = "OwnerShipDataRow_Ctrl1"
        Me.OwnerShipDataRow_Ctrl1.Size = New System.Drawing.Size(699, 30)
        Me.OwnerShipDataRow_Ctrl1.TabIndex = 0
        Me.OwnerShipDataRow_Ctrl1.Tag = "1"
        '
        'GroupControl46
        '
        Me.GroupControl46.Controls.Add(Me.TbOwnUsePost)
        Me.GroupControl46.Controls.Add(Me.GroupControl47)
        Me.GroupControl46.Controls.Add(Me.GroupControl48)
        Me.GroupControl46.Controls.Add(Me.cbOwnerStations)
        Me.GroupControl46.Controls.Add(Me.TbOwnStationTextGap)
        Me.GroupControl46.Controls.Add(Me.LabelControl84)
        Me.GroupControl46.Enabled = False
        Me.GroupControl46.Location = New System.Drawing.Point(2, 380)
        Me.GroupControl46.Name = "GroupControl46"
        Me.GroupControl46.Size = New System.Drawing.Size(708, 200)
        Me.GroupControl46.TabIndex = 22
        Me.GroupControl46.Text = "Station Options"
        Me.GroupControl46.Visible = False
        '
        'TbOwnUsePost
        '
        Me.TbOwnUsePost.Location = New System.Drawing.Point(13, 123)
        Me.TbOwnUsePost.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbOwnUsePost.Name = "TbOwnUsePost"
        Me.TbOwnUsePost.Properties.Caption = "Use Post"
        Me.TbOwnUsePost.Size = New System.Drawing.Size(83, 20)
        Me.TbOwnUsePost.TabIndex = 17
        '
        'GroupControl47
        '
        Me.GroupControl47.Controls.Add(Me.TbOwnPostSuffix)
        Me.GroupControl47.Controls.Add(Me.TbOwnPostPrefix)
        Me.GroupControl47.Controls.Add(Me.LabelControl82)
        Me.GroupControl47.Controls.Add(Me.LabelControl83)
        Me.GroupControl47.Enabled = False
        Me.GroupControl47.Location = New System.Drawing.Point(102, 124)
        Me.GroupControl47.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl47.Name = "GroupControl47"
        Me.GroupControl47.Size = New System.Drawing.Size(446, 60)
        Me.GroupControl47.TabIndex = 18
        Me.GroupControl47.Text = "Post"
        '
        'TbOwnPostSuffix
        '
        Me.TbOwnPostSuffix.Location = New System.Drawing.Point(263, 29)
        Me.TbOwnPostSuffix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbOwnPostSuffix.Name = "TbOwnPostSuffix"
        Me.TbOwnPostSuffix.Size = New System.Drawing.Size(148, 22)
        Me.TbOwnPostSuffix.TabIndex = 1
        '
        'TbOwnPostPrefix
        '
        Me.TbOwnPostPrefix.Location = New System.Drawing.Point(58, 29)
        Me.TbOwnPostPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbOwnPostPrefix.Name = "TbOwnPostPrefix"
        Me.TbOwnPostPrefix.Size = New System.Drawing.Size(148, 22)
        Me.TbOwnPostPrefix.TabIndex = 0
        '
        'LabelControl82
        '
        Me.LabelControl82.Location = New System.Drawing.Point(13, 34)
        Me.LabelControl82.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl82.Name = "LabelControl82"
        Me.LabelControl82.Size = New System.Drawing.Size(37, 16)
        Me.LabelControl82.TabIndex = 7
        Me.LabelControl82.Text = "Prefix:"
        '
        'LabelControl83
        '
        Me.LabelControl83.Location = New System.Drawing.Point(219, 34)
        Me.LabelControl83.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl83.Name = "LabelControl83"
        Me.LabelControl83.Size = New System.Drawing.Size(37, 16)
        Me.LabelControl83.TabIndex = 7
        Me.LabelControl83.Text = "Suffix:"
        '
        'GroupControl48
        '
        Me.GroupControl48.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GroupControl48.Appearance.Options.UseBackColor = True
        Me.GroupControl48.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl48.Controls.Add(Me.btnRefreshTextOwnerSta)
        Me.GroupControl48.Controls.Add(Me.CmdTextStyleStationOwner)
        Me.GroupControl48.Controls.Add(Me.LookUpEdit3)
        Me.GroupControl48.Location = New System.Drawing.Point(9, 32)
        Me.GroupControl48.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl48.Name = "GroupControl48"
        Me.GroupControl48.Size = New System.Drawing.Size(411, 39)
        Me.GroupControl48.TabIndex = 14
        Me.GroupControl48.Text = "GroupControl48"
        '
        'btnRefreshTextOwnerSta
        '
        Me.btnRefreshTextOwnerSta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextOwnerSta.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextOwnerSta.Image = CType(resources.GetObject("btnRefreshTextOwnerSta.Image"), System.Drawing.Image)
        Me.btnRefreshTextOwnerSta.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextOwnerSta.Location = New System.Drawing.Point(369, 10)
        Me.btnRefreshTextOwnerSta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextOwnerSta.Name = "btnRefreshTextOwnerSta"
        Me.btnRefreshTextOwnerSta.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextOwnerSta.TabIndex = 2
        '
        'CmdTextStyleStationOwner
        '
        Me.CmdTextStyleStationOwner.Location = New System.Drawing.Point(14, 10)
        Me.CmdTextStyleStationOwner.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleStationOwner.Name = "CmdTextStyleStationOwner"
        Me.CmdTextStyleStationOwner.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleStationOwner.TabIndex = 0
        Me.CmdTextStyleStationOwner.Text = "Text Style"
        '
        'LookUpEdit3
        '
        Me.LookUpEdit3.Location = New System.Drawing.Point(108, 10)
        Me.LookUpEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LookUpEdit3.Name = "LookUpEdit3"
        Me.LookUpEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit3.Properties.NullText = "Select Text Style"
        Me.LookUpEdit3.Properties.NullValuePrompt = "Select Text Style"
        Me.LookUpEdit3.Size = New System.Drawing.Size(253, 22)
        Me.LookUpEdit3.TabIndex = 1
        Me.LookUpEdit3.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.LookUpEdit3.ToolTipTitle = "Match Line"
        '
        'cbOwnerStations
        '
        Me.cbOwnerStations.Location = New System.Drawing.Point(270, 85)
        Me.cbOwnerStations.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbOwnerStations.Name = "cbOwnerStations"
        Me.cbOwnerStations.Properties.Caption = "Horizontal Stations"
        Me.cbOwnerStations.Size = New System.Drawing.Size(138, 20)
        Me.cbOwnerStations.TabIndex = 16
        '
        'TbOwnStationTextGap
        '
        Me.TbOwnStationTextGap.EditValue = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.TbOwnStationTextGap.Location = New System.Drawing.Point(131, 85)
        Me.TbOwnStationTextGap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbOwnStationTextGap.Name = "TbOwnStationTextGap"
        Me.TbOwnStationTextGap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbOwnStationTextGap.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.TbOwnStationTextGap.Properties.MaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.TbOwnStationTextGap.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 458752})
        Me.TbOwnStationTextGap.Size = New System.Drawing.Size(94, 22)
        Me.TbOwnStationTextGap.TabIndex = 15
        '
        'LabelControl84
        '
        Me.LabelControl84.Location = New System.Drawing.Point(24, 89)
        Me.LabelControl84.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl84.Name = "LabelControl84"
        Me.LabelControl84.Size = New System.Drawing.Size(103, 16)
        Me.LabelControl84.TabIndex = 19
        Me.LabelControl84.Text = "Text Vertical Gap:"
        '
        'PanelControl8
        '
        Me.PanelControl8.Controls.Add(Me.LabelControl85)
        Me.PanelControl8.Controls.Add(Me.TbStaPrec)
        Me.PanelControl8.Controls.Add(Me.chkWrapOwnerName)
        Me.PanelControl8.Controls.Add(Me.cbDogleg)
        Me.PanelControl8.Controls.Add(Me.LabelControl68)
        Me.PanelControl8.Controls.Add(Me.LabelControl69)
        Me.PanelControl8.Controls.Add(Me.LabelControl70)
        Me.PanelControl8.Controls.Add(Me.cbOwnerDisplaySta)
        Me.PanelControl8.Controls.Add(Me.tbRodPrec)
        Me.PanelControl8.Controls.Add(Me.TbNoLines)
        Me.PanelControl8.Controls.Add(Me.CbTable)
        Me.PanelControl8.Controls.Add(Me.CheckEdit13)
        Me.PanelControl8.Controls.Add(Me.tbMaxChars)
        Me.PanelControl8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl8.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl8.Name = "PanelControl8"
        Me.PanelControl8.Size = New System.Drawing.Size(712, 580)
        Me.PanelControl8.TabIndex = 2
        '
        'LabelControl85
        '
        Me.LabelControl85.Enabled = False
        Me.LabelControl85.Location = New System.Drawing.Point(567, 22)
        Me.LabelControl85.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl85.Name = "LabelControl85"
        Me.LabelControl85.Size = New System.Drawing.Size(51, 16)
        Me.LabelControl85.TabIndex = 23
        Me.LabelControl85.Text = "Precision"
        Me.LabelControl85.Visible = False
        '
        'TbStaPrec
        '
        Me.TbStaPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbStaPrec.Enabled = False
        Me.TbStaPrec.Location = New System.Drawing.Point(619, 20)
        Me.TbStaPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbStaPrec.Name = "TbStaPrec"
        Me.TbStaPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbStaPrec.Properties.IsFloatValue = False
        Me.TbStaPrec.Properties.Mask.EditMask = "N00"
        Me.TbStaPrec.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.TbStaPrec.Properties.NullText = "0"
        Me.TbStaPrec.Properties.NullValuePrompt = "Decimal Precision for First Elevation"
        Me.TbStaPrec.Properties.NullValuePromptShowForEmptyValue = True
        Me.TbStaPrec.Size = New System.Drawing.Size(78, 22)
        Me.TbStaPrec.TabIndex = 24
        Me.TbStaPrec.Tag = "ElevationPrec"
        Me.TbStaPrec.ToolTip = "Select the Decimal Precision of the First Elevation Value"
        Me.TbStaPrec.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbStaPrec.ToolTipTitle = "Decimal Precision:"
        Me.TbStaPrec.Visible = False
        '
        'chkWrapOwnerName
        '
        Me.chkWrapOwnerName.Location = New System.Drawing.Point(304, 57)
        Me.chkWrapOwnerName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkWrapOwnerName.Name = "chkWrapOwnerName"
        Me.chkWrapOwnerName.Properties.Caption = "Wrap Owner Name"
        Me.chkWrapOwnerName.Size = New System.Drawing.Size(131, 20)
        Me.chkWrapOwnerName.TabIndex = 21
        '
        'cbDogleg
        '
        Me.cbDogleg.Location = New System.Drawing.Point(304, 19)
        Me.cbDogleg.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbDogleg.Name = "cbDogleg"
        Me.cbDogleg.Properties.Caption = "Use Dog Leg"
        Me.cbDogleg.Size = New System.Drawing.Size(131, 20)
        Me.cbDogleg.TabIndex = 20
        '
        'LabelControl68
        '
        Me.LabelControl68.Location = New System.Drawing.Point(13, 21)
        Me.LabelControl68.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl68.Name = "LabelControl68"
        Me.LabelControl68.Size = New System.Drawing.Size(95, 16)
        Me.LabelControl68.TabIndex = 12
        Me.LabelControl68.Text = "Number of Rows"
        '
        'LabelControl69
        '
        Me.LabelControl69.Location = New System.Drawing.Point(93, 61)
        Me.LabelControl69.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl69.Name = "LabelControl69"
        Me.LabelControl69.Size = New System.Drawing.Size(108, 16)
        Me.LabelControl69.TabIndex = 15
        Me.LabelControl69.Text = "Distance Precision:"
        '
        'LabelControl70
        '
        Me.LabelControl70.Location = New System.Drawing.Point(134, 23)
        Me.LabelControl70.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl70.Name = "LabelControl70"
        Me.LabelControl70.Size = New System.Drawing.Size(65, 16)
        Me.LabelControl70.TabIndex = 16
        Me.LabelControl70.Text = "Max Chars:"
        '
        'cbOwnerDisplaySta
        '
        Me.cbOwnerDisplaySta.Location = New System.Drawing.Point(437, 21)
        Me.cbOwnerDisplaySta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbOwnerDisplaySta.Name = "cbOwnerDisplaySta"
        Me.cbOwnerDisplaySta.Properties.Caption = "Show Stations"
        Me.cbOwnerDisplaySta.Size = New System.Drawing.Size(119, 20)
        Me.cbOwnerDisplaySta.TabIndex = 17
        '
        'tbRodPrec
        '
        Me.tbRodPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbRodPrec.Location = New System.Drawing.Point(205, 56)
        Me.tbRodPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbRodPrec.Name = "tbRodPrec"
        Me.tbRodPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbRodPrec.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.tbRodPrec.Properties.IsFloatValue = False
        Me.tbRodPrec.Properties.Mask.EditMask = "N00"
        Me.tbRodPrec.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.tbRodPrec.Size = New System.Drawing.Size(90, 22)
        Me.tbRodPrec.TabIndex = 14
        Me.tbRodPrec.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'TbNoLines
        '
        Me.TbNoLines.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbNoLines.Location = New System.Drawing.Point(18, 45)
        Me.TbNoLines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbNoLines.Name = "TbNoLines"
        Me.TbNoLines.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbNoLines.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.TbNoLines.Properties.IsFloatValue = False
        Me.TbNoLines.Properties.Mask.EditMask = "N00"
        Me.TbNoLines.Properties.MaxValue = New Decimal(New Integer() {9, 0, 0, 0})
        Me.TbNoLines.Properties.NullText = "0"
        Me.TbNoLines.Properties.NullValuePrompt = "Select Number of lines of data"
        Me.TbNoLines.Properties.NullValuePromptShowForEmptyValue = True
        Me.TbNoLines.Size = New System.Drawing.Size(59, 22)
        Me.TbNoLines.TabIndex = 11
        Me.TbNoLines.ToolTip = "Number of Ownership data row to display in the Ownsership band."
        Me.TbNoLines.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbNoLines.ToolTipTitle = "data rows"
        '
        'CbTable
        '
        Me.CbTable.Location = New System.Drawing.Point(437, 57)
        Me.CbTable.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTable.Name = "CbTable"
        Me.CbTable.Properties.Caption = "Ownership Table"
        Me.CbTable.Size = New System.Drawing.Size(131, 20)
        Me.CbTable.TabIndex = 18
        '
        'CheckEdit13
        '
        Me.CheckEdit13.Location = New System.Drawing.Point(437, 90)
        Me.CheckEdit13.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit13.Name = "CheckEdit13"
        Me.CheckEdit13.Properties.Caption = "Force Uppercase"
        Me.CheckEdit13.Size = New System.Drawing.Size(126, 20)
        Me.CheckEdit13.TabIndex = 19
        '
        'tbMaxChars
        '
        Me.tbMaxChars.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMaxChars.Location = New System.Drawing.Point(205, 18)
        Me.tbMaxChars.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMaxChars.Name = "tbMaxChars"
        Me.tbMaxChars.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMaxChars.Properties.IsFloatValue = False
        Me.tbMaxChars.Properties.Mask.EditMask = "N00"
        Me.tbMaxChars.Properties.MaxValue = New Decimal(New Integer() {400, 0, 0, 0})
        Me.tbMaxChars.Size = New System.Drawing.Size(90, 22)
        Me.tbMaxChars.TabIndex = 13
        Me.tbMaxChars.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'GroupControl22
        '
        Me.GroupControl22.Controls.Add(Me.GroupControl40)
        Me.GroupControl22.Controls.Add(Me.GroupControl44)
        Me.GroupControl22.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupControl22.Enabled = False
        Me.GroupControl22.Location = New System.Drawing.Point(0, 580)
        Me.GroupControl22.Name = "GroupControl22"
        Me.GroupControl22.Size = New System.Drawing.Size(712, 382)
        Me.GroupControl22.TabIndex = 23
        Me.GroupControl22.Text = "Table"
        Me.GroupControl22.Visible = False
        '
        'GroupControl40
        '
        Me.GroupControl40.Controls.Add(Me.SpinEdit6)
        Me.GroupControl40.Controls.Add(Me.LabelControl75)
        Me.GroupControl40.Controls.Add(Me.LabelControl76)
        Me.GroupControl40.Controls.Add(Me.LabelControl77)
        Me.GroupControl40.Controls.Add(Me.LabelControl78)
        Me.GroupControl40.Controls.Add(Me.GrpCol6)
        Me.GroupControl40.Controls.Add(Me.GrpCol5)
        Me.GroupControl40.Controls.Add(Me.GrpCol4)
        Me.GroupControl40.Controls.Add(Me.GroupControl41)
        Me.GroupControl40.Controls.Add(Me.GroupControl42)
        Me.GroupControl40.Controls.Add(Me.GroupControl43)
        Me.GroupControl40.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupControl40.Location = New System.Drawing.Point(2, 139)
        Me.GroupControl40.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl40.Name = "GroupControl40"
        Me.GroupControl40.Size = New System.Drawing.Size(708, 243)
        Me.GroupControl40.TabIndex = 1
        Me.GroupControl40.Text = "Columns:"
        '
        'SpinEdit6
        '
        Me.SpinEdit6.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEdit6.Location = New System.Drawing.Point(20, 55)
        Me.SpinEdit6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit6.Name = "SpinEdit6"
        Me.SpinEdit6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit6.Properties.IsFloatValue = False
        Me.SpinEdit6.Properties.Mask.EditMask = "N00"
        Me.SpinEdit6.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEdit6.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEdit6.Properties.NullText = "3"
        Me.SpinEdit6.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.SpinEdit6.Size = New System.Drawing.Size(51, 22)
        Me.SpinEdit6.TabIndex = 0
        Me.SpinEdit6.ToolTip = "Number of Columns in the Table"
        Me.SpinEdit6.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.SpinEdit6.ToolTipTitle = "columns"
        '
        'LabelControl75
        '
        Me.LabelControl75.Location = New System.Drawing.Point(22, 194)
        Me.LabelControl75.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl75.Name = "LabelControl75"
        Me.LabelControl75.Size = New System.Drawing.Size(64, 16)
        Me.LabelControl75.TabIndex = 1
        Me.LabelControl75.Text = "Justication:"
        '
        'LabelControl76
        '
        Me.LabelControl76.Location = New System.Drawing.Point(48, 154)
        Me.LabelControl76.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl76.Name = "LabelControl76"
        Me.LabelControl76.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl76.TabIndex = 1
        Me.LabelControl76.Text = "Width:"
        '
        'LabelControl77
        '
        Me.LabelControl77.Location = New System.Drawing.Point(9, 31)
        Me.LabelControl77.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl77.Name = "LabelControl77"
        Me.LabelControl77.Size = New System.Drawing.Size(118, 16)
        Me.LabelControl77.TabIndex = 1
        Me.LabelControl77.Text = "Number of Columns:"
        '
        'LabelControl78
        '
        Me.LabelControl78.Location = New System.Drawing.Point(55, 111)
        Me.LabelControl78.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl78.Name = "LabelControl78"
        Me.LabelControl78.Size = New System.Drawing.Size(31, 16)
        Me.LabelControl78.TabIndex = 1
        Me.LabelControl78.Text = "Data:"
        '
        'GrpCol6
        '
        Me.GrpCol6.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol6.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol6.Controls.Add(Me.tbColWidth6)
        Me.GrpCol6.Controls.Add(Me.cboJust6)
        Me.GrpCol6.Controls.Add(Me.cboTitle6)
        Me.GrpCol6.Location = New System.Drawing.Point(601, 61)
        Me.GrpCol6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol6.Name = "GrpCol6"
        Me.GrpCol6.Size = New System.Drawing.Size(100, 176)
        Me.GrpCol6.TabIndex = 6
        Me.GrpCol6.Text = "Column 6"
        '
        'tbColWidth6
        '
        Me.tbColWidth6.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth6.Location = New System.Drawing.Point(5, 96)
        Me.tbColWidth6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth6.Name = "tbColWidth6"
        Me.tbColWidth6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.tbColWidth6.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth6.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth6.Size = New System.Drawing.Size(81, 22)
        Me.tbColWidth6.TabIndex = 1
        '
        'cboJust6
        '
        Me.cboJust6.EditValue = ""
        Me.cboJust6.Location = New System.Drawing.Point(5, 136)
        Me.cboJust6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust6.Name = "cboJust6"
        Me.cboJust6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust6.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.cboJust6.Properties.NullText = "MiddleCenter"
        Me.cboJust6.Properties.NullValuePrompt = "Column Justification"
        Me.cboJust6.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboJust6.Size = New System.Drawing.Size(81, 22)
        Me.cboJust6.TabIndex = 2
        '
        'cboTitle6
        '
        Me.cboTitle6.Location = New System.Drawing.Point(5, 48)
        Me.cboTitle6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle6.Name = "cboTitle6"
        Me.cboTitle6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle6.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.cboTitle6.Properties.NullText = "<Blank>"
        Me.cboTitle6.Properties.NullValuePrompt = "Data Display"
        Me.cboTitle6.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboTitle6.Size = New System.Drawing.Size(81, 22)
        Me.cboTitle6.TabIndex = 0
        '
        'GrpCol5
        '
        Me.GrpCol5.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol5.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol5.Controls.Add(Me.tbColWidth5)
        Me.GrpCol5.Controls.Add(Me.cboJust5)
        Me.GrpCol5.Controls.Add(Me.cboTitle5)
        Me.GrpCol5.Location = New System.Drawing.Point(500, 61)
        Me.GrpCol5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol5.Name = "GrpCol5"
        Me.GrpCol5.Size = New System.Drawing.Size(100, 176)
        Me.GrpCol5.TabIndex = 5
        Me.GrpCol5.Text = "Column 5"
        '
        'tbColWidth5
        '
        Me.tbColWidth5.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth5.Location = New System.Drawing.Point(5, 95)
        Me.tbColWidth5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth5.Name = "tbColWidth5"
        Me.tbColWidth5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.tbColWidth5.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth5.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth5.Size = New System.Drawing.Size(81, 22)
        Me.tbColWidth5.TabIndex = 1
        '
        'cboJust5
        '
        Me.cboJust5.EditValue = ""
        Me.cboJust5.Location = New System.Drawing.Point(5, 135)
        Me.cboJust5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust5.Name = "cboJust5"
        Me.cboJust5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust5.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.cboJust5.Properties.NullText = "MiddleCenter"
        Me.cboJust5.Properties.NullValuePrompt = "Column Justification"
        Me.cboJust5.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboJust5.Size = New System.Drawing.Size(81, 22)
        Me.cboJust5.TabIndex = 2
        '
        'cboTitle5
        '
        Me.cboTitle5.Location = New System.Drawing.Point(5, 47)
        Me.cboTitle5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle5.Name = "cboTitle5"
    End Sub

End Class
