Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.CbTextStyle.ToolTipTitle = "Match Line"
        Me.LblMlprefix.Location = New System.Drawing.Point(8, 110)
        Me.LblMlprefix.Margin = New System.Windows.Forms.Padding(4)
        Me.LblMlprefix.Name = "LblMlprefix"
        Me.LblMlprefix.Size = New System.Drawing.Size(110, 16)
        Me.LblMlprefix.TabIndex = 1
        Me.LblMlprefix.Text = "Station Text Prefix:"
        Me.tbMLPrefix.Location = New System.Drawing.Point(126, 107)
        Me.tbMLPrefix.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMLPrefix.Name = "tbMLPrefix"
        Me.tbMLPrefix.Properties.LookAndFeel.SkinName = "Black"
        Me.tbMLPrefix.Size = New System.Drawing.Size(312, 22)
        Me.tbMLPrefix.TabIndex = 2
        Me.Cbline1.Location = New System.Drawing.Point(4, 38)
        Me.Cbline1.Margin = New System.Windows.Forms.Padding(4)
        Me.Cbline1.Name = "Cbline1"
        Me.Cbline1.Properties.Caption = "Show Station"
        Me.Cbline1.Properties.LookAndFeel.SkinName = "Black"
        Me.Cbline1.Size = New System.Drawing.Size(135, 20)
        Me.Cbline1.TabIndex = 0
        Me.GroupControl1.Controls.Add(Me.tblength)
        Me.GroupControl1.Controls.Add(Me.LblMlLength)
        Me.GroupControl1.Controls.Add(Me.CBFullML)
        Me.GroupControl1.Controls.Add(Me.GroupControl4)
        Me.GroupControl1.Location = New System.Drawing.Point(2, 2)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(726, 171)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Linear Style"
        Me.tblength.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tblength.Location = New System.Drawing.Point(173, 135)
        Me.tblength.Margin = New System.Windows.Forms.Padding(4)
        Me.tblength.Name = "tblength"
        Me.tblength.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.tblength.Properties.LookAndFeel.SkinName = "Black"
        Me.tblength.Size = New System.Drawing.Size(232, 22)
        Me.tblength.TabIndex = 7
        Me.LblMlLength.Location = New System.Drawing.Point(57, 139)
        Me.LblMlLength.Margin = New System.Windows.Forms.Padding(4)
        Me.LblMlLength.Name = "LblMlLength"
        Me.LblMlLength.Size = New System.Drawing.Size(99, 16)
        Me.LblMlLength.TabIndex = 8
        Me.LblMlLength.Text = "Matchline Height:"
        Me.CBFullML.Location = New System.Drawing.Point(170, 106)
        Me.CBFullML.Margin = New System.Windows.Forms.Padding(4)
        Me.CBFullML.Name = "CBFullML"
        Me.CBFullML.Properties.Caption = "Matchline Height = Full Plan View Height"
        Me.CBFullML.Properties.LookAndFeel.SkinName = "Black"
        Me.CBFullML.Size = New System.Drawing.Size(300, 20)
        Me.CBFullML.TabIndex = 6
        Me.GroupControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl4.Controls.Add(Me.btnRefreshLinear)
        Me.GroupControl4.Controls.Add(Me.CbLinearStyle)
        Me.GroupControl4.Controls.Add(Me.CmdLinearStyle)
        Me.GroupControl4.Location = New System.Drawing.Point(56, 39)
        Me.GroupControl4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(464, 59)
        Me.GroupControl4.TabIndex = 5
        Me.GroupControl4.Text = "GroupControl4"
        Me.btnRefreshLinear.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshLinear.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshLinear.Image = CType(resources.GetObject("btnRefreshLinear.Image"), System.Drawing.Image)
        Me.btnRefreshLinear.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshLinear.Location = New System.Drawing.Point(541, 30)
        Me.btnRefreshLinear.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshLinear.Name = "btnRefreshLinear"
        Me.btnRefreshLinear.Size = New System.Drawing.Size(31, 30)
        Me.btnRefreshLinear.TabIndex = 22
        Me.CbLinearStyle.Location = New System.Drawing.Point(128, 18)
        Me.CbLinearStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.CbLinearStyle.Name = "CbLinearStyle"
        Me.CbLinearStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.CbLinearStyle.Properties.NullText = "Select Linear Style"
        Me.CbLinearStyle.Properties.NullValuePrompt = "Select Linear Style"
        Me.CbLinearStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbLinearStyle.Size = New System.Drawing.Size(324, 22)
        Me.CbLinearStyle.TabIndex = 1
        Me.CbLinearStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbLinearStyle.ToolTipTitle = "Match Line"
        Me.CmdLinearStyle.Location = New System.Drawing.Point(20, 18)
        Me.CmdLinearStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdLinearStyle.Name = "CmdLinearStyle"
        Me.CmdLinearStyle.Size = New System.Drawing.Size(100, 23)
        Me.CmdLinearStyle.TabIndex = 0
        Me.CmdLinearStyle.Text = "Linear Style"
        Me.pageUserDefined.Controls.Add(Me.PanelControl6)
        Me.pageUserDefined.Name = "pageUserDefined"
        Me.pageUserDefined.PageEnabled = False
        Me.pageUserDefined.PageVisible = False
        Me.pageUserDefined.Size = New System.Drawing.Size(733, 698)
        Me.pageUserDefined.Text = "User Defined"
        Me.PanelControl6.Controls.Add(Me.cmdGraphView)
        Me.PanelControl6.Controls.Add(Me.CheckButton1)
        Me.PanelControl6.Controls.Add(Me.GridUserbands)
        Me.PanelControl6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl6.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl6.Name = "PanelControl6"
        Me.PanelControl6.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl6.TabIndex = 2
        Me.cmdGraphView.Location = New System.Drawing.Point(404, 317)
        Me.cmdGraphView.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdGraphView.Name = "cmdGraphView"
        Me.cmdGraphView.Size = New System.Drawing.Size(84, 23)
        Me.cmdGraphView.TabIndex = 33
        Me.cmdGraphView.Text = "Graph View"
        Me.cmdGraphView.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CheckButton1.Checked = True
        Me.CheckButton1.Location = New System.Drawing.Point(66, 317)
        Me.CheckButton1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckButton1.Name = "CheckButton1"
        Me.CheckButton1.Size = New System.Drawing.Size(219, 23)
        Me.CheckButton1.TabIndex = 32
        Me.CheckButton1.Text = "Showing Used / Drawn"
        Me.GridUserbands.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridUserbands.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridUserbands.Location = New System.Drawing.Point(2, 2)
        Me.GridUserbands.MainView = Me.GridUserbandsV
        Me.GridUserbands.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridUserbands.Name = "GridUserbands"
        Me.GridUserbands.Size = New System.Drawing.Size(729, 291)
        Me.GridUserbands.TabIndex = 31
        Me.GridUserbands.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridUserbandsV})
        Me.GridUserbandsV.GridControl = Me.GridUserbands
        Me.GridUserbandsV.Name = "GridUserbandsV"
        Me.GridUserbandsV.OptionsSelection.InvertSelection = True
        Me.GridUserbandsV.OptionsSelection.MultiSelect = True
        Me.GridUserbandsV.OptionsView.ShowGroupPanel = False
        Me.pageWeld.Controls.Add(Me.PanelControl7)
        Me.pageWeld.Name = "pageWeld"
        Me.pageWeld.PageEnabled = False
        Me.pageWeld.PageVisible = False
        Me.pageWeld.Size = New System.Drawing.Size(733, 698)
        Me.pageWeld.Text = "Weld"
        Me.PanelControl7.Controls.Add(Me.GroupControl37)
        Me.PanelControl7.Controls.Add(Me.chkUseSlopeStation)
        Me.PanelControl7.Controls.Add(Me.LabelControl62)
        Me.PanelControl7.Controls.Add(Me.SpinEdit2)
        Me.PanelControl7.Controls.Add(Me.LabelControl63)
        Me.PanelControl7.Controls.Add(Me.SimpleButton5)
        Me.PanelControl7.Controls.Add(Me.CbtextStyleWeldStation)
        Me.PanelControl7.Controls.Add(Me.SimpleButton6)
        Me.PanelControl7.Controls.Add(Me.CbSCTables)
        Me.PanelControl7.Controls.Add(Me.LabelControl64)
        Me.PanelControl7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl7.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl7.Name = "PanelControl7"
        Me.PanelControl7.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl7.TabIndex = 2
        Me.GroupControl37.Controls.Add(Me.WeldDataRow_Ctrl1)
        Me.GroupControl37.Controls.Add(Me.WeldDataRow_Ctrl3)
        Me.GroupControl37.Controls.Add(Me.WeldDataRow_Ctrl2)
        Me.GroupControl37.Controls.Add(Me.CbtextStyleWeldJointHeat)
        Me.GroupControl37.Controls.Add(Me.chkAppendHeatToJoint)
        Me.GroupControl37.Controls.Add(Me.cbAppendDOC)
        Me.GroupControl37.Controls.Add(Me.LabelControl65)
        Me.GroupControl37.Controls.Add(Me.LabelControl66)
        Me.GroupControl37.Controls.Add(Me.LabelControl67)
        Me.GroupControl37.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupControl37.Location = New System.Drawing.Point(2, 172)
        Me.GroupControl37.Name = "GroupControl37"
        Me.GroupControl37.Size = New System.Drawing.Size(729, 524)
        Me.GroupControl37.TabIndex = 37
        Me.GroupControl37.Text = "              Prefix                 Field                       Suffix                    Text Style"
        Me.WeldDataRow_Ctrl1.Location = New System.Drawing.Point(49, 30)
        Me.WeldDataRow_Ctrl1.Margin = New System.Windows.Forms.Padding(5)
        Me.WeldDataRow_Ctrl1.Name = "WeldDataRow_Ctrl1"
        Me.WeldDataRow_Ctrl1.Size = New System.Drawing.Size(500, 30)
        Me.WeldDataRow_Ctrl1.TabIndex = 0
        Me.WeldDataRow_Ctrl1.Tag = "1"
        Me.WeldDataRow_Ctrl3.Location = New System.Drawing.Point(49, 109)
        Me.WeldDataRow_Ctrl3.Margin = New System.Windows.Forms.Padding(5)
        Me.WeldDataRow_Ctrl3.Name = "WeldDataRow_Ctrl3"
        Me.WeldDataRow_Ctrl3.Size = New System.Drawing.Size(500, 30)
        Me.WeldDataRow_Ctrl3.TabIndex = 16
        Me.WeldDataRow_Ctrl3.Tag = "1"
        Me.WeldDataRow_Ctrl2.Location = New System.Drawing.Point(49, 70)
        Me.WeldDataRow_Ctrl2.Margin = New System.Windows.Forms.Padding(5)
        Me.WeldDataRow_Ctrl2.Name = "WeldDataRow_Ctrl2"
        Me.WeldDataRow_Ctrl2.Size = New System.Drawing.Size(500, 30)
        Me.WeldDataRow_Ctrl2.TabIndex = 15
        Me.WeldDataRow_Ctrl2.Tag = "1"
        Me.CbtextStyleWeldJointHeat.Enabled = False
        Me.CbtextStyleWeldJointHeat.Location = New System.Drawing.Point(575, 90)
        Me.CbtextStyleWeldJointHeat.Margin = New System.Windows.Forms.Padding(4)
        Me.CbtextStyleWeldJointHeat.Name = "CbtextStyleWeldJointHeat"
        Me.CbtextStyleWeldJointHeat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.CbtextStyleWeldJointHeat.Properties.NullText = "Select Text Style"
        Me.CbtextStyleWeldJointHeat.Properties.NullValuePrompt = "Select Text Style"
        Me.CbtextStyleWeldJointHeat.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbtextStyleWeldJointHeat.Size = New System.Drawing.Size(133, 22)
        Me.CbtextStyleWeldJointHeat.TabIndex = 14
        Me.CbtextStyleWeldJointHeat.ToolTip = "Text Style for the selected Field."
        Me.CbtextStyleWeldJointHeat.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbtextStyleWeldJointHeat.ToolTipTitle = "Text Style"
        Me.chkAppendHeatToJoint.Location = New System.Drawing.Point(558, 66)
        Me.chkAppendHeatToJoint.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAppendHeatToJoint.Name = "chkAppendHeatToJoint"
        Me.chkAppendHeatToJoint.Properties.Caption = "Append Heat to Joint"
        Me.chkAppendHeatToJoint.Size = New System.Drawing.Size(150, 20)
        Me.chkAppendHeatToJoint.TabIndex = 13
        Me.chkAppendHeatToJoint.Tag = "AppendHeat"
        Me.cbAppendDOC.Location = New System.Drawing.Point(558, 35)
        Me.cbAppendDOC.Margin = New System.Windows.Forms.Padding(4)
        Me.cbAppendDOC.Name = "cbAppendDOC"
        Me.cbAppendDOC.Properties.Caption = "Append DOC to XRAY"
        Me.cbAppendDOC.Size = New System.Drawing.Size(150, 20)
        Me.cbAppendDOC.TabIndex = 12
        Me.cbAppendDOC.Tag = "AppendDOC"
        Me.LabelControl65.Location = New System.Drawing.Point(16, 116)
        Me.LabelControl65.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl65.Name = "LabelControl65"
        Me.LabelControl65.Size = New System.Drawing.Size(31, 16)
        Me.LabelControl65.TabIndex = 9
        Me.LabelControl65.Text = "Heat:"
        Me.LabelControl66.Location = New System.Drawing.Point(16, 77)
        Me.LabelControl66.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl66.Name = "LabelControl66"
        Me.LabelControl66.Size = New System.Drawing.Size(31, 16)
        Me.LabelControl66.TabIndex = 8
        Me.LabelControl66.Text = "Joint:"
        Me.LabelControl67.Location = New System.Drawing.Point(13, 37)
        Me.LabelControl67.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl67.Name = "LabelControl67"
        Me.LabelControl67.Size = New System.Drawing.Size(34, 16)
        Me.LabelControl67.TabIndex = 7
        Me.LabelControl67.Text = "Weld:"
        Me.chkUseSlopeStation.AutoSize = True
        Me.chkUseSlopeStation.Location = New System.Drawing.Point(337, 118)
        Me.chkUseSlopeStation.Margin = New System.Windows.Forms.Padding(4)
        Me.chkUseSlopeStation.Name = "chkUseSlopeStation"
        Me.chkUseSlopeStation.Size = New System.Drawing.Size(136, 21)
        Me.chkUseSlopeStation.TabIndex = 36
        Me.chkUseSlopeStation.Text = "Use Slope Station"
        Me.chkUseSlopeStation.UseVisualStyleBackColor = True
        Me.LabelControl62.Location = New System.Drawing.Point(45, 118)
        Me.LabelControl62.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl62.Name = "LabelControl62"
        Me.LabelControl62.Size = New System.Drawing.Size(149, 16)
        Me.LabelControl62.TabIndex = 35
        Me.LabelControl62.Text = "Station Decimal Precision:"
        Me.SpinEdit2.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit2.Location = New System.Drawing.Point(196, 115)
        Me.SpinEdit2.Margin = New System.Windows.Forms.Padding(4)
        Me.SpinEdit2.Name = "SpinEdit2"
        Me.SpinEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit2.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.SpinEdit2.Properties.NullText = "0"
        Me.SpinEdit2.Properties.NullValuePrompt = "select precision"
        Me.SpinEdit2.Size = New System.Drawing.Size(133, 22)
        Me.SpinEdit2.TabIndex = 32
        Me.SpinEdit2.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.SpinEdit2.ToolTipTitle = "Stationing"
        Me.LabelControl63.Location = New System.Drawing.Point(88, 77)
        Me.LabelControl63.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl63.Name = "LabelControl63"
        Me.LabelControl63.Size = New System.Drawing.Size(106, 16)
        Me.LabelControl63.TabIndex = 34
        Me.LabelControl63.Text = "Station Text Style:"
        Me.SimpleButton5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SimpleButton5.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.SimpleButton5.Image = CType(resources.GetObject("SimpleButton5.Image"), System.Drawing.Image)
        Me.SimpleButton5.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButton5.Location = New System.Drawing.Point(373, 75)
        Me.SimpleButton5.Margin = New System.Windows.Forms.Padding(4)
        Me.SimpleButton5.Name = "SimpleButton5"
        Me.SimpleButton5.Size = New System.Drawing.Size(25, 23)
        Me.SimpleButton5.TabIndex = 30
        Me.SimpleButton5.ToolTip = "Refresh Text Style"
        Me.CbtextStyleWeldStation.Location = New System.Drawing.Point(196, 75)
        Me.CbtextStyleWeldStation.Margin = New System.Windows.Forms.Padding(4)
        Me.CbtextStyleWeldStation.Name = "CbtextStyleWeldStation"
        Me.CbtextStyleWeldStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.CbtextStyleWeldStation.Properties.NullText = "Select Text Style"
        Me.CbtextStyleWeldStation.Properties.NullValuePrompt = "Select Text Style"
        Me.CbtextStyleWeldStation.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbtextStyleWeldStation.Size = New System.Drawing.Size(169, 22)
        Me.CbtextStyleWeldStation.TabIndex = 29
        Me.CbtextStyleWeldStation.ToolTip = "Text Style for the selected Field."
        Me.CbtextStyleWeldStation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbtextStyleWeldStation.ToolTipTitle = "Text Style"
        Me.SimpleButton6.Location = New System.Drawing.Point(406, 74)
        Me.SimpleButton6.Margin = New System.Windows.Forms.Padding(4)
        Me.SimpleButton6.Name = "SimpleButton6"
        Me.SimpleButton6.Size = New System.Drawing.Size(143, 23)
        Me.SimpleButton6.TabIndex = 31
        Me.SimpleButton6.Text = "Text Style"
        Me.CbSCTables.Location = New System.Drawing.Point(196, 35)
        Me.CbSCTables.Margin = New System.Windows.Forms.Padding(4)
        Me.CbSCTables.Name = "CbSCTables"
        Me.CbSCTables.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.CbSCTables.Properties.NullText = "Select SC Table"
        Me.CbSCTables.Properties.NullValuePrompt = "Select SC Table"
        Me.CbSCTables.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbSCTables.Size = New System.Drawing.Size(169, 22)
        Me.CbSCTables.TabIndex = 28
        Me.LabelControl64.Location = New System.Drawing.Point(78, 38)
        Me.LabelControl64.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl64.Name = "LabelControl64"
        Me.LabelControl64.Size = New System.Drawing.Size(116, 16)
        Me.LabelControl64.TabIndex = 33
        Me.LabelControl64.Text = "SC Table for Welds:"
        Me.pageKeyPlan.Controls.Add(Me.PanelControl4)
        Me.pageKeyPlan.Name = "pageKeyPlan"
        Me.pageKeyPlan.PageEnabled = False
        Me.pageKeyPlan.PageVisible = False
        Me.pageKeyPlan.Size = New System.Drawing.Size(733, 698)
        Me.pageKeyPlan.Text = "Key Plan"
        Me.PanelControl4.Controls.Add(Me.GroupControl7)
        Me.PanelControl4.Controls.Add(Me.GroupControl8)
        Me.PanelControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl4.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl4.TabIndex = 1
        Me.GroupControl7.Controls.Add(Me.radVPZoom)
        Me.GroupControl7.Controls.Add(Me.txtTrueScale)
        Me.GroupControl7.Controls.Add(Me.LabelControl7)
        Me.GroupControl7.Controls.Add(Me.cboScales)
        Me.GroupControl7.Controls.Add(Me.lblUserVPScale)
        Me.GroupControl7.Controls.Add(Me.chkcboDwgLayerList)
        Me.GroupControl7.Controls.Add(Me.LabelControl4)
        Me.GroupControl7.Controls.Add(Me.LabelControl6)
        Me.GroupControl7.Location = New System.Drawing.Point(5, 8)
        Me.GroupControl7.Name = "GroupControl7"
        Me.GroupControl7.Size = New System.Drawing.Size(723, 204)
        Me.GroupControl7.TabIndex = 23
        Me.GroupControl7.Text = "Key Plan settings"
        Me.radVPZoom.EditValue = True
        Me.radVPZoom.Location = New System.Drawing.Point(217, 111)
        Me.radVPZoom.Name = "radVPZoom"
        Me.radVPZoom.Properties.Caption = "Viewport Zoom to Extents"
        Me.radVPZoom.Size = New System.Drawing.Size(177, 20)
        Me.radVPZoom.TabIndex = 18
        Me.txtTrueScale.Location = New System.Drawing.Point(219, 168)
        Me.txtTrueScale.Name = "txtTrueScale"
        Me.txtTrueScale.Properties.ReadOnly = True
        Me.txtTrueScale.Size = New System.Drawing.Size(200, 22)
        Me.txtTrueScale.TabIndex = 17
        Me.txtTrueScale.Visible = False
        Me.LabelControl7.Location = New System.Drawing.Point(60, 171)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(154, 16)
        Me.LabelControl7.TabIndex = 16
        Me.LabelControl7.Text = "Calculated Viewport Scale:"
        Me.LabelControl7.Visible = False
        Me.cboScales.Enabled = False
        Me.cboScales.Location = New System.Drawing.Point(219, 137)
        Me.cboScales.Name = "cboScales"
        Me.cboScales.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cboScales.Size = New System.Drawing.Size(199, 22)
        Me.cboScales.TabIndex = 15
        Me.lblUserVPScale.Enabled = False
        Me.lblUserVPScale.Location = New System.Drawing.Point(53, 140)
        Me.lblUserVPScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblUserVPScale.Name = "lblUserVPScale"
        Me.lblUserVPScale.Size = New System.Drawing.Size(160, 16)
        Me.lblUserVPScale.TabIndex = 14
        Me.lblUserVPScale.Text = "User Select Viewport Scale:"
        Me.chkcboDwgLayerList.EditValue = ""
        Me.chkcboDwgLayerList.Location = New System.Drawing.Point(218, 78)
        Me.chkcboDwgLayerList.Name = "chkcboDwgLayerList"
        Me.chkcboDwgLayerList.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.chkcboDwgLayerList.Properties.CloseOnOuterMouseClick = False
        Me.chkcboDwgLayerList.Properties.DropDownRows = 10
        Me.chkcboDwgLayerList.Size = New System.Drawing.Size(200, 22)
        Me.chkcboDwgLayerList.TabIndex = 13
        Me.LabelControl4.Location = New System.Drawing.Point(74, 81)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(139, 16)
        Me.LabelControl4.TabIndex = 12
        Me.LabelControl4.Text = "Viewport Layers On/Off:"
        Me.LabelControl6.Location = New System.Drawing.Point(125, 48)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(88, 16)
        Me.LabelControl6.TabIndex = 5
        Me.LabelControl6.Text = "Key Plan Layer:"
        Me.GroupControl8.Controls.Add(Me.LabelControl2)
        Me.GroupControl8.Controls.Add(Me.SpTempWidth)
        Me.GroupControl8.Controls.Add(Me.chkTemplate)
        Me.GroupControl8.Controls.Add(Me.cbKeyPlanCurrTempColor)
        Me.GroupControl8.Controls.Add(Me.lblTempColor)
        Me.GroupControl8.Controls.Add(Me.LabelControl1)
        Me.GroupControl8.Controls.Add(Me.cbKeyPlanTempColor)
        Me.GroupControl8.Controls.Add(Me.LabelControl3)
        Me.GroupControl8.Location = New System.Drawing.Point(5, 218)
        Me.GroupControl8.Name = "GroupControl8"
        Me.GroupControl8.Size = New System.Drawing.Size(723, 221)
        Me.GroupControl8.TabIndex = 24
        Me.GroupControl8.Text = "Template settings"
        Me.LabelControl2.Location = New System.Drawing.Point(70, 125)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(143, 16)
        Me.LabelControl2.TabIndex = 21
        Me.LabelControl2.Text = "Current Template Width:"
        Me.SpTempWidth.EditValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SpTempWidth.Location = New System.Drawing.Point(216, 120)
        Me.SpTempWidth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpTempWidth.Name = "SpTempWidth"
        Me.SpTempWidth.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpTempWidth.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.SpTempWidth.Properties.MinValue = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.SpTempWidth.Size = New System.Drawing.Size(87, 22)
        Me.SpTempWidth.TabIndex = 22
        Me.chkTemplate.Location = New System.Drawing.Point(214, 154)
        Me.chkTemplate.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkTemplate.Name = "chkTemplate"
        Me.chkTemplate.Properties.Caption = "Display all the templates"
        Me.chkTemplate.Size = New System.Drawing.Size(178, 20)
        Me.chkTemplate.TabIndex = 19
        Me.cbKeyPlanCurrTempColor.Location = New System.Drawing.Point(216, 85)
        Me.cbKeyPlanCurrTempColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbKeyPlanCurrTempColor.Name = "cbKeyPlanCurrTempColor"
        Me.cbKeyPlanCurrTempColor.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.cbKeyPlanCurrTempColor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cbKeyPlanCurrTempColor.Properties.HeaderClickMode = DevExpress.XtraEditors.Controls.HeaderClickMode.AutoSearch
        Me.cbKeyPlanCurrTempColor.Properties.HideSelection = False
        Me.cbKeyPlanCurrTempColor.Properties.NullText = "Select Color"
        Me.cbKeyPlanCurrTempColor.Properties.NullValuePrompt = "Select Color"
        Me.cbKeyPlanCurrTempColor.Size = New System.Drawing.Size(200, 22)
        Me.cbKeyPlanCurrTempColor.TabIndex = 15
        Me.lblTempColor.Enabled = False
        Me.lblTempColor.Location = New System.Drawing.Point(120, 181)
        Me.lblTempColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblTempColor.Name = "lblTempColor"
        Me.lblTempColor.Size = New System.Drawing.Size(93, 16)
        Me.lblTempColor.TabIndex = 16
        Me.lblTempColor.Text = "Template Color:"
        Me.LabelControl1.Location = New System.Drawing.Point(119, 44)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(94, 16)
        Me.LabelControl1.TabIndex = 7
        Me.LabelControl1.Text = "Template Layer:"
        Me.cbKeyPlanTempColor.Enabled = False
        Me.cbKeyPlanTempColor.Location = New System.Drawing.Point(216, 178)
        Me.cbKeyPlanTempColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbKeyPlanTempColor.Name = "cbKeyPlanTempColor"
        Me.cbKeyPlanTempColor.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.cbKeyPlanTempColor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cbKeyPlanTempColor.Properties.HeaderClickMode = DevExpress.XtraEditors.Controls.HeaderClickMode.AutoSearch
        Me.cbKeyPlanTempColor.Properties.HideSelection = False
        Me.cbKeyPlanTempColor.Properties.NullText = "Select Color"
        Me.cbKeyPlanTempColor.Properties.NullValuePrompt = "Select Color"
        Me.cbKeyPlanTempColor.Size = New System.Drawing.Size(200, 22)
        Me.cbKeyPlanTempColor.TabIndex = 17
        Me.LabelControl3.Location = New System.Drawing.Point(73, 88)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(140, 16)
        Me.LabelControl3.TabIndex = 18
        Me.LabelControl3.Text = "Current Template Color:"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1010, 809)
        Me.Controls.Add(Me.PanelControl1)
        Me.IsMdiContainer = True
        Me.Name = "frmSymbols"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.XtraTabControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl2.ResumeLayout(False)
        Me.DrawTab.ResumeLayout(False)
        Me.DrawTab.PerformLayout()
        CType(Me.chkAnnotateCrossings.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSurfacesDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Cbogroup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbDefBandsDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbKeyPlanDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbWblock.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbWeldBandsDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbPIBandDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CBStationingDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbOwnerShipDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbrev.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbMatchLinesDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbEnvironmentalDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbrev.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbPlanViewDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbProfileDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbBorderDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbLeftToRight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbUserBandsDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbEventFeaturesDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbNorthArrowDraw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpNorthArrow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpNorthArrow.ResumeLayout(False)
        CType(Me.TbNorthArrow.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateTab.ResumeLayout(False)
        CType(Me.CbRebuild.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUpdateAnnotateCrossings.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSurfaces.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbDefAngle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbKeyPlan.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbWeldBands.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbPLanView.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbPIband.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbUserBands.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbborder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbPipeBand.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbOwnership.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbEfeatures.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbnorth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbHyperlink.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbEnvironment.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbUpMatchlines.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.pageSheets.ResumeLayout(False)
        CType(Me.lstsheets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lstsheets_V, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageProfile.ResumeLayout(False)
        CType(Me.PanelControl11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl11.ResumeLayout(False)
        Me.XtraScrollableControl1.ResumeLayout(False)
        CType(Me.GroupControl15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl15.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProgenDB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl13.ResumeLayout(False)
        CType(Me.GroupControl14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl14.ResumeLayout(False)
        Me.GroupControl14.PerformLayout()
        CType(Me.TbOffset.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMaxElev.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMinElev.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbIncludecl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSmooth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl12.ResumeLayout(False)
        Me.GroupControl12.PerformLayout()
        CType(Me.CbElevationTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbfirstelevations.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbElevPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpShowElevationsOn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpShowElevationsOn.ResumeLayout(False)
        CType(Me.OpBoth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpRight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpLeft.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl11.ResumeLayout(False)
        Me.GroupControl11.PerformLayout()
        CType(Me.cbEQLinearStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbEQTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbEq.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Cbstationsoff.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbStaLocation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMlProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaTxtHt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaTxtAng.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbMLProftext.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaFont.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbstaoffset.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl10.ResumeLayout(False)
        Me.GroupControl10.PerformLayout()
        CType(Me.txtVertRangeMax.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVertRangeMin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbHorScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbVerScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbVSpace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbHSpace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbShowHorGrid.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMinorGridLn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageSurfaceDef.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        Me.PanelControl3.PerformLayout()
        CType(Me.chkDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPI.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMaterial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCrossing.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTicPlace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinDOCPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinNGPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinTOPPrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTOPTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbNGTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDOCTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbChainageTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTopOfPipe.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.meditDOC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkChainage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinChainagePrec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNaturalGround.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDepthOfCover.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbChainageSelection.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbNGSurface.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTOPSurface.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageEventFeatures.ResumeLayout(False)
        CType(Me.PanelControl10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl10.ResumeLayout(False)
        Me.XtraScrollableControl2.ResumeLayout(False)
        CType(Me.GroupControl28, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl28.ResumeLayout(False)
        CType(Me.GroupControl29, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl29.ResumeLayout(False)
        CType(Me.CbTextStyleDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl26, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl26.ResumeLayout(False)
        Me.GroupControl26.PerformLayout()
        CType(Me.GroupControl27, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl27.ResumeLayout(False)
        CType(Me.CbTextStyleBubble.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spBubbleGap.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpMaxChar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpBubbleradius.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl23.ResumeLayout(False)
        CType(Me.GroupControl25, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl25.ResumeLayout(False)
        Me.GroupControl25.PerformLayout()
        CType(Me.cbUOM.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbUOMSpace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpCol2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpCol2.ResumeLayout(False)
        CType(Me.tbColWidth2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboJust2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTitle2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpCol1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpCol1.ResumeLayout(False)
        CType(Me.tbColWidth1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboJust1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

End Class
