Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.cboTitle5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle5.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.cboTitle5.Properties.NullText = "<Blank>"
        Me.cboTitle5.Properties.NullValuePrompt = "Data Display"
        Me.cboTitle5.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboTitle5.Size = New System.Drawing.Size(81, 22)
        Me.cboTitle5.TabIndex = 0
        '
        'GrpCol4
        '
        Me.GrpCol4.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpCol4.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GrpCol4.Controls.Add(Me.tbColWidth4)
        Me.GrpCol4.Controls.Add(Me.cboJust4)
        Me.GrpCol4.Controls.Add(Me.cboTitle4)
        Me.GrpCol4.Location = New System.Drawing.Point(399, 61)
        Me.GrpCol4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpCol4.Name = "GrpCol4"
        Me.GrpCol4.Size = New System.Drawing.Size(100, 176)
        Me.GrpCol4.TabIndex = 4
        Me.GrpCol4.Text = "Column 4"
        '
        'tbColWidth4
        '
        Me.tbColWidth4.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth4.Location = New System.Drawing.Point(5, 95)
        Me.tbColWidth4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbColWidth4.Name = "tbColWidth4"
        Me.tbColWidth4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject7, "", Nothing, Nothing, True)})
        Me.tbColWidth4.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.tbColWidth4.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.tbColWidth4.Size = New System.Drawing.Size(81, 22)
        Me.tbColWidth4.TabIndex = 1
        '
        'cboJust4
        '
        Me.cboJust4.EditValue = ""
        Me.cboJust4.Location = New System.Drawing.Point(5, 135)
        Me.cboJust4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboJust4.Name = "cboJust4"
        Me.cboJust4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboJust4.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.cboJust4.Properties.NullText = "MiddleCenter"
        Me.cboJust4.Properties.NullValuePrompt = "Column Justification"
        Me.cboJust4.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboJust4.Size = New System.Drawing.Size(81, 22)
        Me.cboJust4.TabIndex = 2
        '
        'cboTitle4
        '
        Me.cboTitle4.Location = New System.Drawing.Point(5, 47)
        Me.cboTitle4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTitle4.Name = "cboTitle4"
        Me.cboTitle4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTitle4.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.cboTitle4.Properties.NullText = "<Blank>"
        Me.cboTitle4.Properties.NullValuePrompt = "Data Display"
        Me.cboTitle4.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboTitle4.Size = New System.Drawing.Size(81, 22)
        Me.cboTitle4.TabIndex = 0
        '
        'GroupControl41
        '
        Me.GroupControl41.AppearanceCaption.Options.UseTextOptions = True
        Me.GroupControl41.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GroupControl41.Controls.Add(Me.SpinEdit7)
        Me.GroupControl41.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupControl41.Controls.Add(Me.ComboBoxEdit2)
        Me.GroupControl41.Location = New System.Drawing.Point(298, 61)
        Me.GroupControl41.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl41.Name = "GroupControl41"
        Me.GroupControl41.Size = New System.Drawing.Size(100, 176)
        Me.GroupControl41.TabIndex = 3
        Me.GroupControl41.Text = "Column 3"
        '
        'SpinEdit7
        '
        Me.SpinEdit7.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit7.Location = New System.Drawing.Point(4, 95)
        Me.SpinEdit7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit7.Name = "SpinEdit7"
        Me.SpinEdit7.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject8, "", Nothing, Nothing, True)})
        Me.SpinEdit7.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.SpinEdit7.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit7.Size = New System.Drawing.Size(81, 22)
        Me.SpinEdit7.TabIndex = 1
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.EditValue = ""
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(4, 135)
        Me.ComboBoxEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.ComboBoxEdit1.Properties.NullText = "MiddleCenter"
        Me.ComboBoxEdit1.Properties.NullValuePrompt = "Column Justification"
        Me.ComboBoxEdit1.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit1.TabIndex = 2
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(4, 47)
        Me.ComboBoxEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit2.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.ComboBoxEdit2.Properties.NullText = "<Blank>"
        Me.ComboBoxEdit2.Properties.NullValuePrompt = "Data Display"
        Me.ComboBoxEdit2.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit2.TabIndex = 0
        '
        'GroupControl42
        '
        Me.GroupControl42.AppearanceCaption.Options.UseTextOptions = True
        Me.GroupControl42.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GroupControl42.Controls.Add(Me.SpinEdit8)
        Me.GroupControl42.Controls.Add(Me.ComboBoxEdit3)
        Me.GroupControl42.Controls.Add(Me.ComboBoxEdit4)
        Me.GroupControl42.Location = New System.Drawing.Point(197, 61)
        Me.GroupControl42.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl42.Name = "GroupControl42"
        Me.GroupControl42.Size = New System.Drawing.Size(100, 176)
        Me.GroupControl42.TabIndex = 2
        Me.GroupControl42.Text = "Column 2"
        '
        'SpinEdit8
        '
        Me.SpinEdit8.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit8.Location = New System.Drawing.Point(5, 95)
        Me.SpinEdit8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit8.Name = "SpinEdit8"
        Me.SpinEdit8.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject11, "", Nothing, Nothing, True)})
        Me.SpinEdit8.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.SpinEdit8.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit8.Size = New System.Drawing.Size(81, 22)
        Me.SpinEdit8.TabIndex = 1
        '
        'ComboBoxEdit3
        '
        Me.ComboBoxEdit3.EditValue = ""
        Me.ComboBoxEdit3.Location = New System.Drawing.Point(5, 135)
        Me.ComboBoxEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit3.Name = "ComboBoxEdit3"
        Me.ComboBoxEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit3.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.ComboBoxEdit3.Properties.NullText = "MiddleCenter"
        Me.ComboBoxEdit3.Properties.NullValuePrompt = "Column Justification"
        Me.ComboBoxEdit3.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit3.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit3.TabIndex = 2
        '
        'ComboBoxEdit4
        '
        Me.ComboBoxEdit4.Location = New System.Drawing.Point(5, 47)
        Me.ComboBoxEdit4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit4.Name = "ComboBoxEdit4"
        Me.ComboBoxEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit4.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.ComboBoxEdit4.Properties.NullText = "<Blank>"
        Me.ComboBoxEdit4.Properties.NullValuePrompt = "Data Display"
        Me.ComboBoxEdit4.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit4.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit4.TabIndex = 0
        '
        'GroupControl43
        '
        Me.GroupControl43.AppearanceCaption.Options.UseTextOptions = True
        Me.GroupControl43.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GroupControl43.Controls.Add(Me.SpinEdit9)
        Me.GroupControl43.Controls.Add(Me.ComboBoxEdit5)
        Me.GroupControl43.Controls.Add(Me.ComboBoxEdit6)
        Me.GroupControl43.Location = New System.Drawing.Point(96, 61)
        Me.GroupControl43.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl43.Name = "GroupControl43"
        Me.GroupControl43.Size = New System.Drawing.Size(100, 176)
        Me.GroupControl43.TabIndex = 1
        Me.GroupControl43.Text = "Column 1"
        '
        'SpinEdit9
        '
        Me.SpinEdit9.EditValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit9.Location = New System.Drawing.Point(5, 96)
        Me.SpinEdit9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit9.Name = "SpinEdit9"
        Me.SpinEdit9.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down, "", -1, True, False, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject12, "", Nothing, Nothing, True)})
        Me.SpinEdit9.Properties.MaxValue = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.SpinEdit9.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 524288})
        Me.SpinEdit9.Size = New System.Drawing.Size(81, 22)
        Me.SpinEdit9.TabIndex = 1
        '
        'ComboBoxEdit5
        '
        Me.ComboBoxEdit5.EditValue = ""
        Me.ComboBoxEdit5.Location = New System.Drawing.Point(5, 136)
        Me.ComboBoxEdit5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit5.Name = "ComboBoxEdit5"
        Me.ComboBoxEdit5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit5.Properties.Items.AddRange(New Object() {"MiddleLeft", "MiddleRight", "MiddleCenter"})
        Me.ComboBoxEdit5.Properties.NullText = "MiddleCenter"
        Me.ComboBoxEdit5.Properties.NullValuePrompt = "Column Justification"
        Me.ComboBoxEdit5.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit5.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit5.TabIndex = 2
        '
        'ComboBoxEdit6
        '
        Me.ComboBoxEdit6.Location = New System.Drawing.Point(5, 48)
        Me.ComboBoxEdit6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxEdit6.Name = "ComboBoxEdit6"
        Me.ComboBoxEdit6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit6.Properties.Items.AddRange(New Object() {"Parcelno", "OwnerName", "Area", "City,State", "County", "Section,Township,Range", "Volume,Page", "Survey,Abstract", "Roddage", "LinearDistance"})
        Me.ComboBoxEdit6.Properties.NullText = "<Blank>"
        Me.ComboBoxEdit6.Properties.NullValuePrompt = "Data Display"
        Me.ComboBoxEdit6.Properties.NullValuePromptShowForEmptyValue = True
        Me.ComboBoxEdit6.Size = New System.Drawing.Size(81, 22)
        Me.ComboBoxEdit6.TabIndex = 0
        '
        'GroupControl44
        '
        Me.GroupControl44.Controls.Add(Me.GroupControl45)
        Me.GroupControl44.Controls.Add(Me.CheckEdit17)
        Me.GroupControl44.Controls.Add(Me.spOwnGapDist)
        Me.GroupControl44.Controls.Add(Me.CheckEdit18)
        Me.GroupControl44.Controls.Add(Me.SpinEdit10)
        Me.GroupControl44.Controls.Add(Me.LabelControl79)
        Me.GroupControl44.Controls.Add(Me.LabelControl80)
        Me.GroupControl44.Controls.Add(Me.LabelControl81)
        Me.GroupControl44.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupControl44.Location = New System.Drawing.Point(2, 25)
        Me.GroupControl44.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl44.Name = "GroupControl44"
        Me.GroupControl44.Size = New System.Drawing.Size(708, 114)
        Me.GroupControl44.TabIndex = 2
        Me.GroupControl44.Text = "Options:"
        '
        'GroupControl45
        '
        Me.GroupControl45.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl45.Controls.Add(Me.btnRefreshTableText)
        Me.GroupControl45.Controls.Add(Me.CmdTableTextStyle)
        Me.GroupControl45.Controls.Add(Me.CbTableTextStyle)
        Me.GroupControl45.Location = New System.Drawing.Point(271, 65)
        Me.GroupControl45.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl45.Name = "GroupControl45"
        Me.GroupControl45.Size = New System.Drawing.Size(411, 33)
        Me.GroupControl45.TabIndex = 46
        Me.GroupControl45.Text = "GroupControl45"
        '
        'btnRefreshTableText
        '
        Me.btnRefreshTableText.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTableText.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTableText.Image = CType(resources.GetObject("btnRefreshTableText.Image"), System.Drawing.Image)
        Me.btnRefreshTableText.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTableText.Location = New System.Drawing.Point(369, 5)
        Me.btnRefreshTableText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTableText.Name = "btnRefreshTableText"
        Me.btnRefreshTableText.Size = New System.Drawing.Size(27, 23)
        Me.btnRefreshTableText.TabIndex = 2
        '
        'CmdTableTextStyle
        '
        Me.CmdTableTextStyle.Location = New System.Drawing.Point(14, 5)
        Me.CmdTableTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdTableTextStyle.Name = "CmdTableTextStyle"
        Me.CmdTableTextStyle.Size = New System.Drawing.Size(87, 23)
        Me.CmdTableTextStyle.TabIndex = 0
        Me.CmdTableTextStyle.Text = "Text Style"
        '
        'CbTableTextStyle
        '
        Me.CbTableTextStyle.Location = New System.Drawing.Point(110, 5)
        Me.CbTableTextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTableTextStyle.Name = "CbTableTextStyle"
        Me.CbTableTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbTableTextStyle.Properties.NullText = "Select Text Style"
        Me.CbTableTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.CbTableTextStyle.Size = New System.Drawing.Size(253, 22)
        Me.CbTableTextStyle.TabIndex = 1
        Me.CbTableTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.CbTableTextStyle.ToolTipTitle = "Match Line"
        '
        'CheckEdit17
        '
        Me.CheckEdit17.Location = New System.Drawing.Point(23, 37)
        Me.CheckEdit17.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit17.Name = "CheckEdit17"
        Me.CheckEdit17.Properties.Caption = "Title"
        Me.CheckEdit17.Size = New System.Drawing.Size(48, 20)
        Me.CheckEdit17.TabIndex = 0
        '
        'spOwnGapDist
        '
        Me.spOwnGapDist.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spOwnGapDist.Location = New System.Drawing.Point(187, 34)
        Me.spOwnGapDist.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.spOwnGapDist.Name = "spOwnGapDist"
        Me.spOwnGapDist.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spOwnGapDist.Size = New System.Drawing.Size(81, 22)
        Me.spOwnGapDist.TabIndex = 2
        '
        'CheckEdit18
        '
        Me.CheckEdit18.Location = New System.Drawing.Point(23, 70)
        Me.CheckEdit18.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit18.Name = "CheckEdit18"
        Me.CheckEdit18.Properties.Caption = "Lines"
        Me.CheckEdit18.Size = New System.Drawing.Size(48, 20)
        Me.CheckEdit18.TabIndex = 1
        '
        'SpinEdit10
        '
        Me.SpinEdit10.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit10.Location = New System.Drawing.Point(187, 71)
        Me.SpinEdit10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit10.Name = "SpinEdit10"
        Me.SpinEdit10.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit10.Size = New System.Drawing.Size(81, 22)
        Me.SpinEdit10.TabIndex = 3
        '
        'LabelControl79
        '
        Me.LabelControl79.Location = New System.Drawing.Point(289, 39)
        Me.LabelControl79.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl79.Name = "LabelControl79"
        Me.LabelControl79.Size = New System.Drawing.Size(72, 16)
        Me.LabelControl79.TabIndex = 25
        Me.LabelControl79.Text = "Table Layer:"
        '
        'LabelControl80
        '
        Me.LabelControl80.Location = New System.Drawing.Point(102, 39)
        Me.LabelControl80.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl80.Name = "LabelControl80"
        Me.LabelControl80.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl80.TabIndex = 30
        Me.LabelControl80.Text = "Gap Distance:"
        '
        'LabelControl81
        '
        Me.LabelControl81.Location = New System.Drawing.Point(77, 73)
        Me.LabelControl81.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl81.Name = "LabelControl81"
        Me.LabelControl81.Size = New System.Drawing.Size(106, 16)
        Me.LabelControl81.TabIndex = 31
        Me.LabelControl81.Text = "Table Row Height:"
        '
        'pagePI
        '
        Me.pagePI.Controls.Add(Me.XtraScrollableControl5)
        Me.pagePI.Name = "pagePI"
        Me.pagePI.PageEnabled = False
        Me.pagePI.PageVisible = False
        Me.pagePI.Size = New System.Drawing.Size(733, 698)
        Me.pagePI.Text = "PI's"
        '
        'XtraScrollableControl5
        '
        Me.XtraScrollableControl5.Controls.Add(Me.grpPITable)
        Me.XtraScrollableControl5.Controls.Add(Me.grpPIBand)
        Me.XtraScrollableControl5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl5.Location = New System.Drawing.Point(0, 0)
        Me.XtraScrollableControl5.Name = "XtraScrollableControl5"
        Me.XtraScrollableControl5.Size = New System.Drawing.Size(733, 698)
        Me.XtraScrollableControl5.TabIndex = 52
        '
        'grpPITable
        '
        Me.grpPITable.Controls.Add(Me.GroupControl51)
        Me.grpPITable.Controls.Add(Me.GroupControl50)
        Me.grpPITable.Controls.Add(Me.GroupControl49)
        Me.grpPITable.Location = New System.Drawing.Point(-1, 324)
        Me.grpPITable.Name = "grpPITable"
        Me.grpPITable.Size = New System.Drawing.Size(711, 528)
        Me.grpPITable.TabIndex = 4
        Me.grpPITable.Text = "PI table"
        Me.grpPITable.Visible = False
        '
        'GroupControl51
        '
        Me.GroupControl51.Controls.Add(Me.GroupControl52)
        Me.GroupControl51.Controls.Add(Me.cbDefAngleFormat)
        Me.GroupControl51.Controls.Add(Me.LabelControl103)
        Me.GroupControl51.Controls.Add(Me.seCRVPrec)
        Me.GroupControl51.Controls.Add(Me.seNEPrec)
        Me.GroupControl51.Controls.Add(Me.seLLPrec)
        Me.GroupControl51.Controls.Add(Me.LabelControl104)
        Me.GroupControl51.Controls.Add(Me.LabelControl105)
        Me.GroupControl51.Controls.Add(Me.LabelControl106)
        Me.GroupControl51.Location = New System.Drawing.Point(25, 352)
        Me.GroupControl51.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl51.Name = "GroupControl51"
        Me.GroupControl51.Size = New System.Drawing.Size(671, 157)
        Me.GroupControl51.TabIndex = 3
        Me.GroupControl51.Text = "Text:"
        '
        'GroupControl52
        '
        Me.GroupControl52.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl52.Controls.Add(Me.btnRefreshTextStyles)
        Me.GroupControl52.Controls.Add(Me.btnTextStyles)
        Me.GroupControl52.Controls.Add(Me.cboTextStyles)
        Me.GroupControl52.Location = New System.Drawing.Point(27, 39)
        Me.GroupControl52.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl52.Name = "GroupControl52"
        Me.GroupControl52.Size = New System.Drawing.Size(364, 49)
        Me.GroupControl52.TabIndex = 31
        Me.GroupControl52.Text = "GroupControl52"
        '
        'btnRefreshTextStyles
        '
        Me.btnRefreshTextStyles.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshTextStyles.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshTextStyles.Image = CType(resources.GetObject("btnRefreshTextStyles.Image"), System.Drawing.Image)
        Me.btnRefreshTextStyles.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshTextStyles.Location = New System.Drawing.Point(328, 12)
        Me.btnRefreshTextStyles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshTextStyles.Name = "btnRefreshTextStyles"
        Me.btnRefreshTextStyles.Size = New System.Drawing.Size(27, 22)
        Me.btnRefreshTextStyles.TabIndex = 2
        '
        'btnTextStyles
        '
        Me.btnTextStyles.Location = New System.Drawing.Point(14, 12)
        Me.btnTextStyles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnTextStyles.Name = "btnTextStyles"
        Me.btnTextStyles.Size = New System.Drawing.Size(73, 22)
        Me.btnTextStyles.TabIndex = 0
        Me.btnTextStyles.Text = "Text Style"
        '
        'cboTextStyles
        '
        Me.cboTextStyles.Location = New System.Drawing.Point(94, 12)
        Me.cboTextStyles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboTextStyles.Name = "cboTextStyles"
        Me.cboTextStyles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTextStyles.Properties.NullText = "Select Text Style"
        Me.cboTextStyles.Properties.NullValuePrompt = "Select Text Style"
        Me.cboTextStyles.Properties.NullValuePromptShowForEmptyValue = True
        Me.cboTextStyles.Size = New System.Drawing.Size(226, 22)
        Me.cboTextStyles.TabIndex = 1
        Me.cboTextStyles.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.cboTextStyles.ToolTipTitle = "Match Line"
        '
        'cbDefAngleFormat
        '
        Me.cbDefAngleFormat.EditValue = ""
        Me.cbDefAngleFormat.Location = New System.Drawing.Point(535, 116)
        Me.cbDefAngleFormat.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbDefAngleFormat.Name = "cbDefAngleFormat"
        Me.cbDefAngleFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbDefAngleFormat.Properties.Items.AddRange(New Object() {"DD°MM'SS""", "DD°MM'", "DD°", "Decimal Degree"})
        Me.cbDefAngleFormat.Size = New System.Drawing.Size(96, 22)
        Me.cbDefAngleFormat.TabIndex = 30
        '
        'LabelControl103
        '
        Me.LabelControl103.Location = New System.Drawing.Point(388, 119)
        Me.LabelControl103.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl103.Name = "LabelControl103"
        Me.LabelControl103.Size = New System.Drawing.Size(142, 16)
        Me.LabelControl103.TabIndex = 29
        Me.LabelControl103.Text = "Deflection Angle Format:"
        '
        'seCRVPrec
        '
        Me.seCRVPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seCRVPrec.Location = New System.Drawing.Point(309, 116)
        Me.seCRVPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seCRVPrec.Name = "seCRVPrec"
        Me.seCRVPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seCRVPrec.Size = New System.Drawing.Size(59, 22)
        Me.seCRVPrec.TabIndex = 28
        '
        'seNEPrec
        '
        Me.seNEPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seNEPrec.Location = New System.Drawing.Point(181, 116)
        Me.seNEPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seNEPrec.Name = "seNEPrec"
        Me.seNEPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seNEPrec.Size = New System.Drawing.Size(59, 22)
        Me.seNEPrec.TabIndex = 27
        '
        'seLLPrec
        '
        Me.seLLPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seLLPrec.Location = New System.Drawing.Point(63, 116)
        Me.seLLPrec.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seLLPrec.Name = "seLLPrec"
        Me.seLLPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seLLPrec.Size = New System.Drawing.Size(59, 22)
        Me.seLLPrec.TabIndex = 26
        '
        'LabelControl104
        '
        Me.LabelControl104.Location = New System.Drawing.Point(252, 119)
        Me.LabelControl104.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl104.Name = "LabelControl104"
        Me.LabelControl104.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl104.TabIndex = 3
        Me.LabelControl104.Text = "CRVPrec:"
        '
        'LabelControl105
        '
        Me.LabelControl105.Location = New System.Drawing.Point(133, 119)
        Me.LabelControl105.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl105.Name = "LabelControl105"
        Me.LabelControl105.Size = New System.Drawing.Size(45, 16)
        Me.LabelControl105.TabIndex = 3
        Me.LabelControl105.Text = "NEPrec:"
        '
        'LabelControl106
        '
        Me.LabelControl106.Location = New System.Drawing.Point(19, 119)
        Me.LabelControl106.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl106.Name = "LabelControl106"
        Me.LabelControl106.Size = New System.Drawing.Size(42, 16)
        Me.LabelControl106.TabIndex = 3
        Me.LabelControl106.Text = "LLPrec:"
        '
        'GroupControl50
        '
        Me.GroupControl50.Controls.Add(Me.cbLayer)
        Me.GroupControl50.Controls.Add(Me.tbPIRowHeight)
        Me.GroupControl50.Controls.Add(Me.tbPIScale)
        Me.GroupControl50.Controls.Add(Me.tbPIDistance)
        Me.GroupControl50.Controls.Add(Me.CheckEdit12)
        Me.GroupControl50.Controls.Add(Me.LabelControl98)
        Me.GroupControl50.Controls.Add(Me.LabelControl99)
        Me.GroupControl50.Controls.Add(Me.LabelControl100)
        Me.GroupControl50.Controls.Add(Me.LabelControl101)
        Me.GroupControl50.Controls.Add(Me.CheckEdit19)
        Me.GroupControl50.Controls.Add(Me.ceLines)
        Me.GroupControl50.Controls.Add(Me.ceTitles)
        Me.GroupControl50.Controls.Add(Me.seColumn)
        Me.GroupControl50.Controls.Add(Me.LabelControl102)
        Me.GroupControl50.Location = New System.Drawing.Point(25, 196)
        Me.GroupControl50.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl50.Name = "GroupControl50"
        Me.GroupControl50.Size = New System.Drawing.Size(671, 148)
        Me.GroupControl50.TabIndex = 2
        Me.GroupControl50.Text = "Options:"
        '
        'cbLayer
        '
        Me.cbLayer.Location = New System.Drawing.Point(96, 76)
        Me.cbLayer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbLayer.Name = "cbLayer"
        Me.cbLayer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLayer.Size = New System.Drawing.Size(156, 22)
        Me.cbLayer.TabIndex = 14
        '
        'tbPIRowHeight
        '
        Me.tbPIRowHeight.Location = New System.Drawing.Point(357, 110)
        Me.tbPIRowHeight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPIRowHeight.Name = "tbPIRowHeight"
        Me.tbPIRowHeight.Size = New System.Drawing.Size(61, 22)
        Me.tbPIRowHeight.TabIndex = 19
        '
        'tbPIScale
        '
        Me.tbPIScale.Location = New System.Drawing.Point(207, 110)
        Me.tbPIScale.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPIScale.Name = "tbPIScale"
        Me.tbPIScale.Size = New System.Drawing.Size(61, 22)
        Me.tbPIScale.TabIndex = 18
        '
        'tbPIDistance
        '
        Me.tbPIDistance.Location = New System.Drawing.Point(96, 110)
        Me.tbPIDistance.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPIDistance.Name = "tbPIDistance"
        Me.tbPIDistance.Size = New System.Drawing.Size(61, 22)
        Me.tbPIDistance.TabIndex = 17
        '
        'CheckEdit12
        '
        Me.CheckEdit12.Location = New System.Drawing.Point(309, 42)
        Me.CheckEdit12.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit12.Name = "CheckEdit12"
        Me.CheckEdit12.Properties.Caption = "Include Commas"
        Me.CheckEdit12.Size = New System.Drawing.Size(127, 20)
        Me.CheckEdit12.TabIndex = 20
        '
        'LabelControl98
        '
        Me.LabelControl98.Location = New System.Drawing.Point(283, 113)
        Me.LabelControl98.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl98.Name = "LabelControl98"
        Me.LabelControl98.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl98.TabIndex = 4
        Me.LabelControl98.Text = "Row Height:"
        '
        'LabelControl99
        '
        Me.LabelControl99.Location = New System.Drawing.Point(12, 113)
        Me.LabelControl99.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl99.Name = "LabelControl99"
        Me.LabelControl99.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl99.TabIndex = 4
        Me.LabelControl99.Text = "Gap Distance:"
        '
        'LabelControl100
        '
        Me.LabelControl100.Location = New System.Drawing.Point(169, 113)
        Me.LabelControl100.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl100.Name = "LabelControl100"
        Me.LabelControl100.Size = New System.Drawing.Size(36, 16)
        Me.LabelControl100.TabIndex = 4
        Me.LabelControl100.Text = "Scale:"
        '
        'LabelControl101
        '
        Me.LabelControl101.Location = New System.Drawing.Point(55, 79)
        Me.LabelControl101.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl101.Name = "LabelControl101"
        Me.LabelControl101.Size = New System.Drawing.Size(36, 16)
        Me.LabelControl101.TabIndex = 4
        Me.LabelControl101.Text = "Layer:"
        '
        'CheckEdit19
        '
        Me.CheckEdit19.Location = New System.Drawing.Point(446, 42)
        Me.CheckEdit19.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit19.Name = "CheckEdit19"
        Me.CheckEdit19.Properties.Caption = "Only Displayed PI's"
        Me.CheckEdit19.Size = New System.Drawing.Size(135, 20)
        Me.CheckEdit19.TabIndex = 21
        '
        'ceLines
        '
        Me.ceLines.Location = New System.Drawing.Point(240, 42)
        Me.ceLines.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ceLines.Name = "ceLines"
        Me.ceLines.Properties.Caption = "Lines"
        Me.ceLines.Size = New System.Drawing.Size(54, 20)
        Me.ceLines.TabIndex = 16
        '
        'ceTitles
        '
        Me.ceTitles.Location = New System.Drawing.Point(171, 42)
        Me.ceTitles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ceTitles.Name = "ceTitles"
        Me.ceTitles.Properties.Caption = "Titles"
        Me.ceTitles.Size = New System.Drawing.Size(51, 20)
        Me.ceTitles.TabIndex = 15
        '
        'seColumn
        '
        Me.seColumn.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColumn.Location = New System.Drawing.Point(96, 41)
        Me.seColumn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColumn.Name = "seColumn"
        Me.seColumn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColumn.Properties.IsFloatValue = False
        Me.seColumn.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.seColumn.Properties.MinValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.seColumn.Size = New System.Drawing.Size(59, 22)
        Me.seColumn.TabIndex = 13
        '
        'LabelControl102
        '
        Me.LabelControl102.Location = New System.Drawing.Point(29, 44)
        Me.LabelControl102.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl102.Name = "LabelControl102"
        Me.LabelControl102.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl102.TabIndex = 0
        Me.LabelControl102.Text = "# Columns"
        '
        'GroupControl49
        '
        Me.GroupControl49.Controls.Add(Me.F1)
        Me.GroupControl49.Controls.Add(Me.F2)
        Me.GroupControl49.Controls.Add(Me.F6)
        Me.GroupControl49.Controls.Add(Me.F5)
        Me.GroupControl49.Controls.Add(Me.F4)
        Me.GroupControl49.Controls.Add(Me.F3)
        Me.GroupControl49.Location = New System.Drawing.Point(25, 29)
        Me.GroupControl49.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl49.Name = "GroupControl49"
        Me.GroupControl49.Size = New System.Drawing.Size(671, 159)
        Me.GroupControl49.TabIndex = 1
        Me.GroupControl49.Text = "Titles:"
        '
        'F1
        '
        Me.F1.Controls.Add(Me.seColWidth1)
        Me.F1.Controls.Add(Me.cbColumn1)
        Me.F1.Controls.Add(Me.LabelControl86)
        Me.F1.Controls.Add(Me.LabelControl87)
        Me.F1.Location = New System.Drawing.Point(7, 30)
        Me.F1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F1.Name = "F1"
        Me.F1.Size = New System.Drawing.Size(104, 123)
        Me.F1.TabIndex = 32
        '
        'seColWidth1
        '
        Me.seColWidth1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth1.Location = New System.Drawing.Point(7, 85)
        Me.seColWidth1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth1.Name = "seColWidth1"
        Me.seColWidth1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth1.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        Me.seColWidth1.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth1.TabIndex = 2
        '
        'cbColumn1
        '
        Me.cbColumn1.Location = New System.Drawing.Point(7, 31)
        Me.cbColumn1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn1.Name = "cbColumn1"
        Me.cbColumn1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn1.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn1.TabIndex = 1
        '
        'LabelControl86
        '
        Me.LabelControl86.Location = New System.Drawing.Point(10, 66)
        Me.LabelControl86.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl86.Name = "LabelControl86"
        Me.LabelControl86.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl86.TabIndex = 7
        Me.LabelControl86.Text = "Column Width:"
        '
        'LabelControl87
        '
        Me.LabelControl87.Location = New System.Drawing.Point(10, 12)
        Me.LabelControl87.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl87.Name = "LabelControl87"
        Me.LabelControl87.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl87.TabIndex = 8
        Me.LabelControl87.Text = "Column 1"
        '
        'F2
        '
        Me.F2.Controls.Add(Me.seColWidth2)
        Me.F2.Controls.Add(Me.cbColumn2)
        Me.F2.Controls.Add(Me.LabelControl88)
        Me.F2.Controls.Add(Me.LabelControl89)
        Me.F2.Location = New System.Drawing.Point(118, 30)
        Me.F2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F2.Name = "F2"
        Me.F2.Size = New System.Drawing.Size(104, 123)
        Me.F2.TabIndex = 31
        '
        'seColWidth2
        '
        Me.seColWidth2.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth2.Location = New System.Drawing.Point(7, 85)
        Me.seColWidth2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth2.Name = "seColWidth2"
        Me.seColWidth2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth2.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth2.TabIndex = 4
        '
        'cbColumn2
        '
        Me.cbColumn2.Location = New System.Drawing.Point(7, 31)
        Me.cbColumn2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn2.Name = "cbColumn2"
        Me.cbColumn2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn2.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn2.TabIndex = 3
        '
        'LabelControl88
        '
        Me.LabelControl88.Location = New System.Drawing.Point(7, 66)
        Me.LabelControl88.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl88.Name = "LabelControl88"
        Me.LabelControl88.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl88.TabIndex = 0
        Me.LabelControl88.Text = "Column Width:"
        '
        'LabelControl89
        '
        Me.LabelControl89.Location = New System.Drawing.Point(7, 12)
        Me.LabelControl89.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl89.Name = "LabelControl89"
    End Sub

End Class
