Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Me.SpArrowScale.Size = New System.Drawing.Size(117, 22)
        Me.SpArrowScale.TabIndex = 50
        Me.cbabove.Location = New System.Drawing.Point(79, 36)
        Me.cbabove.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbabove.Name = "cbabove"
        Me.cbabove.Properties.Caption = "Dimension Line Above"
        Me.cbabove.Size = New System.Drawing.Size(156, 20)
        Me.cbabove.TabIndex = 46
        Me.cbabove.ToolTip = "Default Material Category Dimension Drawn Above "
        Me.cbabove.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbabove.ToolTipTitle = "Dimension"
        '
        'cbincsep
        '
        Me.cbincsep.Location = New System.Drawing.Point(281, 36)
        Me.cbincsep.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbincsep.Name = "cbincsep"
        Me.cbincsep.Properties.Caption = "Draw Seperator"
        Me.cbincsep.Size = New System.Drawing.Size(131, 20)
        Me.cbincsep.TabIndex = 47
        '
        'LabelControl38
        '
        Me.LabelControl38.Location = New System.Drawing.Point(122, 272)
        Me.LabelControl38.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl38.Name = "LabelControl38"
        Me.LabelControl38.Size = New System.Drawing.Size(77, 16)
        Me.LabelControl38.TabIndex = 54
        Me.LabelControl38.Text = "Display Style:"
        '
        'LabelControl39
        '
        Me.LabelControl39.Location = New System.Drawing.Point(77, 232)
        Me.LabelControl39.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl39.Name = "LabelControl39"
        Me.LabelControl39.Size = New System.Drawing.Size(126, 16)
        Me.LabelControl39.TabIndex = 56
        Me.LabelControl39.Text = "Dimension Line Layer:"
        '
        'SpDistPrec
        '
        Me.SpDistPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpDistPrec.Location = New System.Drawing.Point(205, 187)
        Me.SpDistPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpDistPrec.Name = "SpDistPrec"
        Me.SpDistPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpDistPrec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpDistPrec.Size = New System.Drawing.Size(117, 22)
        Me.SpDistPrec.TabIndex = 51
        '
        'LabelControl40
        '
        Me.LabelControl40.Location = New System.Drawing.Point(93, 191)
        Me.LabelControl40.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl40.Name = "LabelControl40"
        Me.LabelControl40.Size = New System.Drawing.Size(108, 16)
        Me.LabelControl40.TabIndex = 55
        Me.LabelControl40.Text = "Distance Precision:"
        '
        'cbodimStyle
        '
        Me.cbodimStyle.Location = New System.Drawing.Point(205, 268)
        Me.cbodimStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbodimStyle.Name = "cbodimStyle"
        Me.cbodimStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbodimStyle.Properties.Items.AddRange(New Object() {"Bubble Above Length", "Length Above Bubble", "Bubble Above", "Bubble Below"})
        Me.cbodimStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbodimStyle.Size = New System.Drawing.Size(220, 22)
        Me.cbodimStyle.TabIndex = 52
        '
        'GroupControl17
        '
        Me.GroupControl17.Controls.Add(Me.GcMilePost)
        Me.GroupControl17.Controls.Add(Me.CbUseMp)
        Me.GroupControl17.Controls.Add(Me.GcDefaultCat)
        Me.GroupControl17.Controls.Add(Me.GroupControl18)
        Me.GroupControl17.Location = New System.Drawing.Point(0, 330)
        Me.GroupControl17.Name = "GroupControl17"
        Me.GroupControl17.Size = New System.Drawing.Size(702, 329)
        Me.GroupControl17.TabIndex = 0
        Me.GroupControl17.Text = "Stations Options"
        '
        'GcMilePost
        '
        Me.GcMilePost.Controls.Add(Me.tbUseMPSuffix)
        Me.GcMilePost.Controls.Add(Me.tbUseMPPrefix)
        Me.GcMilePost.Controls.Add(Me.LabelControl34)
        Me.GcMilePost.Controls.Add(Me.LabelControl35)
        Me.GcMilePost.Enabled = False
        Me.GcMilePost.Location = New System.Drawing.Point(8, 227)
        Me.GcMilePost.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GcMilePost.Name = "GcMilePost"
        Me.GcMilePost.Size = New System.Drawing.Size(679, 86)
        Me.GcMilePost.TabIndex = 37
        Me.GcMilePost.Text = "Post"
        '
        'tbUseMPSuffix
        '
        Me.tbUseMPSuffix.Location = New System.Drawing.Point(280, 44)
        Me.tbUseMPSuffix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbUseMPSuffix.Name = "tbUseMPSuffix"
        Me.tbUseMPSuffix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbUseMPSuffix.Size = New System.Drawing.Size(148, 22)
        Me.tbUseMPSuffix.TabIndex = 1
        '
        'tbUseMPPrefix
        '
        Me.tbUseMPPrefix.Location = New System.Drawing.Point(75, 44)
        Me.tbUseMPPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbUseMPPrefix.Name = "tbUseMPPrefix"
        Me.tbUseMPPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbUseMPPrefix.Size = New System.Drawing.Size(148, 22)
        Me.tbUseMPPrefix.TabIndex = 0
        '
        'LabelControl34
        '
        Me.LabelControl34.Location = New System.Drawing.Point(30, 48)
        Me.LabelControl34.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl34.Name = "LabelControl34"
        Me.LabelControl34.Size = New System.Drawing.Size(37, 16)
        Me.LabelControl34.TabIndex = 7
        Me.LabelControl34.Text = "Prefix:"
        '
        'LabelControl35
        '
        Me.LabelControl35.Location = New System.Drawing.Point(236, 53)
        Me.LabelControl35.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl35.Name = "LabelControl35"
        Me.LabelControl35.Size = New System.Drawing.Size(37, 16)
        Me.LabelControl35.TabIndex = 7
        Me.LabelControl35.Text = "Suffix:"
        '
        'CbUseMp
        '
        Me.CbUseMp.Location = New System.Drawing.Point(10, 202)
        Me.CbUseMp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUseMp.Name = "CbUseMp"
        Me.CbUseMp.Properties.Caption = "Use Post"
        Me.CbUseMp.Size = New System.Drawing.Size(429, 20)
        Me.CbUseMp.TabIndex = 38
        '
        'GcDefaultCat
        '
        Me.GcDefaultCat.Controls.Add(Me.TbVertGapOther)
        Me.GcDefaultCat.Controls.Add(Me.TbVertgap)
        Me.GcDefaultCat.Controls.Add(Me.LabelControl32)
        Me.GcDefaultCat.Controls.Add(Me.LabelControl33)
        Me.GcDefaultCat.Location = New System.Drawing.Point(8, 129)
        Me.GcDefaultCat.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GcDefaultCat.Name = "GcDefaultCat"
        Me.GcDefaultCat.Size = New System.Drawing.Size(679, 63)
        Me.GcDefaultCat.TabIndex = 2
        Me.GcDefaultCat.Text = "Default Category                                               Other Categories"
        '
        'TbVertGapOther
        '
        Me.TbVertGapOther.EditValue = New Decimal(New Integer() {1, 0, 0, 458752})
        Me.TbVertGapOther.Location = New System.Drawing.Point(364, 31)
        Me.TbVertGapOther.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbVertGapOther.Name = "TbVertGapOther"
        Me.TbVertGapOther.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbVertGapOther.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.TbVertGapOther.Properties.MaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.TbVertGapOther.Properties.MinValue = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.TbVertGapOther.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TbVertGapOther.Size = New System.Drawing.Size(106, 22)
        Me.TbVertGapOther.TabIndex = 1
        '
        'TbVertgap
        '
        Me.TbVertgap.EditValue = New Decimal(New Integer() {1, 0, 0, 458752})
        Me.TbVertgap.Location = New System.Drawing.Point(103, 31)
        Me.TbVertgap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbVertgap.Name = "TbVertgap"
        Me.TbVertgap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TbVertgap.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.TbVertgap.Properties.MaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.TbVertgap.Properties.MinValue = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.TbVertgap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TbVertgap.Size = New System.Drawing.Size(112, 22)
        Me.TbVertgap.TabIndex = 0
        '
        'LabelControl32
        '
        Me.LabelControl32.Location = New System.Drawing.Point(275, 34)
        Me.LabelControl32.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl32.Name = "LabelControl32"
        Me.LabelControl32.Size = New System.Drawing.Size(86, 16)
        Me.LabelControl32.TabIndex = 13
        Me.LabelControl32.Text = "Vertical Offset:"
        '
        'LabelControl33
        '
        Me.LabelControl33.Location = New System.Drawing.Point(15, 34)
        Me.LabelControl33.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl33.Name = "LabelControl33"
        Me.LabelControl33.Size = New System.Drawing.Size(86, 16)
        Me.LabelControl33.TabIndex = 13
        Me.LabelControl33.Text = "Vertical Offset:"
        '
        'GroupControl18
        '
        Me.GroupControl18.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.GroupControl18.Appearance.Options.UseBackColor = True
        Me.GroupControl18.Controls.Add(Me.GroupControl19)
        Me.GroupControl18.Controls.Add(Me.cbTGMatChangesOnly)
        Me.GroupControl18.Location = New System.Drawing.Point(8, 32)
        Me.GroupControl18.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl18.Name = "GroupControl18"
        Me.GroupControl18.Size = New System.Drawing.Size(679, 87)
        Me.GroupControl18.TabIndex = 1
        Me.GroupControl18.Text = "Station Font Settings"
        '
        'GroupControl19
        '
        Me.GroupControl19.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GroupControl19.Appearance.Options.UseBackColor = True
        Me.GroupControl19.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl19.Controls.Add(Me.btnRefreshTextStation)
        Me.GroupControl19.Controls.Add(Me.CmdTextStyleStation)
        Me.GroupControl19.Controls.Add(Me.CbTextStyleStation)
        Me.GroupControl19.Location = New System.Drawing.Point(16, 37)
        Me.GroupControl19.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl19.Name = "GroupControl19"
        Me.GroupControl19.Size = New System.Drawing.Size(347, 42)
        Me.GroupControl19.TabIndex = 44
        Me.GroupControl19.Text = "GroupControl19"
        '
        'btnRefreshTextStation
        '
        Me.btnRefreshTextStation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextStation.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextStation.Image = CType(resources.GetObject("btnRefreshTextStation.Image"), System.Drawing.Image)
        Me.btnRefreshTextStation.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextStation.Location = New System.Drawing.Point(308, 10)
        Me.btnRefreshTextStation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextStation.Name = "btnRefreshTextStation"
        Me.btnRefreshTextStation.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextStation.TabIndex = 2
        '
        'CmdTextStyleStation
        '
        Me.CmdTextStyleStation.Location = New System.Drawing.Point(14, 10)
        Me.CmdTextStyleStation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleStation.Name = "CmdTextStyleStation"
        Me.CmdTextStyleStation.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleStation.TabIndex = 0
        Me.CmdTextStyleStation.Text = "Text Style"
        '
        'CbTextStyleStation
        '
        Me.CbTextStyleStation.Location = New System.Drawing.Point(108, 10)
        Me.CbTextStyleStation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStyleStation.Name = "CbTextStyleStation"
        Me.CbTextStyleStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbTextStyleStation.Properties.NullText = "Select Text Style"
        Me.CbTextStyleStation.Properties.NullValuePrompt = "Select Text Style"
        Me.CbTextStyleStation.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbTextStyleStation.Size = New System.Drawing.Size(194, 22)
        Me.CbTextStyleStation.TabIndex = 1
        Me.CbTextStyleStation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbTextStyleStation.ToolTipTitle = "Match Line"
        '
        'cbTGMatChangesOnly
        '
        Me.cbTGMatChangesOnly.Location = New System.Drawing.Point(381, 48)
        Me.cbTGMatChangesOnly.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbTGMatChangesOnly.Name = "cbTGMatChangesOnly"
        Me.cbTGMatChangesOnly.Properties.Appearance.Options.UseTextOptions = True
        Me.cbTGMatChangesOnly.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.cbTGMatChangesOnly.Properties.Caption = "Material Changes Only"
        Me.cbTGMatChangesOnly.Size = New System.Drawing.Size(163, 20)
        Me.cbTGMatChangesOnly.TabIndex = 0
        '
        'pageStationing
        '
        Me.pageStationing.Controls.Add(Me.PanelControl9)
        Me.pageStationing.Name = "pageStationing"
        Me.pageStationing.PageEnabled = False
        Me.pageStationing.PageVisible = False
        Me.pageStationing.Size = New System.Drawing.Size(733, 698)
        Me.pageStationing.Text = "Stationing"
        '
        'PanelControl9
        '
        Me.PanelControl9.Controls.Add(Me.XtraScrollableControl3)
        Me.PanelControl9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl9.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl9.Name = "PanelControl9"
        Me.PanelControl9.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl9.TabIndex = 2
        '
        'XtraScrollableControl3
        '
        Me.XtraScrollableControl3.Controls.Add(Me.GroupControl33)
        Me.XtraScrollableControl3.Controls.Add(Me.GroupControl36)
        Me.XtraScrollableControl3.Controls.Add(Me.GroupControl34)
        Me.XtraScrollableControl3.Controls.Add(Me.GroupControl32)
        Me.XtraScrollableControl3.Controls.Add(Me.GroupControl30)
        Me.XtraScrollableControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl3.Location = New System.Drawing.Point(2, 2)
        Me.XtraScrollableControl3.Name = "XtraScrollableControl3"
        Me.XtraScrollableControl3.Size = New System.Drawing.Size(729, 694)
        Me.XtraScrollableControl3.TabIndex = 0
        '
        'GroupControl33
        '
        Me.GroupControl33.Controls.Add(Me.LabelControl54)
        Me.GroupControl33.Controls.Add(Me.CheckEdit5)
        Me.GroupControl33.Controls.Add(Me.SimpleButton2)
        Me.GroupControl33.Controls.Add(Me.CheckEdit6)
        Me.GroupControl33.Controls.Add(Me.CheckEdit7)
        Me.GroupControl33.Controls.Add(Me.CheckEdit8)
        Me.GroupControl33.Controls.Add(Me.CheckEdit9)
        Me.GroupControl33.Controls.Add(Me.CheckEdit10)
        Me.GroupControl33.Controls.Add(Me.CheckEdit11)
        Me.GroupControl33.Controls.Add(Me.LabelControl55)
        Me.GroupControl33.Controls.Add(Me.LabelControl56)
        Me.GroupControl33.Controls.Add(Me.LabelControl57)
        Me.GroupControl33.Controls.Add(Me.LabelControl58)
        Me.GroupControl33.Controls.Add(Me.LookUpEdit1)
        Me.GroupControl33.Controls.Add(Me.SpinEdit1)
        Me.GroupControl33.Controls.Add(Me.TextEdit1)
        Me.GroupControl33.Controls.Add(Me.TextEdit2)
        Me.GroupControl33.Controls.Add(Me.TextEdit3)
        Me.GroupControl33.Controls.Add(Me.SimpleButton3)
        Me.GroupControl33.Location = New System.Drawing.Point(3, 991)
        Me.GroupControl33.Name = "GroupControl33"
        Me.GroupControl33.Size = New System.Drawing.Size(699, 292)
        Me.GroupControl33.TabIndex = 2
        Me.GroupControl33.Text = "PI's"
        '
        'LabelControl54
        '
        Me.LabelControl54.Location = New System.Drawing.Point(51, 96)
        Me.LabelControl54.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl54.Name = "LabelControl54"
        Me.LabelControl54.Size = New System.Drawing.Size(51, 16)
        Me.LabelControl54.TabIndex = 59
        Me.LabelControl54.Text = "PI Layer:"
        '
        'CheckEdit5
        '
        Me.CheckEdit5.Location = New System.Drawing.Point(404, 197)
        Me.CheckEdit5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit5.Name = "CheckEdit5"
        Me.CheckEdit5.Properties.Caption = "Show Stations"
        Me.CheckEdit5.Size = New System.Drawing.Size(104, 20)
        Me.CheckEdit5.TabIndex = 52
        '
        'SimpleButton2
        '
        Me.SimpleButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SimpleButton2.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.SimpleButton2.Enabled = False
        Me.SimpleButton2.Image = CType(resources.GetObject("SimpleButton2.Image"), System.Drawing.Image)
        Me.SimpleButton2.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButton2.Location = New System.Drawing.Point(301, 48)
        Me.SimpleButton2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(27, 23)
        Me.SimpleButton2.TabIndex = 43
        Me.SimpleButton2.ToolTip = "Refresh Text Style"
        Me.SimpleButton2.Visible = False
        '
        'CheckEdit6
        '
        Me.CheckEdit6.Location = New System.Drawing.Point(404, 250)
        Me.CheckEdit6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit6.Name = "CheckEdit6"
        Me.CheckEdit6.Properties.Caption = "Draw Leaders"
        Me.CheckEdit6.Size = New System.Drawing.Size(104, 20)
        Me.CheckEdit6.TabIndex = 57
        Me.CheckEdit6.Visible = False
        '
        'CheckEdit7
        '
        Me.CheckEdit7.Location = New System.Drawing.Point(404, 168)
        Me.CheckEdit7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit7.Name = "CheckEdit7"
        Me.CheckEdit7.Properties.Caption = "Include Spaces"
        Me.CheckEdit7.Size = New System.Drawing.Size(115, 20)
        Me.CheckEdit7.TabIndex = 51
        '
        'CheckEdit8
        '
        Me.CheckEdit8.Enabled = False
        Me.CheckEdit8.Location = New System.Drawing.Point(404, 138)
        Me.CheckEdit8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit8.Name = "CheckEdit8"
        Me.CheckEdit8.Properties.Caption = "Drop Seconds"
        Me.CheckEdit8.Size = New System.Drawing.Size(104, 20)
        Me.CheckEdit8.TabIndex = 50
        '
        'CheckEdit9
        '
        Me.CheckEdit9.Location = New System.Drawing.Point(404, 108)
        Me.CheckEdit9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit9.Name = "CheckEdit9"
        Me.CheckEdit9.Properties.Caption = "Format DD.MMSS"
        Me.CheckEdit9.Size = New System.Drawing.Size(132, 20)
        Me.CheckEdit9.TabIndex = 49
        '
        'CheckEdit10
        '
        Me.CheckEdit10.Location = New System.Drawing.Point(404, 79)
        Me.CheckEdit10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit10.Name = "CheckEdit10"
        Me.CheckEdit10.Properties.Caption = "Include Deflection at PI"
        Me.CheckEdit10.Size = New System.Drawing.Size(170, 20)
        Me.CheckEdit10.TabIndex = 48
        '
        'CheckEdit11
        '
        Me.CheckEdit11.Location = New System.Drawing.Point(404, 49)
        Me.CheckEdit11.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit11.Name = "CheckEdit11"
        Me.CheckEdit11.Properties.Caption = "Underline PI's"
        Me.CheckEdit11.Size = New System.Drawing.Size(104, 20)
        Me.CheckEdit11.TabIndex = 47
        '
        'LabelControl55
        '
        Me.LabelControl55.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl55.Location = New System.Drawing.Point(426, 228)
        Me.LabelControl55.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl55.Name = "LabelControl55"
        Me.LabelControl55.Size = New System.Drawing.Size(100, 16)
        Me.LabelControl55.TabIndex = 53
        Me.LabelControl55.Text = "Station Precision:"
        '
        'LabelControl56
        '
        Me.LabelControl56.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl56.Location = New System.Drawing.Point(33, 202)
        Me.LabelControl56.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl56.Name = "LabelControl56"
        Me.LabelControl56.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl56.TabIndex = 54
        Me.LabelControl56.Text = "Right Suffix:"
        '
        'LabelControl57
        '
        Me.LabelControl57.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl57.Location = New System.Drawing.Point(40, 169)
        Me.LabelControl57.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl57.Name = "LabelControl57"
        Me.LabelControl57.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl57.TabIndex = 55
        Me.LabelControl57.Text = "Left Suffix:"
        '
        'LabelControl58
        '
        Me.LabelControl58.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl58.Location = New System.Drawing.Point(50, 136)
        Me.LabelControl58.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl58.Name = "LabelControl58"
        Me.LabelControl58.Size = New System.Drawing.Size(52, 16)
        Me.LabelControl58.TabIndex = 58
        Me.LabelControl58.Text = "PI Prefix:"
        '
        'LookUpEdit1
        '
        Me.LookUpEdit1.Enabled = False
        Me.LookUpEdit1.Location = New System.Drawing.Point(110, 48)
        Me.LookUpEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LookUpEdit1.Name = "LookUpEdit1"
        Me.LookUpEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit1.Properties.NullText = "Select Text Style"
        Me.LookUpEdit1.Properties.NullValuePrompt = "Select Text Style"
        Me.LookUpEdit1.Size = New System.Drawing.Size(184, 22)
        Me.LookUpEdit1.TabIndex = 42
        Me.LookUpEdit1.Visible = False
        '
        'SpinEdit1
        '
        Me.SpinEdit1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit1.Location = New System.Drawing.Point(530, 224)
        Me.SpinEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit1.Name = "SpinEdit1"
        Me.SpinEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit1.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinEdit1.Size = New System.Drawing.Size(57, 22)
        Me.SpinEdit1.TabIndex = 56
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(110, 197)
        Me.TextEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(184, 22)
        Me.TextEdit1.TabIndex = 46
        '
        'TextEdit2
        '
        Me.TextEdit2.Location = New System.Drawing.Point(110, 164)
        Me.TextEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextEdit2.Name = "TextEdit2"
        Me.TextEdit2.Size = New System.Drawing.Size(184, 22)
        Me.TextEdit2.TabIndex = 45
        '
        'TextEdit3
        '
        Me.TextEdit3.Location = New System.Drawing.Point(110, 131)
        Me.TextEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextEdit3.Name = "TextEdit3"
        Me.TextEdit3.Size = New System.Drawing.Size(184, 22)
        Me.TextEdit3.TabIndex = 44
        '
        'SimpleButton3
        '
        Me.SimpleButton3.Enabled = False
        Me.SimpleButton3.Location = New System.Drawing.Point(15, 48)
        Me.SimpleButton3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(87, 23)
        Me.SimpleButton3.TabIndex = 41
        Me.SimpleButton3.Text = "Text Style"
        Me.SimpleButton3.Visible = False
        '
        'GroupControl36
        '
        Me.GroupControl36.Controls.Add(Me.tbRSuffix)
        Me.GroupControl36.Controls.Add(Me.tbLSuffix)
        Me.GroupControl36.Controls.Add(Me.LabelControl59)
        Me.GroupControl36.Controls.Add(Me.LabelControl60)
        Me.GroupControl36.Controls.Add(Me.LabelControl61)
        Me.GroupControl36.Controls.Add(Me.tbOffPrec)
        Me.GroupControl36.Controls.Add(Me.cbOffset)
        Me.GroupControl36.Location = New System.Drawing.Point(3, 836)
        Me.GroupControl36.Name = "GroupControl36"
        Me.GroupControl36.Size = New System.Drawing.Size(699, 149)
        Me.GroupControl36.TabIndex = 4
        Me.GroupControl36.Text = "Offsets"
        '
        'tbRSuffix
        '
        Me.tbRSuffix.Location = New System.Drawing.Point(249, 110)
        Me.tbRSuffix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbRSuffix.Name = "tbRSuffix"
        Me.tbRSuffix.Size = New System.Drawing.Size(117, 22)
        Me.tbRSuffix.TabIndex = 10
        '
        'tbLSuffix
        '
        Me.tbLSuffix.Location = New System.Drawing.Point(249, 76)
        Me.tbLSuffix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbLSuffix.Name = "tbLSuffix"
        Me.tbLSuffix.Size = New System.Drawing.Size(117, 22)
        Me.tbLSuffix.TabIndex = 6
        '
        'LabelControl59
        '
        Me.LabelControl59.Location = New System.Drawing.Point(176, 114)
        Me.LabelControl59.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl59.Name = "LabelControl59"
        Me.LabelControl59.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl59.TabIndex = 7
        Me.LabelControl59.Text = "Right Suffix:"
        '
        'LabelControl60
        '
        Me.LabelControl60.Location = New System.Drawing.Point(184, 79)
        Me.LabelControl60.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl60.Name = "LabelControl60"
        Me.LabelControl60.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl60.TabIndex = 8
        Me.LabelControl60.Text = "Left Suffix:"
        '
        'LabelControl61
        '
        Me.LabelControl61.Location = New System.Drawing.Point(190, 45)
        Me.LabelControl61.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl61.Name = "LabelControl61"
        Me.LabelControl61.Size = New System.Drawing.Size(56, 16)
        Me.LabelControl61.TabIndex = 9
        Me.LabelControl61.Text = "Precision:"
        '
        'tbOffPrec
        '
        Me.tbOffPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbOffPrec.Location = New System.Drawing.Point(249, 41)
        Me.tbOffPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbOffPrec.Name = "tbOffPrec"
        Me.tbOffPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbOffPrec.Size = New System.Drawing.Size(117, 22)
        Me.tbOffPrec.TabIndex = 5
        '
        'cbOffset
        '
        Me.cbOffset.Location = New System.Drawing.Point(25, 43)
        Me.cbOffset.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbOffset.Name = "cbOffset"
        Me.cbOffset.Properties.Caption = "Include Offset"
        Me.cbOffset.Size = New System.Drawing.Size(128, 20)
        Me.cbOffset.TabIndex = 4
        '
        'GroupControl34
        '
        Me.GroupControl34.Controls.Add(Me.GroupControl35)
        Me.GroupControl34.Controls.Add(Me.CmdUseblock)
        Me.GroupControl34.Controls.Add(Me.CbUseBlock)
        Me.GroupControl34.Controls.Add(Me.TbStationBlock)
        Me.GroupControl34.Controls.Add(Me.LbOr)
        Me.GroupControl34.Location = New System.Drawing.Point(3, 647)
        Me.GroupControl34.Name = "GroupControl34"
        Me.GroupControl34.Size = New System.Drawing.Size(699, 183)
        Me.GroupControl34.TabIndex = 3
        Me.GroupControl34.Text = "Text Style"
        '
        'GroupControl35
        '
        Me.GroupControl35.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl35.Controls.Add(Me.btnRefresh)
        Me.GroupControl35.Controls.Add(Me.LookUpEdit2)
        Me.GroupControl35.Controls.Add(Me.SimpleButton4)
        Me.GroupControl35.Location = New System.Drawing.Point(44, 50)
        Me.GroupControl35.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl35.Name = "GroupControl35"
        Me.GroupControl35.Size = New System.Drawing.Size(489, 56)
        Me.GroupControl35.TabIndex = 6
        Me.GroupControl35.Text = "GroupControl35"
        '
        'btnRefresh
        '
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefresh.Location = New System.Drawing.Point(437, 15)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(27, 23)
        Me.btnRefresh.TabIndex = 2
        Me.btnRefresh.ToolTip = "Refresh Text Style"
        '
        'LookUpEdit2
        '
        Me.LookUpEdit2.Location = New System.Drawing.Point(106, 15)
        Me.LookUpEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LookUpEdit2.Name = "LookUpEdit2"
        Me.LookUpEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit2.Properties.NullText = "Select Text Style"
        Me.LookUpEdit2.Properties.NullValuePrompt = "Select Text Style"
        Me.LookUpEdit2.Properties.NullValuePromptShowForEmptyValue = True
        Me.LookUpEdit2.Size = New System.Drawing.Size(324, 22)
        Me.LookUpEdit2.TabIndex = 1
        Me.LookUpEdit2.ToolTip = "Select the Border for Sheet Execution."
        Me.LookUpEdit2.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.LookUpEdit2.ToolTipTitle = "Border"
        '
        'SimpleButton4
        '
        Me.SimpleButton4.Location = New System.Drawing.Point(11, 15)
        Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(87, 23)
        Me.SimpleButton4.TabIndex = 0
        Me.SimpleButton4.Text = "Text Style"
        '
        'CmdUseblock
        '
        Me.CmdUseblock.Location = New System.Drawing.Point(44, 131)
        Me.CmdUseblock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdUseblock.Name = "CmdUseblock"
        Me.CmdUseblock.Size = New System.Drawing.Size(87, 23)
        Me.CmdUseblock.TabIndex = 9
        Me.CmdUseblock.Text = "Use Block"
        Me.CmdUseblock.ToolTip = "Choose the AutoCAD block with Attributes to Insert in place of Stationing text."
        Me.CmdUseblock.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CmdUseblock.ToolTipTitle = "Station Block"
        '
        'CbUseBlock
        '
        Me.CbUseBlock.Location = New System.Drawing.Point(23, 133)
        Me.CbUseBlock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUseBlock.Name = "CbUseBlock"
        Me.CbUseBlock.Properties.Caption = ""
        Me.CbUseBlock.Size = New System.Drawing.Size(23, 19)
        Me.CbUseBlock.TabIndex = 8
        '
        'TbStationBlock
        '
        Me.TbStationBlock.Location = New System.Drawing.Point(139, 131)
        Me.TbStationBlock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbStationBlock.Name = "TbStationBlock"
        Me.TbStationBlock.Size = New System.Drawing.Size(394, 22)
        Me.TbStationBlock.TabIndex = 10
        Me.TbStationBlock.ToolTip = "Path to the AutoCAD block inserted for the Station Text."
        Me.TbStationBlock.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbStationBlock.ToolTipTitle = "Station Block"
        '
        'LbOr
        '
        Me.LbOr.Location = New System.Drawing.Point(249, 90)
        Me.LbOr.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbOr.Name = "LbOr"
        Me.LbOr.Size = New System.Drawing.Size(18, 16)
        Me.LbOr.TabIndex = 7
        Me.LbOr.Text = "OR"
        '
        'GroupControl32
        '
        Me.GroupControl32.Controls.Add(Me.CmdStationFilters)
        Me.GroupControl32.Controls.Add(Me.SpMaxLeft)
        Me.GroupControl32.Controls.Add(Me.LabelControl53)
        Me.GroupControl32.Controls.Add(Me.LbMaxoff)
        Me.GroupControl32.Controls.Add(Me.SpMaxright)
        Me.GroupControl32.Location = New System.Drawing.Point(2, 534)
        Me.GroupControl32.Name = "GroupControl32"
        Me.GroupControl32.Size = New System.Drawing.Size(700, 107)
        Me.GroupControl32.TabIndex = 1
        Me.GroupControl32.Text = "Filters"
        '
        'CmdStationFilters
        '
        Me.CmdStationFilters.Location = New System.Drawing.Point(316, 70)
        Me.CmdStationFilters.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdStationFilters.Name = "CmdStationFilters"
        Me.CmdStationFilters.Size = New System.Drawing.Size(118, 23)
        Me.CmdStationFilters.TabIndex = 7
        Me.CmdStationFilters.Text = "Filters"
        '
        'SpMaxLeft
        '
        Me.SpMaxLeft.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpMaxLeft.Location = New System.Drawing.Point(40, 70)
        Me.SpMaxLeft.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpMaxLeft.Name = "SpMaxLeft"
        Me.SpMaxLeft.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpMaxLeft.Size = New System.Drawing.Size(97, 22)
        Me.SpMaxLeft.TabIndex = 3
        '
        'LabelControl53
        '
        Me.LabelControl53.Location = New System.Drawing.Point(154, 46)
        Me.LabelControl53.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl53.Name = "LabelControl53"
        Me.LabelControl53.Size = New System.Drawing.Size(99, 16)
        Me.LabelControl53.TabIndex = 4
        Me.LabelControl53.Text = "Max Right Offset:"
        '
        'LbMaxoff
        '
        Me.LbMaxoff.Location = New System.Drawing.Point(40, 46)
        Me.LbMaxoff.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LbMaxoff.Name = "LbMaxoff"
        Me.LbMaxoff.Size = New System.Drawing.Size(91, 16)
        Me.LbMaxoff.TabIndex = 5
        Me.LbMaxoff.Text = "Max Left Offset:"
        '
        'SpMaxright
        '
        Me.SpMaxright.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpMaxright.Location = New System.Drawing.Point(154, 70)
        Me.SpMaxright.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpMaxright.Name = "SpMaxright"
        Me.SpMaxright.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpMaxright.Size = New System.Drawing.Size(97, 22)
        Me.SpMaxright.TabIndex = 6
        '
        'GroupControl30
        '
        Me.GroupControl30.Controls.Add(Me.CbCodes)
        Me.GroupControl30.Controls.Add(Me.CbAlignProf)
        Me.GroupControl30.Controls.Add(Me.LabelControl50)
        Me.GroupControl30.Controls.Add(Me.cbStaFormat)
        Me.GroupControl30.Controls.Add(Me.CbHideBegEnd)
        Me.GroupControl30.Controls.Add(Me.CbPI)
        Me.GroupControl30.Controls.Add(Me.GroupControl31)
        Me.GroupControl30.Controls.Add(Me.GrpMoveStationBand)
        Me.GroupControl30.Controls.Add(Me.CbSymbols)
        Me.GroupControl30.Controls.Add(Me.CheckEdit3)
        Me.GroupControl30.Controls.Add(Me.CheckEdit4)
        Me.GroupControl30.Controls.Add(Me.CbComma)
        Me.GroupControl30.Controls.Add(Me.CbUpper)
        Me.GroupControl30.Controls.Add(Me.TbDescPrefix)
        Me.GroupControl30.Controls.Add(Me.TbPrefix)
        Me.GroupControl30.Controls.Add(Me.LbDescPrefix)
        Me.GroupControl30.Controls.Add(Me.LbStaSpace)
        Me.GroupControl30.Controls.Add(Me.LabelControl52)
        Me.GroupControl30.Controls.Add(Me.LbDecPrec)
        Me.GroupControl30.Controls.Add(Me.SpSpacesAfter)
        Me.GroupControl30.Controls.Add(Me.StaPrec)
        Me.GroupControl30.Location = New System.Drawing.Point(3, 3)
        Me.GroupControl30.Name = "GroupControl30"
        Me.GroupControl30.Size = New System.Drawing.Size(699, 525)
        Me.GroupControl30.TabIndex = 0
        Me.GroupControl30.Text = "Format"
        '
        'CbCodes
        '
        Me.CbCodes.Location = New System.Drawing.Point(373, 204)
        Me.CbCodes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbCodes.Name = "CbCodes"
        Me.CbCodes.Properties.Caption = "Codes"
        Me.CbCodes.Size = New System.Drawing.Size(153, 20)
        Me.CbCodes.TabIndex = 52
        Me.CbCodes.ToolTip = "Show codes only"
        Me.CbCodes.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbCodes.ToolTipTitle = "Stationing"
        '
        'CbAlignProf
        '
        Me.CbAlignProf.Location = New System.Drawing.Point(373, 63)
        Me.CbAlignProf.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbAlignProf.Name = "CbAlignProf"
        Me.CbAlignProf.Properties.Caption = "Align to Profile"
        Me.CbAlignProf.Size = New System.Drawing.Size(153, 20)
        Me.CbAlignProf.TabIndex = 41
        Me.CbAlignProf.ToolTip = "Force All Station Descriptions to Upper Case on Output to the Sheet. The Source d" &
    "ata is not changed."
        Me.CbAlignProf.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbAlignProf.ToolTipTitle = "Stationing"
        '
        'LabelControl50
        '
        Me.LabelControl50.Location = New System.Drawing.Point(57, 36)
        Me.LabelControl50.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl50.Name = "LabelControl50"
        Me.LabelControl50.Size = New System.Drawing.Size(90, 16)
        Me.LabelControl50.TabIndex = 51
        Me.LabelControl50.Text = "Station Format:"
        '
        'cbStaFormat
        '
        Me.cbStaFormat.EditValue = ""
        Me.cbStaFormat.Location = New System.Drawing.Point(151, 33)
        Me.cbStaFormat.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbStaFormat.Name = "cbStaFormat"
        Me.cbStaFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbStaFormat.Properties.Items.AddRange(New Object() {"PREFIX STATION DESC OFFSET SUFFIX", "STATION PREFIX DESC OFFSET SUFFIX", "PREFIX STATION DESC SUFFIX OFFSET", "STATION PREFIX DESC SUFFIX OFFSET", "STATION PREFIX SUFFIX OFFSET DESC", "PREFIX STATION DESC OFFSET SUFFIX POINT", "PREFIX DESC OFFSET SUFFIX", "PREFIX DESC SUFFIX OFFSET", "PREFIX SUFFIX OFFSET DESC", "PREFIX DESC OFFSET SUFFIX POINT"})
        Me.cbStaFormat.Size = New System.Drawing.Size(271, 22)
        Me.cbStaFormat.TabIndex = 32
        '
        'CbHideBegEnd
        '
        Me.CbHideBegEnd.Location = New System.Drawing.Point(373, 176)
        Me.CbHideBegEnd.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbHideBegEnd.Name = "CbHideBegEnd"
        Me.CbHideBegEnd.Properties.Caption = "Hide Begin/End Station"
        Me.CbHideBegEnd.Size = New System.Drawing.Size(153, 20)
        Me.CbHideBegEnd.TabIndex = 46
        '
        'CbPI
        '
        Me.CbPI.Location = New System.Drawing.Point(62, 365)
        Me.CbPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPI.Name = "CbPI"
        Me.CbPI.Properties.Caption = "Include PI Description in Station Band"
        Me.CbPI.Size = New System.Drawing.Size(250, 20)
        Me.CbPI.TabIndex = 49
        '
        'GroupControl31
        '
        Me.GroupControl31.Controls.Add(Me.SimpleButton1)
        Me.GroupControl31.Controls.Add(Me.CheckEdit1)
        Me.GroupControl31.Controls.Add(Me.CheckEdit2)
    End Sub

End Class
