Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        CType(Me.CbTextStyleDesc.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "Select Text Style"
        CType(Me.CbTextStyleDesc.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Select Text Style"
        CType(Me.CbTextStyleDesc.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.CbTextStyleDesc.Size = New System.Drawing.Size(253, 22)
        Me.CbTextStyleDesc.TabIndex = 1
        Me.CbTextStyleDesc.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.CbTextStyleDesc.ToolTipTitle = "Match Line"
        Me.GroupControl26.Controls.Add(Me.GroupControl27)
        Me.GroupControl26.Controls.Add(Me.LabelControl47)
        Me.GroupControl26.Controls.Add(Me.LabelControl48)
        Me.GroupControl26.Controls.Add(Me.LabelControl49)
        Me.GroupControl26.Controls.Add(Me.spBubbleGap)
        Me.GroupControl26.Controls.Add(Me.SpMaxChar)
        Me.GroupControl26.Controls.Add(Me.SpBubbleradius)
        Me.GroupControl26.Location = New System.Drawing.Point(1, 1578)
        Me.GroupControl26.Name = "GroupControl26"
        Me.GroupControl26.Size = New System.Drawing.Size(701, 156)
        Me.GroupControl26.TabIndex = 3
        Me.GroupControl26.Text = "Bubble Adjustment"
        '
        'GroupControl27
        '
        Me.GroupControl27.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl27.Controls.Add(Me.btnRefreshTextBubble)
        Me.GroupControl27.Controls.Add(Me.CmdTextStyleBubble)
        Me.GroupControl27.Controls.Add(Me.CbTextStyleBubble)
        Me.GroupControl27.Location = New System.Drawing.Point(42, 101)
        Me.GroupControl27.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl27.Name = "GroupControl27"
        Me.GroupControl27.Size = New System.Drawing.Size(431, 39)
        Me.GroupControl27.TabIndex = 52
        Me.GroupControl27.Text = "GroupControl27"
        '
        'btnRefreshTextBubble
        '
        Me.btnRefreshTextBubble.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextBubble.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextBubble.Image = CType(resources.GetObject("btnRefreshTextBubble.Image"), System.Drawing.Image)
        Me.btnRefreshTextBubble.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextBubble.Location = New System.Drawing.Point(369, 10)
        Me.btnRefreshTextBubble.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextBubble.Name = "btnRefreshTextBubble"
        Me.btnRefreshTextBubble.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextBubble.TabIndex = 2
        '
        'CmdTextStyleBubble
        '
        Me.CmdTextStyleBubble.Location = New System.Drawing.Point(16, 10)
        Me.CmdTextStyleBubble.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleBubble.Name = "CmdTextStyleBubble"
        Me.CmdTextStyleBubble.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleBubble.TabIndex = 0
        Me.CmdTextStyleBubble.Text = "Text Style"
        '
        'CbTextStyleBubble
        '
        Me.CbTextStyleBubble.Location = New System.Drawing.Point(108, 10)
        Me.CbTextStyleBubble.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStyleBubble.Name = "CbTextStyleBubble"
        Me.CbTextStyleBubble.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        CType(Me.CbTextStyleBubble.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "Select Text Style"
        CType(Me.CbTextStyleBubble.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Select Text Style"
        CType(Me.CbTextStyleBubble.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.CbTextStyleBubble.Size = New System.Drawing.Size(253, 22)
        Me.CbTextStyleBubble.TabIndex = 1
        Me.CbTextStyleBubble.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.CbTextStyleBubble.ToolTipTitle = "Match Line"
        '
        'LabelControl47
        '
        Me.LabelControl47.Location = New System.Drawing.Point(188, 39)
        Me.LabelControl47.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl47.Name = "LabelControl47"
        Me.LabelControl47.Size = New System.Drawing.Size(140, 16)
        Me.LabelControl47.TabIndex = 48
        Me.LabelControl47.Text = "Max Char before Ellipse:"
        '
        'LabelControl48
        '
        Me.LabelControl48.Location = New System.Drawing.Point(350, 38)
        Me.LabelControl48.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl48.Name = "LabelControl48"
        Me.LabelControl48.Size = New System.Drawing.Size(153, 16)
        Me.LabelControl48.TabIndex = 49
        Me.LabelControl48.Text = "Bubble Vertical Placement:"
        Me.LabelControl48.ToolTip = "Amount to move Bubble Placement"
        Me.LabelControl48.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.LabelControl48.ToolTipTitle = "Bubble"
        '
        'LabelControl49
        '
        Me.LabelControl49.Location = New System.Drawing.Point(42, 38)
        Me.LabelControl49.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl49.Name = "LabelControl49"
        Me.LabelControl49.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl49.TabIndex = 50
        Me.LabelControl49.Text = "Bubble Radius:"
        '
        'spBubbleGap
        '
        Me.spBubbleGap.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spBubbleGap.Location = New System.Drawing.Point(350, 61)
        Me.spBubbleGap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.spBubbleGap.Name = "spBubbleGap"
        Me.spBubbleGap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spBubbleGap.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.spBubbleGap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spBubbleGap.Size = New System.Drawing.Size(117, 22)
        Me.spBubbleGap.TabIndex = 51
        Me.spBubbleGap.ToolTip = "Maximum Characters before Round Bubble becomes Ellipse"
        Me.spBubbleGap.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.spBubbleGap.ToolTipTitle = "Bubble"
        '
        'SpMaxChar
        '
        Me.SpMaxChar.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpMaxChar.Location = New System.Drawing.Point(188, 59)
        Me.SpMaxChar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpMaxChar.Name = "SpMaxChar"
        Me.SpMaxChar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpMaxChar.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.SpMaxChar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpMaxChar.Size = New System.Drawing.Size(117, 22)
        Me.SpMaxChar.TabIndex = 47
        Me.SpMaxChar.ToolTip = "Maximum Characters before Round Bubble becomes Ellipse"
        Me.SpMaxChar.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.SpMaxChar.ToolTipTitle = "Bubble"
        '
        'SpBubbleradius
        '
        Me.SpBubbleradius.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpBubbleradius.Location = New System.Drawing.Point(42, 60)
        Me.SpBubbleradius.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpBubbleradius.Name = "SpBubbleradius"
        Me.SpBubbleradius.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpBubbleradius.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.SpBubbleradius.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpBubbleradius.Size = New System.Drawing.Size(117, 22)
        Me.SpBubbleradius.TabIndex = 46
        Me.SpBubbleradius.ToolTip = "Radius of Bubble, Should be Larger than Text Height"
        Me.SpBubbleradius.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.SpBubbleradius.ToolTipTitle = "Bubble"
        '
        'GroupControl23
        '
        Me.GroupControl23.Controls.Add(Me.GroupControl25)
        Me.GroupControl23.Controls.Add(Me.grpBomOptions)
        Me.GroupControl23.Location = New System.Drawing.Point(0, 1023)
        Me.GroupControl23.Name = "GroupControl23"
        Me.GroupControl23.Size = New System.Drawing.Size(702, 549)
        Me.GroupControl23.TabIndex = 2
        Me.GroupControl23.Text = "BOM"
        '
        'GroupControl25
        '
        Me.GroupControl25.Controls.Add(Me.btnSetBOMOrder)
        Me.GroupControl25.Controls.Add(Me.cbUOM)
        Me.GroupControl25.Controls.Add(Me.cbUOMSpace)
        Me.GroupControl25.Controls.Add(Me.GrpCol2)
        Me.GroupControl25.Controls.Add(Me.GrpCol1)
        Me.GroupControl25.Controls.Add(Me.GrpCol3)
        Me.GroupControl25.Controls.Add(Me.SpNumcols)
        Me.GroupControl25.Controls.Add(Me.LabelControl42)
        Me.GroupControl25.Controls.Add(Me.LabelControl43)
        Me.GroupControl25.Controls.Add(Me.LabelControl45)
        Me.GroupControl25.Controls.Add(Me.LabelControl46)
        Me.GroupControl25.Location = New System.Drawing.Point(10, 184)
        Me.GroupControl25.Name = "GroupControl25"
        Me.GroupControl25.Size = New System.Drawing.Size(677, 346)
        Me.GroupControl25.TabIndex = 2
        Me.GroupControl25.Text = "BOM Columns"
        '
        'btnSetBOMOrder
        '
        Me.btnSetBOMOrder.Location = New System.Drawing.Point(549, 95)
        Me.btnSetBOMOrder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSetBOMOrder.Name = "btnSetBOMOrder"
        Me.btnSetBOMOrder.Size = New System.Drawing.Size(117, 23)
        Me.btnSetBOMOrder.TabIndex = 47
        Me.btnSetBOMOrder.Text = "Set BOM Order"
        '
        'cbUOM
        '
        Me.cbUOM.Location = New System.Drawing.Point(73, 293)
        Me.cbUOM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbUOM.Name = "cbUOM"
        Me.cbUOM.Properties.Caption = "Inclue UOM"
        Me.cbUOM.Size = New System.Drawing.Size(142, 20)
        Me.cbUOM.TabIndex = 10
        '
        'cbUOMSpace
        '
        Me.cbUOMSpace.Enabled = False
        Me.cbUOMSpace.Location = New System.Drawing.Point(104, 318)
        Me.cbUOMSpace.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbUOMSpace.Name = "cbUOMSpace"
        Me.cbUOMSpace.Properties.Caption = "Space Before UOM"
        Me.cbUOMSpace.Size = New System.Drawing.Size(142, 20)
        Me.cbUOMSpace.TabIndex = 11
        '
        'GrpCol2
        '
        Me.GrpCol2.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol2.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol2.Controls.Add(Me.tbColWidth2)
        Me.GrpCol2.Controls.Add(Me.cboJust2)
        Me.GrpCol2.Controls.Add(Me.cboTitle2)
        Me.GrpCol2.Location = New System.Drawing.Point(227, 95)
        Me.GrpCol2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol2.Name = "GrpCol2"
        Me.GrpCol2.Size = New System.Drawing.Size(153, 184)
        Me.GrpCol2.TabIndex = 8
        Me.GrpCol2.Text = "Column 2"
        '
        'tbColWidth2
        '
        Me.tbColWidth2.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbColWidth2.Location = New System.Drawing.Point(15, 88)
        Me.tbColWidth2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth2.Name = "tbColWidth2"
        Me.tbColWidth2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject7, "", Nothing, Nothing, True)})
        Me.tbColWidth2.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.tbColWidth2.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth2.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbColWidth2.Size = New System.Drawing.Size(118, 22)
        Me.tbColWidth2.TabIndex = 1
        '
        'cboJust2
        '
        Me.cboJust2.EditValue = ""
        Me.cboJust2.Location = New System.Drawing.Point(15, 128)
        Me.cboJust2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust2.Name = "cboJust2"
        Me.cboJust2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust2.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter", "    "})
        CType(Me.cboJust2.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "MiddleCenter"
        CType(Me.cboJust2.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Column Justification"
        CType(Me.cboJust2.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboJust2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboJust2.Size = New System.Drawing.Size(118, 22)
        Me.cboJust2.TabIndex = 0
        '
        'cboTitle2
        '
        Me.cboTitle2.Location = New System.Drawing.Point(15, 47)
        Me.cboTitle2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle2.Name = "cboTitle2"
        Me.cboTitle2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle2.Properties.Items.AddRange(New Object() {"ITEM", "DESCRIPTION", "QTY"})
        CType(Me.cboTitle2.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "<Blank>"
        CType(Me.cboTitle2.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Data Display"
        CType(Me.cboTitle2.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboTitle2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTitle2.Size = New System.Drawing.Size(118, 22)
        Me.cboTitle2.TabIndex = 0
        '
        'GrpCol1
        '
        Me.GrpCol1.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol1.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol1.Controls.Add(Me.tbColWidth1)
        Me.GrpCol1.Controls.Add(Me.cboJust1)
        Me.GrpCol1.Controls.Add(Me.cboTitle1)
        Me.GrpCol1.Location = New System.Drawing.Point(73, 95)
        Me.GrpCol1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol1.Name = "GrpCol1"
        Me.GrpCol1.Size = New System.Drawing.Size(153, 184)
        Me.GrpCol1.TabIndex = 7
        Me.GrpCol1.Text = "Column 1"
        '
        'tbColWidth1
        '
        Me.tbColWidth1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbColWidth1.Location = New System.Drawing.Point(15, 88)
        Me.tbColWidth1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth1.Name = "tbColWidth1"
        Me.tbColWidth1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.tbColWidth1.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.tbColWidth1.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth1.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbColWidth1.Size = New System.Drawing.Size(118, 22)
        Me.tbColWidth1.TabIndex = 1
        '
        'cboJust1
        '
        Me.cboJust1.EditValue = ""
        Me.cboJust1.Location = New System.Drawing.Point(15, 128)
        Me.cboJust1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust1.Name = "cboJust1"
        Me.cboJust1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust1.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter", "    "})
        CType(Me.cboJust1.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "MiddleCenter"
        CType(Me.cboJust1.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Column Justification"
        CType(Me.cboJust1.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboJust1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboJust1.Size = New System.Drawing.Size(118, 22)
        Me.cboJust1.TabIndex = 0
        '
        'cboTitle1
        '
        Me.cboTitle1.Location = New System.Drawing.Point(15, 47)
        Me.cboTitle1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle1.Name = "cboTitle1"
        Me.cboTitle1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle1.Properties.Items.AddRange(New Object() {"ITEM", "DESCRIPTION", "QTY"})
        CType(Me.cboTitle1.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "<Blank>"
        CType(Me.cboTitle1.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Data Display"
        CType(Me.cboTitle1.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboTitle1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTitle1.Size = New System.Drawing.Size(118, 22)
        Me.cboTitle1.TabIndex = 0
        '
        'GrpCol3
        '
        Me.GrpCol3.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol3.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol3.Controls.Add(Me.tbColWidth3)
        Me.GrpCol3.Controls.Add(Me.cboJust3)
        Me.GrpCol3.Controls.Add(Me.cboTitle3)
        Me.GrpCol3.Location = New System.Drawing.Point(381, 95)
        Me.GrpCol3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol3.Name = "GrpCol3"
        Me.GrpCol3.Size = New System.Drawing.Size(153, 184)
        Me.GrpCol3.TabIndex = 9
        Me.GrpCol3.Text = "Column 3"
        '
        'tbColWidth3
        '
        Me.tbColWidth3.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbColWidth3.Location = New System.Drawing.Point(15, 88)
        Me.tbColWidth3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth3.Name = "tbColWidth3"
        Me.tbColWidth3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject3, "", Nothing, Nothing, True)})
        Me.tbColWidth3.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.tbColWidth3.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth3.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbColWidth3.Size = New System.Drawing.Size(118, 22)
        Me.tbColWidth3.TabIndex = 1
        '
        'cboJust3
        '
        Me.cboJust3.EditValue = ""
        Me.cboJust3.Location = New System.Drawing.Point(15, 128)
        Me.cboJust3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust3.Name = "cboJust3"
        Me.cboJust3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust3.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter", "    "})
        CType(Me.cboJust3.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "MiddleCenter"
        CType(Me.cboJust3.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Column Justification"
        CType(Me.cboJust3.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboJust3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboJust3.Size = New System.Drawing.Size(118, 22)
        Me.cboJust3.TabIndex = 0
        '
        'cboTitle3
        '
        Me.cboTitle3.Location = New System.Drawing.Point(15, 47)
        Me.cboTitle3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle3.Name = "cboTitle3"
        Me.cboTitle3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle3.Properties.Items.AddRange(New Object() {"ITEM", "DESCRIPTION", "QTY"})
        CType(Me.cboTitle3.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "<Blank>"
        CType(Me.cboTitle3.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Data Display"
        CType(Me.cboTitle3.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.cboTitle3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTitle3.Size = New System.Drawing.Size(118, 22)
        Me.cboTitle3.TabIndex = 0
        '
        'SpNumcols
        '
        Me.SpNumcols.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpNumcols.Location = New System.Drawing.Point(13, 63)
        Me.SpNumcols.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpNumcols.Name = "SpNumcols"
        Me.SpNumcols.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        CType(Me.SpNumcols.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SpNumcols.Properties.IsFloatValue = False
        CType(Me.SpNumcols.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).Mask.EditMask = "N00"
        Me.SpNumcols.Properties.MaxValue = New Decimal(New Integer() {3, 0, 0, 0})
        CType(Me.SpNumcols.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "3"
        CType(Me.SpNumcols.Properties, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.SpNumcols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpNumcols.Size = New System.Drawing.Size(51, 22)
        Me.SpNumcols.TabIndex = 2
        Me.SpNumcols.ToolTip = "Number of Columns in the Bill Of Materials Table"
        Me.SpNumcols.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.SpNumcols.ToolTipTitle = "BOM columns"
        '
        'LabelControl42
        '
        Me.LabelControl42.Location = New System.Drawing.Point(7, 226)
        Me.LabelControl42.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl42.Name = "LabelControl42"
        Me.LabelControl42.Size = New System.Drawing.Size(64, 16)
        Me.LabelControl42.TabIndex = 3
        Me.LabelControl42.Text = "Justication:"
        '
        'LabelControl43
        '
        Me.LabelControl43.Location = New System.Drawing.Point(33, 187)
        Me.LabelControl43.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl43.Name = "LabelControl43"
        Me.LabelControl43.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl43.TabIndex = 4
        Me.LabelControl43.Text = "Width:"
        '
        'LabelControl45
        '
        Me.LabelControl45.Location = New System.Drawing.Point(14, 39)
        Me.LabelControl45.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl45.Name = "LabelControl45"
        Me.LabelControl45.Size = New System.Drawing.Size(118, 16)
        Me.LabelControl45.TabIndex = 5
        Me.LabelControl45.Text = "Number of Columns:"
        '
        'LabelControl46
        '
        Me.LabelControl46.Location = New System.Drawing.Point(33, 145)
        Me.LabelControl46.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl46.Name = "LabelControl46"
        Me.LabelControl46.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl46.TabIndex = 6
        Me.LabelControl46.Text = "Name:"
        '
        'grpBomOptions
        '
        Me.grpBomOptions.Controls.Add(Me.SpRowHeight)
        Me.grpBomOptions.Controls.Add(Me.LabelControl44)
        Me.grpBomOptions.Controls.Add(Me.GroupControl24)
        Me.grpBomOptions.Controls.Add(Me.cbtitles)
        Me.grpBomOptions.Controls.Add(Me.cblines)
        Me.grpBomOptions.Controls.Add(Me.LabelControl41)
        Me.grpBomOptions.Location = New System.Drawing.Point(10, 29)
        Me.grpBomOptions.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.grpBomOptions.Name = "grpBomOptions"
        Me.grpBomOptions.Size = New System.Drawing.Size(677, 148)
        Me.grpBomOptions.TabIndex = 1
        Me.grpBomOptions.Text = "Options:"
        '
        'SpRowHeight
        '
        Me.SpRowHeight.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpRowHeight.Location = New System.Drawing.Point(179, 115)
        Me.SpRowHeight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpRowHeight.Name = "SpRowHeight"
        Me.SpRowHeight.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpRowHeight.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.SpRowHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpRowHeight.Size = New System.Drawing.Size(117, 22)
        Me.SpRowHeight.TabIndex = 47
        '
        'LabelControl44
        '
        Me.LabelControl44.Location = New System.Drawing.Point(107, 120)
        Me.LabelControl44.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl44.Name = "LabelControl44"
        Me.LabelControl44.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl44.TabIndex = 51
        Me.LabelControl44.Text = "Row Height:"
        '
        'GroupControl24
        '
        Me.GroupControl24.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl24.Controls.Add(Me.btnRefreshTextBOM)
        Me.GroupControl24.Controls.Add(Me.CmdTextStyleBOM)
        Me.GroupControl24.Controls.Add(Me.CbTextStyleBOM)
        Me.GroupControl24.Location = New System.Drawing.Point(103, 30)
        Me.GroupControl24.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl24.Name = "GroupControl24"
        Me.GroupControl24.Size = New System.Drawing.Size(411, 42)
        Me.GroupControl24.TabIndex = 45
        Me.GroupControl24.Text = "GroupControl24"
        '
        'btnRefreshTextBOM
        '
        Me.btnRefreshTextBOM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextBOM.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextBOM.Image = CType(resources.GetObject("btnRefreshTextBOM.Image"), System.Drawing.Image)
        Me.btnRefreshTextBOM.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextBOM.Location = New System.Drawing.Point(369, 10)
        Me.btnRefreshTextBOM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextBOM.Name = "btnRefreshTextBOM"
        Me.btnRefreshTextBOM.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextBOM.TabIndex = 22
        '
        'CmdTextStyleBOM
        '
        Me.CmdTextStyleBOM.Location = New System.Drawing.Point(14, 10)
        Me.CmdTextStyleBOM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleBOM.Name = "CmdTextStyleBOM"
        Me.CmdTextStyleBOM.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleBOM.TabIndex = 0
        Me.CmdTextStyleBOM.Text = "Text Style"
        '
        'CbTextStyleBOM
        '
        Me.CbTextStyleBOM.Location = New System.Drawing.Point(108, 10)
        Me.CbTextStyleBOM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStyleBOM.Name = "CbTextStyleBOM"
        Me.CbTextStyleBOM.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        CType(Me.CbTextStyleBOM.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "Select Text Style"
        CType(Me.CbTextStyleBOM.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Select Text Style"
        CType(Me.CbTextStyleBOM.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.CbTextStyleBOM.Size = New System.Drawing.Size(253, 22)
        Me.CbTextStyleBOM.TabIndex = 1
        Me.CbTextStyleBOM.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.CbTextStyleBOM.ToolTipTitle = "Match Line"
        '
        'cbtitles
        '
        Me.cbtitles.Location = New System.Drawing.Point(23, 43)
        Me.cbtitles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbtitles.Name = "cbtitles"
        Me.cbtitles.Properties.Caption = "Title"
        Me.cbtitles.Size = New System.Drawing.Size(63, 20)
        Me.cbtitles.TabIndex = 0
        '
        'cblines
        '
        Me.cblines.Location = New System.Drawing.Point(23, 82)
        Me.cblines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cblines.Name = "cblines"
        Me.cblines.Properties.Caption = "Lines"
        Me.cblines.Size = New System.Drawing.Size(87, 20)
        Me.cblines.TabIndex = 0
        '
        'LabelControl41
        '
        Me.LabelControl41.Location = New System.Drawing.Point(118, 86)
        Me.LabelControl41.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl41.Name = "LabelControl41"
        Me.LabelControl41.Size = New System.Drawing.Size(63, 16)
        Me.LabelControl41.TabIndex = 25
        Me.LabelControl41.Text = "Line Layer:"
        '
        'GroupControl16
        '
        Me.GroupControl16.Controls.Add(Me.PanelControl13)
        Me.GroupControl16.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl16.Name = "GroupControl16"
        Me.GroupControl16.Size = New System.Drawing.Size(702, 325)
        Me.GroupControl16.TabIndex = 0
        Me.GroupControl16.Text = "Schematic"
        '
        'PanelControl13
        '
        Me.PanelControl13.Controls.Add(Me.cbHalfMatchline)
        Me.PanelControl13.Controls.Add(Me.cbDescription)
        Me.PanelControl13.Controls.Add(Me.cbBestFit)
        Me.PanelControl13.Controls.Add(Me.lstmatcat1)
        Me.PanelControl13.Controls.Add(Me.CbAdjust)
        Me.PanelControl13.Controls.Add(Me.cbDisplaySta)
        Me.PanelControl13.Controls.Add(Me.Cbbom)
        Me.PanelControl13.Controls.Add(Me.cbautonum)
        Me.PanelControl13.Controls.Add(Me.cbIncludeDim)
        Me.PanelControl13.Controls.Add(Me.cbShowDistance)
        Me.PanelControl13.Location = New System.Drawing.Point(8, 27)
        Me.PanelControl13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl13.Name = "PanelControl13"
        Me.PanelControl13.Size = New System.Drawing.Size(689, 286)
        Me.PanelControl13.TabIndex = 1
        '
        'cbHalfMatchline
        '
        Me.cbHalfMatchline.Location = New System.Drawing.Point(27, 265)
        Me.cbHalfMatchline.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbHalfMatchline.Name = "cbHalfMatchline"
        Me.cbHalfMatchline.Properties.Caption = "Half Match Line"
        Me.cbHalfMatchline.Size = New System.Drawing.Size(178, 20)
        Me.cbHalfMatchline.TabIndex = 9
        '
        'cbDescription
        '
        Me.cbDescription.Location = New System.Drawing.Point(254, 238)
        Me.cbDescription.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbDescription.Name = "cbDescription"
        Me.cbDescription.Properties.Caption = "Show Description"
        Me.cbDescription.Size = New System.Drawing.Size(138, 20)
        Me.cbDescription.TabIndex = 8
        Me.cbDescription.ToolTip = "Turn On/Off Material Description"
        Me.cbDescription.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.cbDescription.ToolTipTitle = "Description"
        '
        'cbBestFit
        '
        Me.cbBestFit.Location = New System.Drawing.Point(254, 209)
        Me.cbBestFit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbBestFit.Name = "cbBestFit"
        Me.cbBestFit.Properties.Caption = "Best Fit Placement"
        Me.cbBestFit.Size = New System.Drawing.Size(138, 20)
        Me.cbBestFit.TabIndex = 7
        Me.cbBestFit.ToolTip = "Turn On/Off Best Fit Placement"
        Me.cbBestFit.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.cbBestFit.ToolTipTitle = "Best Fit Placement"
        '
        'lstmatcat1
        '
        Me.lstmatcat1.CheckOnClick = True
        Me.lstmatcat1.Location = New System.Drawing.Point(23, 21)
        Me.lstmatcat1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lstmatcat1.Name = "lstmatcat1"
        Me.lstmatcat1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstmatcat1.Size = New System.Drawing.Size(504, 127)
        Me.lstmatcat1.TabIndex = 0
        '
        'CbAdjust
        '
        Me.CbAdjust.Location = New System.Drawing.Point(27, 238)
        Me.CbAdjust.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbAdjust.Name = "CbAdjust"
        Me.CbAdjust.Properties.Caption = "Draw Material Bubble"
        Me.CbAdjust.Size = New System.Drawing.Size(178, 20)
        Me.CbAdjust.TabIndex = 4
        '
        'cbDisplaySta
        '
        Me.cbDisplaySta.Location = New System.Drawing.Point(27, 158)
        Me.cbDisplaySta.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbDisplaySta.Name = "cbDisplaySta"
        Me.cbDisplaySta.Properties.Caption = "Show Stations"
        Me.cbDisplaySta.Size = New System.Drawing.Size(113, 20)
        Me.cbDisplaySta.TabIndex = 1
        '
        'Cbbom
        '
        Me.Cbbom.Location = New System.Drawing.Point(27, 209)
        Me.Cbbom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cbbom.Name = "Cbbom"
        Me.Cbbom.Properties.Caption = "Draw Bill of Material Table"
        Me.Cbbom.Size = New System.Drawing.Size(178, 20)
        Me.Cbbom.TabIndex = 3
        Me.Cbbom.ToolTip = "Create Bill of Materials placed per border's settings."
        Me.Cbbom.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.Cbbom.ToolTipTitle = "Bill of Materials"
        '
        'cbautonum
        '
        Me.cbautonum.Location = New System.Drawing.Point(254, 184)
        Me.cbautonum.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbautonum.Name = "cbautonum"
        Me.cbautonum.Properties.Caption = "Use Auto Number"
        Me.cbautonum.Size = New System.Drawing.Size(163, 20)
        Me.cbautonum.TabIndex = 6
        '
        'cbIncludeDim
        '
        Me.cbIncludeDim.Location = New System.Drawing.Point(27, 184)
        Me.cbIncludeDim.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbIncludeDim.Name = "cbIncludeDim"
        Me.cbIncludeDim.Properties.Caption = "Draw Dimension"
        Me.cbIncludeDim.Size = New System.Drawing.Size(139, 20)
        Me.cbIncludeDim.TabIndex = 2
        '
        'cbShowDistance
        '
        Me.cbShowDistance.Location = New System.Drawing.Point(254, 158)
        Me.cbShowDistance.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbShowDistance.Name = "cbShowDistance"
        Me.cbShowDistance.Properties.Caption = "Show Distance"
        Me.cbShowDistance.Size = New System.Drawing.Size(135, 20)
        Me.cbShowDistance.TabIndex = 5
        '
        'GroupControl20
        '
        Me.GroupControl20.Controls.Add(Me.cbMatchHeight)
        Me.GroupControl20.Controls.Add(Me.LabelControl36)
        Me.GroupControl20.Controls.Add(Me.SpDimTextgap)
        Me.GroupControl20.Controls.Add(Me.GroupControl21)
        Me.GroupControl20.Controls.Add(Me.LabelControl37)
        Me.GroupControl20.Controls.Add(Me.SpArrowScale)
        Me.GroupControl20.Controls.Add(Me.cbabove)
        Me.GroupControl20.Controls.Add(Me.cbincsep)
        Me.GroupControl20.Controls.Add(Me.LabelControl38)
        Me.GroupControl20.Controls.Add(Me.LabelControl39)
        Me.GroupControl20.Controls.Add(Me.SpDistPrec)
        Me.GroupControl20.Controls.Add(Me.LabelControl40)
        Me.GroupControl20.Controls.Add(Me.cbodimStyle)
        Me.GroupControl20.Location = New System.Drawing.Point(0, 666)
        Me.GroupControl20.Name = "GroupControl20"
        Me.GroupControl20.Size = New System.Drawing.Size(702, 353)
        Me.GroupControl20.TabIndex = 1
        Me.GroupControl20.Text = "Dimension"
        '
        'cbMatchHeight
        '
        Me.cbMatchHeight.Enabled = False
        Me.cbMatchHeight.Location = New System.Drawing.Point(310, 57)
        Me.cbMatchHeight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbMatchHeight.Name = "cbMatchHeight"
        Me.cbMatchHeight.Properties.Caption = "Match Height"
        Me.cbMatchHeight.Size = New System.Drawing.Size(131, 20)
        Me.cbMatchHeight.TabIndex = 48
        Me.cbMatchHeight.ToolTip = "Match other category separator height as default category seperator height."
        '
        'LabelControl36
        '
        Me.LabelControl36.Location = New System.Drawing.Point(113, 310)
        Me.LabelControl36.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl36.Name = "LabelControl36"
        Me.LabelControl36.Size = New System.Drawing.Size(86, 16)
        Me.LabelControl36.TabIndex = 58
        Me.LabelControl36.Text = "Vertical Offset:"
        '
        'SpDimTextgap
        '
        Me.SpDimTextgap.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpDimTextgap.Location = New System.Drawing.Point(205, 307)
        Me.SpDimTextgap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpDimTextgap.Name = "SpDimTextgap"
        Me.SpDimTextgap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpDimTextgap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpDimTextgap.Size = New System.Drawing.Size(117, 22)
        Me.SpDimTextgap.TabIndex = 53
        '
        'GroupControl21
        '
        Me.GroupControl21.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl21.Controls.Add(Me.btnRefreshTextDimension)
        Me.GroupControl21.Controls.Add(Me.CmdTextStyleDimension)
        Me.GroupControl21.Controls.Add(Me.CbTextStyleDimension)
        Me.GroupControl21.Location = New System.Drawing.Point(67, 90)
        Me.GroupControl21.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl21.Name = "GroupControl21"
        Me.GroupControl21.Size = New System.Drawing.Size(411, 41)
        Me.GroupControl21.TabIndex = 49
        Me.GroupControl21.Text = "GroupControl21"
        '
        'btnRefreshTextDimension
        '
        Me.btnRefreshTextDimension.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextDimension.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextDimension.Image = CType(resources.GetObject("btnRefreshTextDimension.Image"), System.Drawing.Image)
        Me.btnRefreshTextDimension.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextDimension.Location = New System.Drawing.Point(369, 11)
        Me.btnRefreshTextDimension.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextDimension.Name = "btnRefreshTextDimension"
        Me.btnRefreshTextDimension.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTextDimension.TabIndex = 0
        '
        'CmdTextStyleDimension
        '
        Me.CmdTextStyleDimension.Location = New System.Drawing.Point(14, 11)
        Me.CmdTextStyleDimension.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTextStyleDimension.Name = "CmdTextStyleDimension"
        Me.CmdTextStyleDimension.Size = New System.Drawing.Size(87, 23)
        Me.CmdTextStyleDimension.TabIndex = 1
        Me.CmdTextStyleDimension.Text = "Text Style"
        '
        'CbTextStyleDimension
        '
        Me.CbTextStyleDimension.Location = New System.Drawing.Point(108, 11)
        Me.CbTextStyleDimension.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStyleDimension.Name = "CbTextStyleDimension"
        Me.CbTextStyleDimension.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        CType(Me.CbTextStyleDimension.Properties, DevExpress.XtraEditors.Repository.RepositoryItem).NullText = "Select Text Style"
        CType(Me.CbTextStyleDimension.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePrompt = "Select Text Style"
        CType(Me.CbTextStyleDimension.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit).NullValuePromptShowForEmptyValue = True
        Me.CbTextStyleDimension.Size = New System.Drawing.Size(253, 22)
        Me.CbTextStyleDimension.TabIndex = 2
        Me.CbTextStyleDimension.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.CbTextStyleDimension.ToolTipTitle = "Match Line"
        '
        'LabelControl37
        '
        Me.LabelControl37.Location = New System.Drawing.Point(67, 150)
        Me.LabelControl37.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl37.Name = "LabelControl37"
        Me.LabelControl37.Size = New System.Drawing.Size(138, 16)
        Me.LabelControl37.TabIndex = 57
        Me.LabelControl37.Text = "Dimension Arrow Scale:"
        '
        'SpArrowScale
        '
        Me.SpArrowScale.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpArrowScale.Location = New System.Drawing.Point(205, 147)
        Me.SpArrowScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpArrowScale.Name = "SpArrowScale"
        Me.SpArrowScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpArrowScale.RightToLeft = System.Windows.Forms.RightToLeft.No
    End Sub


End Class
