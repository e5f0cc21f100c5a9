Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbols))
        '
        'LabelControl89
        '
        Me.LabelControl89.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl89.TabIndex = 0
        Me.LabelControl89.Text = "Column 2"
        '
        'F6
        '
        Me.F6.Controls.Add(Me.seColWidth6)
        Me.F6.Controls.Add(Me.cbColumn6)
        Me.F6.Controls.Add(Me.LabelControl90)
        Me.F6.Controls.Add(Me.LabelControl91)
        Me.F6.Location = New System.Drawing.Point(559, 31)
        Me.F6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F6.Name = "F6"
        Me.F6.Size = New System.Drawing.Size(104, 123)
        Me.F6.TabIndex = 30
        '
        'seColWidth6
        '
        Me.seColWidth6.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth6.Location = New System.Drawing.Point(7, 84)
        Me.seColWidth6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth6.Name = "seColWidth6"
        Me.seColWidth6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth6.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth6.TabIndex = 12
        '
        'cbColumn6
        '
        Me.cbColumn6.Location = New System.Drawing.Point(7, 30)
        Me.cbColumn6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn6.Name = "cbColumn6"
        Me.cbColumn6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn6.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn6.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn6.TabIndex = 11
        '
        'LabelControl90
        '
        Me.LabelControl90.Location = New System.Drawing.Point(9, 65)
        Me.LabelControl90.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl90.Name = "LabelControl90"
        Me.LabelControl90.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl90.TabIndex = 23
        Me.LabelControl90.Text = "Column Width:"
        '
        'LabelControl91
        '
        Me.LabelControl91.Location = New System.Drawing.Point(9, 11)
        Me.LabelControl91.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl91.Name = "LabelControl91"
        Me.LabelControl91.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl91.TabIndex = 24
        Me.LabelControl91.Text = "Column 6"
        '
        'F5
        '
        Me.F5.Controls.Add(Me.seColWidth5)
        Me.F5.Controls.Add(Me.cbColumn5)
        Me.F5.Controls.Add(Me.LabelControl92)
        Me.F5.Controls.Add(Me.LabelControl93)
        Me.F5.Location = New System.Drawing.Point(448, 31)
        Me.F5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F5.Name = "F5"
        Me.F5.Size = New System.Drawing.Size(104, 123)
        Me.F5.TabIndex = 29
        '
        'seColWidth5
        '
        Me.seColWidth5.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth5.Location = New System.Drawing.Point(7, 84)
        Me.seColWidth5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth5.Name = "seColWidth5"
        Me.seColWidth5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth5.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth5.TabIndex = 10
        '
        'cbColumn5
        '
        Me.cbColumn5.Location = New System.Drawing.Point(7, 30)
        Me.cbColumn5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn5.Name = "cbColumn5"
        Me.cbColumn5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn5.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn5.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn5.TabIndex = 9
        '
        'LabelControl92
        '
        Me.LabelControl92.Location = New System.Drawing.Point(9, 65)
        Me.LabelControl92.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl92.Name = "LabelControl92"
        Me.LabelControl92.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl92.TabIndex = 19
        Me.LabelControl92.Text = "Column Width:"
        '
        'LabelControl93
        '
        Me.LabelControl93.Location = New System.Drawing.Point(9, 11)
        Me.LabelControl93.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl93.Name = "LabelControl93"
        Me.LabelControl93.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl93.TabIndex = 20
        Me.LabelControl93.Text = "Column 5"
        '
        'F4
        '
        Me.F4.Controls.Add(Me.seColWidth4)
        Me.F4.Controls.Add(Me.cbColumn4)
        Me.F4.Controls.Add(Me.LabelControl94)
        Me.F4.Controls.Add(Me.LabelControl95)
        Me.F4.Location = New System.Drawing.Point(337, 31)
        Me.F4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F4.Name = "F4"
        Me.F4.Size = New System.Drawing.Size(104, 123)
        Me.F4.TabIndex = 28
        '
        'seColWidth4
        '
        Me.seColWidth4.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth4.Location = New System.Drawing.Point(7, 84)
        Me.seColWidth4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth4.Name = "seColWidth4"
        Me.seColWidth4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth4.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth4.TabIndex = 8
        '
        'cbColumn4
        '
        Me.cbColumn4.Location = New System.Drawing.Point(7, 30)
        Me.cbColumn4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn4.Name = "cbColumn4"
        Me.cbColumn4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn4.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn4.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn4.TabIndex = 7
        '
        'LabelControl94
        '
        Me.LabelControl94.Location = New System.Drawing.Point(9, 65)
        Me.LabelControl94.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl94.Name = "LabelControl94"
        Me.LabelControl94.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl94.TabIndex = 15
        Me.LabelControl94.Text = "Column Width:"
        '
        'LabelControl95
        '
        Me.LabelControl95.Location = New System.Drawing.Point(9, 11)
        Me.LabelControl95.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl95.Name = "LabelControl95"
        Me.LabelControl95.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl95.TabIndex = 16
        Me.LabelControl95.Text = "Column 4"
        '
        'F3
        '
        Me.F3.Controls.Add(Me.seColWidth3)
        Me.F3.Controls.Add(Me.cbColumn3)
        Me.F3.Controls.Add(Me.LabelControl96)
        Me.F3.Controls.Add(Me.LabelControl97)
        Me.F3.Location = New System.Drawing.Point(228, 30)
        Me.F3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.F3.Name = "F3"
        Me.F3.Size = New System.Drawing.Size(104, 123)
        Me.F3.TabIndex = 27
        '
        'seColWidth3
        '
        Me.seColWidth3.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seColWidth3.Location = New System.Drawing.Point(7, 85)
        Me.seColWidth3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seColWidth3.Name = "seColWidth3"
        Me.seColWidth3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seColWidth3.Size = New System.Drawing.Size(90, 22)
        Me.seColWidth3.TabIndex = 6
        '
        'cbColumn3
        '
        Me.cbColumn3.Location = New System.Drawing.Point(7, 31)
        Me.cbColumn3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbColumn3.Name = "cbColumn3"
        Me.cbColumn3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbColumn3.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbColumn3.Size = New System.Drawing.Size(90, 22)
        Me.cbColumn3.TabIndex = 5
        '
        'LabelControl96
        '
        Me.LabelControl96.Location = New System.Drawing.Point(10, 66)
        Me.LabelControl96.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl96.Name = "LabelControl96"
        Me.LabelControl96.Size = New System.Drawing.Size(85, 16)
        Me.LabelControl96.TabIndex = 11
        Me.LabelControl96.Text = "Column Width:"
        '
        'LabelControl97
        '
        Me.LabelControl97.Location = New System.Drawing.Point(10, 12)
        Me.LabelControl97.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl97.Name = "LabelControl97"
        Me.LabelControl97.Size = New System.Drawing.Size(54, 16)
        Me.LabelControl97.TabIndex = 12
        Me.LabelControl97.Text = "Column 3"
        '
        'grpPIBand
        '
        Me.grpPIBand.Controls.Add(Me.chkShowPrefix)
        Me.grpPIBand.Controls.Add(Me.cmdtsymPI)
        Me.grpPIBand.Controls.Add(Me.LabelControl9)
        Me.grpPIBand.Controls.Add(Me.tbPISymbolPI)
        Me.grpPIBand.Controls.Add(Me.cbShowStationspi)
        Me.grpPIBand.Controls.Add(Me.tbOffSuffixPI)
        Me.grpPIBand.Controls.Add(Me.btnRefreshPI)
        Me.grpPIBand.Controls.Add(Me.tbrsuffixPI)
        Me.grpPIBand.Controls.Add(Me.GroupControl9)
        Me.grpPIBand.Controls.Add(Me.tbStaPrecPI)
        Me.grpPIBand.Controls.Add(Me.cbleaderpi)
        Me.grpPIBand.Controls.Add(Me.CbTextStylePI)
        Me.grpPIBand.Controls.Add(Me.cbSpacespi)
        Me.grpPIBand.Controls.Add(Me.LabelControl11)
        Me.grpPIBand.Controls.Add(Me.CbPIDropSSpi)
        Me.grpPIBand.Controls.Add(Me.LabelControl10)
        Me.grpPIBand.Controls.Add(Me.cbFormatPI)
        Me.grpPIBand.Controls.Add(Me.LabelControl8)
        Me.grpPIBand.Controls.Add(Me.cbIncludeDefpi)
        Me.grpPIBand.Controls.Add(Me.cbUnderlinepi)
        Me.grpPIBand.Location = New System.Drawing.Point(-1, 6)
        Me.grpPIBand.Name = "grpPIBand"
        Me.grpPIBand.Size = New System.Drawing.Size(711, 312)
        Me.grpPIBand.TabIndex = 3
        Me.grpPIBand.Text = "PI band"
        '
        'chkShowPrefix
        '
        Me.chkShowPrefix.EditValue = True
        Me.chkShowPrefix.Location = New System.Drawing.Point(25, 85)
        Me.chkShowPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkShowPrefix.Name = "chkShowPrefix"
        Me.chkShowPrefix.Properties.Caption = "Show Prefix  (default used if no Custom set)"
        Me.chkShowPrefix.Size = New System.Drawing.Size(295, 20)
        Me.chkShowPrefix.TabIndex = 51
        '
        'cmdtsymPI
        '
        Me.cmdtsymPI.Location = New System.Drawing.Point(28, 43)
        Me.cmdtsymPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdtsymPI.Name = "cmdtsymPI"
        Me.cmdtsymPI.Size = New System.Drawing.Size(87, 23)
        Me.cmdtsymPI.TabIndex = 32
        Me.cmdtsymPI.Text = "Text Style"
        '
        'LabelControl9
        '
        Me.LabelControl9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl9.Location = New System.Drawing.Point(455, 268)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(100, 16)
        Me.LabelControl9.TabIndex = 50
        Me.LabelControl9.Text = "Station Precision:"
        '
        'tbPISymbolPI
        '
        Me.tbPISymbolPI.Location = New System.Drawing.Point(122, 115)
        Me.tbPISymbolPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbPISymbolPI.Name = "tbPISymbolPI"
        Me.tbPISymbolPI.Size = New System.Drawing.Size(184, 22)
        Me.tbPISymbolPI.TabIndex = 35
        '
        'cbShowStationspi
        '
        Me.cbShowStationspi.Location = New System.Drawing.Point(430, 237)
        Me.cbShowStationspi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbShowStationspi.Name = "cbShowStationspi"
        Me.cbShowStationspi.Properties.Caption = "Show Stations"
        Me.cbShowStationspi.Size = New System.Drawing.Size(104, 20)
        Me.cbShowStationspi.TabIndex = 47
        '
        'tbOffSuffixPI
        '
        Me.tbOffSuffixPI.Location = New System.Drawing.Point(122, 147)
        Me.tbOffSuffixPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbOffSuffixPI.Name = "tbOffSuffixPI"
        Me.tbOffSuffixPI.Size = New System.Drawing.Size(184, 22)
        Me.tbOffSuffixPI.TabIndex = 36
        '
        'btnRefreshPI
        '
        Me.btnRefreshPI.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshPI.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshPI.Image = CType(resources.GetObject("btnRefreshPI.Image"), System.Drawing.Image)
        Me.btnRefreshPI.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshPI.Location = New System.Drawing.Point(314, 43)
        Me.btnRefreshPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefreshPI.Name = "btnRefreshPI"
        Me.btnRefreshPI.Size = New System.Drawing.Size(27, 22)
        Me.btnRefreshPI.TabIndex = 34
        Me.btnRefreshPI.ToolTip = "Refresh Text Style"
        '
        'tbrsuffixPI
        '
        Me.tbrsuffixPI.Location = New System.Drawing.Point(122, 179)
        Me.tbrsuffixPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbrsuffixPI.Name = "tbrsuffixPI"
        Me.tbrsuffixPI.Size = New System.Drawing.Size(184, 22)
        Me.tbrsuffixPI.TabIndex = 40
        '
        'GroupControl9
        '
        Me.GroupControl9.Controls.Add(Me.CmdInsertTablepi)
        Me.GroupControl9.Controls.Add(Me.cbInsertPITablepi)
        Me.GroupControl9.Controls.Add(Me.cbpitableonlypi)
        Me.GroupControl9.Location = New System.Drawing.Point(28, 210)
        Me.GroupControl9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl9.Name = "GroupControl9"
        Me.GroupControl9.Size = New System.Drawing.Size(292, 91)
        Me.GroupControl9.TabIndex = 49
        Me.GroupControl9.Text = "PI Table"
        '
        'CmdInsertTablepi
        '
        Me.CmdInsertTablepi.Location = New System.Drawing.Point(55, 32)
        Me.CmdInsertTablepi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdInsertTablepi.Name = "CmdInsertTablepi"
        Me.CmdInsertTablepi.Size = New System.Drawing.Size(87, 23)
        Me.CmdInsertTablepi.TabIndex = 0
        Me.CmdInsertTablepi.Text = "Insert Table"
        '
        'cbInsertPITablepi
        '
        Me.cbInsertPITablepi.Location = New System.Drawing.Point(29, 34)
        Me.cbInsertPITablepi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbInsertPITablepi.Name = "cbInsertPITablepi"
        Me.cbInsertPITablepi.Properties.Caption = ""
        Me.cbInsertPITablepi.Size = New System.Drawing.Size(113, 19)
        Me.cbInsertPITablepi.TabIndex = 5
        '
        'cbpitableonlypi
        '
        Me.cbpitableonlypi.Location = New System.Drawing.Point(65, 64)
        Me.cbpitableonlypi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbpitableonlypi.Name = "cbpitableonlypi"
        Me.cbpitableonlypi.Properties.Caption = "Insert Table Only"
        Me.cbpitableonlypi.Size = New System.Drawing.Size(128, 20)
        Me.cbpitableonlypi.TabIndex = 1
        '
        'tbStaPrecPI
        '
        Me.tbStaPrecPI.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbStaPrecPI.Enabled = False
        Me.tbStaPrecPI.Location = New System.Drawing.Point(558, 264)
        Me.tbStaPrecPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbStaPrecPI.Name = "tbStaPrecPI"
        Me.tbStaPrecPI.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbStaPrecPI.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.tbStaPrecPI.Size = New System.Drawing.Size(63, 22)
        Me.tbStaPrecPI.TabIndex = 48
        '
        'cbleaderpi
        '
        Me.cbleaderpi.Location = New System.Drawing.Point(430, 206)
        Me.cbleaderpi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbleaderpi.Name = "cbleaderpi"
        Me.cbleaderpi.Properties.Caption = "Draw Leaders"
        Me.cbleaderpi.Size = New System.Drawing.Size(104, 20)
        Me.cbleaderpi.TabIndex = 46
        '
        'CbTextStylePI
        '
        Me.CbTextStylePI.Location = New System.Drawing.Point(122, 43)
        Me.CbTextStylePI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbTextStylePI.Name = "CbTextStylePI"
        Me.CbTextStylePI.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbTextStylePI.Properties.NullText = "Select Text Style"
        Me.CbTextStylePI.Properties.NullValuePrompt = "Select Text Style"
        Me.CbTextStylePI.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbTextStylePI.Size = New System.Drawing.Size(184, 22)
        Me.CbTextStylePI.TabIndex = 33
        '
        'cbSpacespi
        '
        Me.cbSpacespi.Location = New System.Drawing.Point(430, 174)
        Me.cbSpacespi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbSpacespi.Name = "cbSpacespi"
        Me.cbSpacespi.Properties.Caption = "Include Spaces"
        Me.cbSpacespi.Size = New System.Drawing.Size(115, 20)
        Me.cbSpacespi.TabIndex = 45
        '
        'LabelControl11
        '
        Me.LabelControl11.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl11.Location = New System.Drawing.Point(32, 119)
        Me.LabelControl11.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(84, 16)
        Me.LabelControl11.TabIndex = 37
        Me.LabelControl11.Text = "Custom Prefix:"
        '
        'CbPIDropSSpi
        '
        Me.CbPIDropSSpi.Location = New System.Drawing.Point(430, 141)
        Me.CbPIDropSSpi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPIDropSSpi.Name = "CbPIDropSSpi"
        Me.CbPIDropSSpi.Properties.Caption = "Drop Seconds"
        Me.CbPIDropSSpi.Size = New System.Drawing.Size(104, 20)
        Me.CbPIDropSSpi.TabIndex = 44
        '
        'LabelControl10
        '
        Me.LabelControl10.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl10.Location = New System.Drawing.Point(52, 152)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl10.TabIndex = 38
        Me.LabelControl10.Text = "Left Suffix:"
        '
        'cbFormatPI
        '
        Me.cbFormatPI.Location = New System.Drawing.Point(430, 110)
        Me.cbFormatPI.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbFormatPI.Name = "cbFormatPI"
        Me.cbFormatPI.Properties.Caption = "Format DD.MMSS"
        Me.cbFormatPI.Size = New System.Drawing.Size(132, 20)
        Me.cbFormatPI.TabIndex = 43
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl8.Location = New System.Drawing.Point(45, 186)
        Me.LabelControl8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl8.TabIndex = 39
        Me.LabelControl8.Text = "Right Suffix:"
        '
        'cbIncludeDefpi
        '
        Me.cbIncludeDefpi.Location = New System.Drawing.Point(430, 78)
        Me.cbIncludeDefpi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbIncludeDefpi.Name = "cbIncludeDefpi"
        Me.cbIncludeDefpi.Properties.Caption = "Include Deflection at PI"
        Me.cbIncludeDefpi.Size = New System.Drawing.Size(170, 20)
        Me.cbIncludeDefpi.TabIndex = 42
        '
        'cbUnderlinepi
        '
        Me.cbUnderlinepi.Location = New System.Drawing.Point(430, 46)
        Me.cbUnderlinepi.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbUnderlinepi.Name = "cbUnderlinepi"
        Me.cbUnderlinepi.Properties.Caption = "Underline PI's"
        Me.cbUnderlinepi.Size = New System.Drawing.Size(104, 20)
        Me.cbUnderlinepi.TabIndex = 41
        '
        'pageEnvironmental
        '
        Me.pageEnvironmental.Controls.Add(Me.PanelControl5)
        Me.pageEnvironmental.Name = "pageEnvironmental"
        Me.pageEnvironmental.PageEnabled = False
        Me.pageEnvironmental.PageVisible = False
        Me.pageEnvironmental.Size = New System.Drawing.Size(733, 698)
        Me.pageEnvironmental.Text = "Environmental"
        '
        'PanelControl5
        '
        Me.PanelControl5.Controls.Add(Me.GroupControl39)
        Me.PanelControl5.Controls.Add(Me.LabelControl71)
        Me.PanelControl5.Controls.Add(Me.LabelControl72)
        Me.PanelControl5.Controls.Add(Me.CheckEdit14)
        Me.PanelControl5.Controls.Add(Me.LabelControl73)
        Me.PanelControl5.Controls.Add(Me.tbMinLength)
        Me.PanelControl5.Controls.Add(Me.CheckEdit15)
        Me.PanelControl5.Controls.Add(Me.SpinEdit3)
        Me.PanelControl5.Controls.Add(Me.LabelControl74)
        Me.PanelControl5.Controls.Add(Me.SpinEdit4)
        Me.PanelControl5.Controls.Add(Me.CheckEdit16)
        Me.PanelControl5.Controls.Add(Me.SpinEdit5)
        Me.PanelControl5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl5.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl5.Name = "PanelControl5"
        Me.PanelControl5.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl5.TabIndex = 2
        '
        'GroupControl39
        '
        Me.GroupControl39.Controls.Add(Me.EnvirDataRow_Ctrl1)
        Me.GroupControl39.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupControl39.Location = New System.Drawing.Point(2, 131)
        Me.GroupControl39.Name = "GroupControl39"
        Me.GroupControl39.Size = New System.Drawing.Size(729, 565)
        Me.GroupControl39.TabIndex = 18
        Me.GroupControl39.Text = "  Prefix          Field               Suffix             Text Style                                                        Circle Layer"
        '
        'EnvirDataRow_Ctrl1
        '
        Me.EnvirDataRow_Ctrl1.Location = New System.Drawing.Point(7, 32)
        Me.EnvirDataRow_Ctrl1.Margin = New System.Windows.Forms.Padding(5)
        Me.EnvirDataRow_Ctrl1.Name = "EnvirDataRow_Ctrl1"
        Me.EnvirDataRow_Ctrl1.Size = New System.Drawing.Size(715, 31)
        Me.EnvirDataRow_Ctrl1.TabIndex = 1
        Me.EnvirDataRow_Ctrl1.Tag = "1"
        '
        'LabelControl71
        '
        Me.LabelControl71.Location = New System.Drawing.Point(26, 27)
        Me.LabelControl71.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl71.Name = "LabelControl71"
        Me.LabelControl71.Size = New System.Drawing.Size(95, 16)
        Me.LabelControl71.TabIndex = 8
        Me.LabelControl71.Text = "Number of Rows"
        '
        'LabelControl72
        '
        Me.LabelControl72.Location = New System.Drawing.Point(150, 91)
        Me.LabelControl72.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl72.Name = "LabelControl72"
        Me.LabelControl72.Size = New System.Drawing.Size(98, 16)
        Me.LabelControl72.TabIndex = 12
        Me.LabelControl72.Text = "Length Precision:"
        '
        'CheckEdit14
        '
        Me.CheckEdit14.Location = New System.Drawing.Point(363, 88)
        Me.CheckEdit14.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit14.Name = "CheckEdit14"
        Me.CheckEdit14.Properties.Caption = "Show Plan View"
        Me.CheckEdit14.Size = New System.Drawing.Size(126, 20)
        Me.CheckEdit14.TabIndex = 17
        Me.CheckEdit14.Visible = False
        '
        'LabelControl73
        '
        Me.LabelControl73.Location = New System.Drawing.Point(181, 59)
        Me.LabelControl73.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl73.Name = "LabelControl73"
        Me.LabelControl73.Size = New System.Drawing.Size(65, 16)
        Me.LabelControl73.TabIndex = 13
        Me.LabelControl73.Text = "Max Chars:"
        '
        'tbMinLength
        '
        Me.tbMinLength.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMinLength.Location = New System.Drawing.Point(252, 24)
        Me.tbMinLength.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbMinLength.Name = "tbMinLength"
        Me.tbMinLength.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMinLength.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.tbMinLength.Size = New System.Drawing.Size(90, 22)
        Me.tbMinLength.TabIndex = 9
        '
        'CheckEdit15
        '
        Me.CheckEdit15.Location = New System.Drawing.Point(363, 24)
        Me.CheckEdit15.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit15.Name = "CheckEdit15"
        Me.CheckEdit15.Properties.Caption = "Show Stations"
        Me.CheckEdit15.Size = New System.Drawing.Size(113, 20)
        Me.CheckEdit15.TabIndex = 14
        '
        'SpinEdit3
        '
        Me.SpinEdit3.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit3.Location = New System.Drawing.Point(252, 88)
        Me.SpinEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit3.Name = "SpinEdit3"
        Me.SpinEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit3.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.SpinEdit3.Properties.IsFloatValue = False
        Me.SpinEdit3.Properties.Mask.EditMask = "N00"
        Me.SpinEdit3.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.SpinEdit3.Size = New System.Drawing.Size(90, 22)
        Me.SpinEdit3.TabIndex = 11
        Me.SpinEdit3.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl74
        '
        Me.LabelControl74.Location = New System.Drawing.Point(175, 27)
        Me.LabelControl74.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl74.Name = "LabelControl74"
        Me.LabelControl74.Size = New System.Drawing.Size(71, 16)
        Me.LabelControl74.TabIndex = 15
        Me.LabelControl74.Text = "Min. Length:"
        '
        'SpinEdit4
        '
        Me.SpinEdit4.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit4.Location = New System.Drawing.Point(31, 51)
        Me.SpinEdit4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit4.Name = "SpinEdit4"
        Me.SpinEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit4.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.SpinEdit4.Properties.IsFloatValue = False
        Me.SpinEdit4.Properties.Mask.EditMask = "N00"
        Me.SpinEdit4.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEdit4.Properties.NullText = "0"
        Me.SpinEdit4.Properties.NullValuePrompt = "Select Number of lines of data"
        Me.SpinEdit4.Properties.NullValuePromptShowForEmptyValue = True
        Me.SpinEdit4.Size = New System.Drawing.Size(59, 22)
        Me.SpinEdit4.TabIndex = 7
        Me.SpinEdit4.ToolTip = "Number of Environmental data row to display in the Ownsership band."
        Me.SpinEdit4.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.SpinEdit4.ToolTipTitle = "data rows"
        '
        'CheckEdit16
        '
        Me.CheckEdit16.Location = New System.Drawing.Point(363, 56)
        Me.CheckEdit16.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEdit16.Name = "CheckEdit16"
        Me.CheckEdit16.Properties.Caption = "Force Uppercase"
        Me.CheckEdit16.Size = New System.Drawing.Size(126, 20)
        Me.CheckEdit16.TabIndex = 16
        '
        'SpinEdit5
        '
        Me.SpinEdit5.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit5.Location = New System.Drawing.Point(252, 56)
        Me.SpinEdit5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEdit5.Name = "SpinEdit5"
        Me.SpinEdit5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit5.Properties.IsFloatValue = False
        Me.SpinEdit5.Properties.Mask.EditMask = "N00"
        Me.SpinEdit5.Properties.MaxValue = New Decimal(New Integer() {400, 0, 0, 0})
        Me.SpinEdit5.Size = New System.Drawing.Size(90, 22)
        Me.SpinEdit5.TabIndex = 10
        Me.SpinEdit5.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'pageMatchlines
        '
        Me.pageMatchlines.Controls.Add(Me.PanelControl2)
        Me.pageMatchlines.Name = "pageMatchlines"
        Me.pageMatchlines.PageEnabled = False
        Me.pageMatchlines.PageVisible = False
        Me.pageMatchlines.Size = New System.Drawing.Size(733, 698)
        Me.pageMatchlines.Text = "Matchlines"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GroupControl6)
        Me.PanelControl2.Controls.Add(Me.GroupControl2)
        Me.PanelControl2.Controls.Add(Me.GroupControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(733, 698)
        Me.PanelControl2.TabIndex = 0
        '
        'GroupControl6
        '
        Me.GroupControl6.Controls.Add(Me.LabelControl5)
        Me.GroupControl6.Controls.Add(Me.tbMPPrec)
        Me.GroupControl6.Controls.Add(Me.lbMlType)
        Me.GroupControl6.Controls.Add(Me.ObHwy)
        Me.GroupControl6.Controls.Add(Me.ObRR)
        Me.GroupControl6.Controls.Add(Me.LbMpLayer)
        Me.GroupControl6.Controls.Add(Me.cbMilePost)
        Me.GroupControl6.Controls.Add(Me.tbMPSymbol)
        Me.GroupControl6.Controls.Add(Me.cmdMPSymbol)
        Me.GroupControl6.Location = New System.Drawing.Point(3, 480)
        Me.GroupControl6.Name = "GroupControl6"
        Me.GroupControl6.Size = New System.Drawing.Size(727, 207)
        Me.GroupControl6.TabIndex = 2
        Me.GroupControl6.Text = "Mile / KP Post"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(25, 146)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(56, 16)
        Me.LabelControl5.TabIndex = 35
        Me.LabelControl5.Text = "Precision:"
        '
        'tbMPPrec
        '
        Me.tbMPPrec.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbMPPrec.Location = New System.Drawing.Point(94, 140)
        Me.tbMPPrec.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMPPrec.Name = "tbMPPrec"
        Me.tbMPPrec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMPPrec.Size = New System.Drawing.Size(133, 22)
        Me.tbMPPrec.TabIndex = 30
        '
        'lbMlType
        '
        Me.lbMlType.Location = New System.Drawing.Point(48, 174)
        Me.lbMlType.Margin = New System.Windows.Forms.Padding(4)
        Me.lbMlType.Name = "lbMlType"
        Me.lbMlType.Size = New System.Drawing.Size(33, 16)
        Me.lbMlType.TabIndex = 34
        Me.lbMlType.Text = "Type:"
        '
        'ObHwy
        '
        Me.ObHwy.AutoSize = True
        Me.ObHwy.Location = New System.Drawing.Point(200, 172)
        Me.ObHwy.Margin = New System.Windows.Forms.Padding(4)
        Me.ObHwy.Name = "ObHwy"
        Me.ObHwy.Size = New System.Drawing.Size(81, 21)
        Me.ObHwy.TabIndex = 32
        Me.ObHwy.Text = "Highway"
        Me.ObHwy.UseVisualStyleBackColor = True
        '
        'ObRR
        '
        Me.ObRR.AutoSize = True
        Me.ObRR.Checked = True
        Me.ObRR.Location = New System.Drawing.Point(93, 173)
        Me.ObRR.Margin = New System.Windows.Forms.Padding(4)
        Me.ObRR.Name = "ObRR"
        Me.ObRR.Size = New System.Drawing.Size(77, 21)
        Me.ObRR.TabIndex = 31
        Me.ObRR.TabStop = True
        Me.ObRR.Text = "Railroad"
        Me.ObRR.UseVisualStyleBackColor = True
        '
        'LbMpLayer
        '
        Me.LbMpLayer.Location = New System.Drawing.Point(45, 111)
        Me.LbMpLayer.Margin = New System.Windows.Forms.Padding(4)
        Me.LbMpLayer.Name = "LbMpLayer"
        Me.LbMpLayer.Size = New System.Drawing.Size(36, 16)
        Me.LbMpLayer.TabIndex = 33
        Me.LbMpLayer.Text = "Layer:"
        '
        'cbMilePost
        '
        Me.cbMilePost.Location = New System.Drawing.Point(94, 41)
        Me.cbMilePost.Margin = New System.Windows.Forms.Padding(4)
        Me.cbMilePost.Name = "cbMilePost"
        Me.cbMilePost.Properties.Caption = "Show Milepost / KP "
        Me.cbMilePost.Properties.LookAndFeel.SkinName = "Black"
        Me.cbMilePost.Size = New System.Drawing.Size(229, 20)
        Me.cbMilePost.TabIndex = 27
        '
        'tbMPSymbol
        '
        Me.tbMPSymbol.Enabled = False
        Me.tbMPSymbol.Location = New System.Drawing.Point(94, 72)
        Me.tbMPSymbol.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMPSymbol.Name = "tbMPSymbol"
        Me.tbMPSymbol.Properties.LookAndFeel.SkinName = "Black"
        Me.tbMPSymbol.Size = New System.Drawing.Size(352, 22)
        Me.tbMPSymbol.TabIndex = 29
        '
        'cmdMPSymbol
        '
        Me.cmdMPSymbol.Location = New System.Drawing.Point(14, 72)
        Me.cmdMPSymbol.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdMPSymbol.Name = "cmdMPSymbol"
        Me.cmdMPSymbol.Size = New System.Drawing.Size(72, 23)
        Me.cmdMPSymbol.TabIndex = 28
        Me.cmdMPSymbol.Text = "Symbol"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.GroupControl5)
        Me.GroupControl2.Controls.Add(Me.GroupControl3)
        Me.GroupControl2.Location = New System.Drawing.Point(3, 173)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(725, 301)
        Me.GroupControl2.TabIndex = 1
        Me.GroupControl2.Text = "Text"
        '
        'GroupControl5
        '
        Me.GroupControl5.Controls.Add(Me.cbappend)
        Me.GroupControl5.Controls.Add(Me.cbLine2)
        Me.GroupControl5.Controls.Add(Me.tbML2Prefix)
        Me.GroupControl5.Controls.Add(Me.LblMlPrefix2)
        Me.GroupControl5.Location = New System.Drawing.Point(6, 172)
        Me.GroupControl5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl5.Name = "GroupControl5"
        Me.GroupControl5.Size = New System.Drawing.Size(713, 117)
        Me.GroupControl5.TabIndex = 7
        Me.GroupControl5.Text = "Second Line Text Options"
        '
        'cbappend
        '
        Me.cbappend.Location = New System.Drawing.Point(23, 64)
        Me.cbappend.Margin = New System.Windows.Forms.Padding(4)
        Me.cbappend.Name = "cbappend"
        Me.cbappend.Properties.Caption = "Append Second Line"
        Me.cbappend.Properties.LookAndFeel.SkinName = "Black"
        Me.cbappend.Size = New System.Drawing.Size(180, 20)
        Me.cbappend.TabIndex = 1
        '
        'cbLine2
        '
        Me.cbLine2.Location = New System.Drawing.Point(7, 36)
        Me.cbLine2.Margin = New System.Windows.Forms.Padding(4)
        Me.cbLine2.Name = "cbLine2"
        Me.cbLine2.Properties.Caption = "Show Previous/Next Sheet Name"
        Me.cbLine2.Properties.LookAndFeel.SkinName = "Black"
        Me.cbLine2.Size = New System.Drawing.Size(259, 20)
        Me.cbLine2.TabIndex = 0
        '
        'tbML2Prefix
        '
        Me.tbML2Prefix.Location = New System.Drawing.Point(226, 86)
        Me.tbML2Prefix.Margin = New System.Windows.Forms.Padding(4)
        Me.tbML2Prefix.Name = "tbML2Prefix"
        Me.tbML2Prefix.Properties.LookAndFeel.SkinName = "Black"
        Me.tbML2Prefix.Size = New System.Drawing.Size(212, 22)
        Me.tbML2Prefix.TabIndex = 2
        '
        'LblMlPrefix2
        '
        Me.LblMlPrefix2.Location = New System.Drawing.Point(21, 90)
        Me.LblMlPrefix2.Margin = New System.Windows.Forms.Padding(4)
        Me.LblMlPrefix2.Name = "LblMlPrefix2"
        Me.LblMlPrefix2.Size = New System.Drawing.Size(197, 16)
        Me.LblMlPrefix2.TabIndex = 1
        Me.LblMlPrefix2.Text = " Previous/Next Sheet Name Prefix:"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.cbPlusStations)
        Me.GroupControl3.Controls.Add(Me.GrpTextStyle)
        Me.GroupControl3.Controls.Add(Me.LblMlprefix)
        Me.GroupControl3.Controls.Add(Me.tbMLPrefix)
        Me.GroupControl3.Controls.Add(Me.Cbline1)
        Me.GroupControl3.Location = New System.Drawing.Point(6, 28)
        Me.GroupControl3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(713, 138)
        Me.GroupControl3.TabIndex = 6
        Me.GroupControl3.Text = "Station Options"
        '
        'cbPlusStations
        '
        Me.cbPlusStations.EditValue = True
        Me.cbPlusStations.Location = New System.Drawing.Point(112, 38)
        Me.cbPlusStations.Margin = New System.Windows.Forms.Padding(4)
        Me.cbPlusStations.Name = "cbPlusStations"
        Me.cbPlusStations.Properties.Caption = "Plus Stations (0+00)"
        Me.cbPlusStations.Properties.LookAndFeel.SkinName = "Black"
        Me.cbPlusStations.Size = New System.Drawing.Size(259, 20)
        Me.cbPlusStations.TabIndex = 3
        '
        'GrpTextStyle
        '
        Me.GrpTextStyle.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GrpTextStyle.Controls.Add(Me.btnRefreshText)
        Me.GrpTextStyle.Controls.Add(Me.CmdTextStyle)
        Me.GrpTextStyle.Controls.Add(Me.CbTextStyle)
        Me.GrpTextStyle.Location = New System.Drawing.Point(7, 61)
        Me.GrpTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpTextStyle.Name = "GrpTextStyle"
        Me.GrpTextStyle.Size = New System.Drawing.Size(469, 38)
        Me.GrpTextStyle.TabIndex = 1
        Me.GrpTextStyle.Text = "GrpTextStyle"
        '
        'btnRefreshText
        '
        Me.btnRefreshText.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefreshText.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnRefreshText.Image = CType(resources.GetObject("btnRefreshText.Image"), System.Drawing.Image)
        Me.btnRefreshText.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefreshText.Location = New System.Drawing.Point(421, 8)
        Me.btnRefreshText.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRefreshText.Name = "btnRefreshText"
        Me.btnRefreshText.Size = New System.Drawing.Size(31, 22)
        Me.btnRefreshText.TabIndex = 2
        '
        'CmdTextStyle
        '
        Me.CmdTextStyle.Location = New System.Drawing.Point(16, 8)
        Me.CmdTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdTextStyle.Name = "CmdTextStyle"
        Me.CmdTextStyle.Size = New System.Drawing.Size(100, 23)
        Me.CmdTextStyle.TabIndex = 0
        Me.CmdTextStyle.Text = "Text Style"
        '
        'CbTextStyle
        '
        Me.CbTextStyle.Location = New System.Drawing.Point(124, 8)
        Me.CbTextStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.CbTextStyle.Name = "CbTextStyle"
        Me.CbTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbTextStyle.Properties.NullText = "Select Text Style"
        Me.CbTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.CbTextStyle.Properties.NullValuePromptShowForEmptyValue = True
        Me.CbTextStyle.Size = New System.Drawing.Size(289, 22)
        Me.CbTextStyle.TabIndex = 1
        Me.CbTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
    End Sub

End Class
