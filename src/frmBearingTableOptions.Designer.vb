<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBearingTableOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbobearingtableLabelType = New System.Windows.Forms.ComboBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.grdTblColumns = New System.Windows.Forms.DataGridView()
        Me.isIncluded = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colwidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.coljustifystr = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.nummaxlines = New System.Windows.Forms.NumericUpDown()
        Me.numgap = New DevExpress.XtraEditors.SpinEdit()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboOverflow = New DevExpress.XtraEditors.LookUpEdit()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.radmaxlines = New System.Windows.Forms.RadioButton()
        Me.radunlimitedlines = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdsetbtloc = New System.Windows.Forms.Button()
        Me.btlocy = New DevExpress.XtraEditors.TextEdit()
        Me.btlocx = New DevExpress.XtraEditors.TextEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.numItemTextSize = New DevExpress.XtraEditors.SpinEdit()
        Me.cboitemstyle = New DevExpress.XtraEditors.LookUpEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.numHeaderTextSize = New DevExpress.XtraEditors.SpinEdit()
        Me.cbobearingtableheaderstyle = New DevExpress.XtraEditors.LookUpEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbotablelayer = New Skyline.Layer_Ctrl()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.grdTblColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.nummaxlines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numgap.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboOverflow.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.btlocy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btlocx.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numItemTextSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboitemstyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numHeaderTextSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbobearingtableheaderstyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbobearingtableLabelType)
        Me.GroupBox1.Controls.Add(Me.cbotablelayer)
        Me.GroupBox1.Controls.Add(Me.cmdClose)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(812, 465)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Table Properties"
        '
        'cbobearingtableLabelType
        '
        Me.cbobearingtableLabelType.DisplayMember = "TableType"
        Me.cbobearingtableLabelType.FormattingEnabled = True
        Me.cbobearingtableLabelType.Items.AddRange(New Object() {"Alpha", "Numeric"})
        Me.cbobearingtableLabelType.Location = New System.Drawing.Point(133, 34)
        Me.cbobearingtableLabelType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbobearingtableLabelType.Name = "cbobearingtableLabelType"
        Me.cbobearingtableLabelType.Size = New System.Drawing.Size(256, 24)
        Me.cbobearingtableLabelType.TabIndex = 14
        Me.cbobearingtableLabelType.ValueMember = "TableType"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(381, 430)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(119, 30)
        Me.cmdClose.TabIndex = 12
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.grdTblColumns)
        Me.GroupBox6.Location = New System.Drawing.Point(43, 438)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox6.Size = New System.Drawing.Size(752, 203)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Table Columns"
        Me.GroupBox6.Visible = False
        '
        'grdTblColumns
        '
        Me.grdTblColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdTblColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.isIncluded, Me.colname, Me.colwidth, Me.coljustifystr})
        Me.grdTblColumns.Location = New System.Drawing.Point(19, 27)
        Me.grdTblColumns.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.grdTblColumns.Name = "grdTblColumns"
        Me.grdTblColumns.RowHeadersVisible = False
        Me.grdTblColumns.RowHeadersWidth = 51
        Me.grdTblColumns.RowTemplate.Height = 33
        Me.grdTblColumns.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grdTblColumns.Size = New System.Drawing.Size(712, 161)
        Me.grdTblColumns.TabIndex = 24
        '
        'isIncluded
        '
        Me.isIncluded.DataPropertyName = "isIncluded"
        Me.isIncluded.HeaderText = "Include"
        Me.isIncluded.MinimumWidth = 6
        Me.isIncluded.Name = "isIncluded"
        Me.isIncluded.Width = 80
        '
        'colname
        '
        Me.colname.DataPropertyName = "colname"
        Me.colname.HeaderText = "Column Name"
        Me.colname.MinimumWidth = 6
        Me.colname.Name = "colname"
        Me.colname.Width = 370
        '
        'colwidth
        '
        Me.colwidth.DataPropertyName = "colwidth"
        Me.colwidth.HeaderText = "Column Width"
        Me.colwidth.MinimumWidth = 6
        Me.colwidth.Name = "colwidth"
        Me.colwidth.Width = 295
        '
        'coljustifystr
        '
        Me.coljustifystr.HeaderText = "Justification"
        Me.coljustifystr.MinimumWidth = 6
        Me.coljustifystr.Name = "coljustifystr"
        Me.coljustifystr.Width = 300
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.nummaxlines)
        Me.GroupBox5.Controls.Add(Me.numgap)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.cboOverflow)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.radmaxlines)
        Me.GroupBox5.Controls.Add(Me.radunlimitedlines)
        Me.GroupBox5.Location = New System.Drawing.Point(493, 192)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Size = New System.Drawing.Size(304, 225)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Performance"
        '
        'nummaxlines
        '
        Me.nummaxlines.Location = New System.Drawing.Point(141, 101)
        Me.nummaxlines.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.nummaxlines.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nummaxlines.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nummaxlines.Name = "nummaxlines"
        Me.nummaxlines.Size = New System.Drawing.Size(140, 22)
        Me.nummaxlines.TabIndex = 17
        Me.nummaxlines.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nummaxlines.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'numgap
        '
        Me.numgap.EditValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numgap.Location = New System.Drawing.Point(139, 193)
        Me.numgap.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.numgap.Name = "numgap"
        Me.numgap.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.numgap.Properties.Increment = New Decimal(New Integer() {3125, 0, 0, 327680})
        Me.numgap.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numgap.Properties.MinValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numgap.Size = New System.Drawing.Size(141, 24)
        Me.numgap.TabIndex = 16
        Me.numgap.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(24, 197)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(98, 17)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Gap Distance:"
        Me.Label11.Visible = False
        '
        'cboOverflow
        '
        Me.cboOverflow.Location = New System.Drawing.Point(139, 165)
        Me.cboOverflow.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboOverflow.Name = "cboOverflow"
        Me.cboOverflow.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboOverflow.Size = New System.Drawing.Size(141, 23)
        Me.cboOverflow.TabIndex = 14
        Me.cboOverflow.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(55, 168)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 17)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Overflow:"
        Me.Label10.Visible = False
        '
        'radmaxlines
        '
        Me.radmaxlines.AutoSize = True
        Me.radmaxlines.Location = New System.Drawing.Point(20, 102)
        Me.radmaxlines.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radmaxlines.Name = "radmaxlines"
        Me.radmaxlines.Size = New System.Drawing.Size(96, 21)
        Me.radmaxlines.TabIndex = 1
        Me.radmaxlines.TabStop = True
        Me.radmaxlines.Text = "Max. Lines"
        Me.radmaxlines.UseVisualStyleBackColor = True
        '
        'radunlimitedlines
        '
        Me.radunlimitedlines.AutoSize = True
        Me.radunlimitedlines.Location = New System.Drawing.Point(20, 60)
        Me.radunlimitedlines.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radunlimitedlines.Name = "radunlimitedlines"
        Me.radunlimitedlines.Size = New System.Drawing.Size(125, 21)
        Me.radunlimitedlines.TabIndex = 0
        Me.radunlimitedlines.TabStop = True
        Me.radunlimitedlines.Text = "Unlimited Lines"
        Me.radunlimitedlines.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdsetbtloc)
        Me.GroupBox4.Controls.Add(Me.btlocy)
        Me.GroupBox4.Controls.Add(Me.btlocx)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Location = New System.Drawing.Point(493, 36)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox4.Size = New System.Drawing.Size(304, 124)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "X/Y Location"
        '
        'cmdsetbtloc
        '
        Me.cmdsetbtloc.Location = New System.Drawing.Point(211, 46)
        Me.cmdsetbtloc.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdsetbtloc.Name = "cmdsetbtloc"
        Me.cmdsetbtloc.Size = New System.Drawing.Size(71, 30)
        Me.cmdsetbtloc.TabIndex = 10
        Me.cmdsetbtloc.Text = "..."
        Me.cmdsetbtloc.UseVisualStyleBackColor = True
        '
        'btlocy
        '
        Me.btlocy.Location = New System.Drawing.Point(49, 72)
        Me.btlocy.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btlocy.Name = "btlocy"
        Me.btlocy.Properties.ReadOnly = True
        Me.btlocy.Size = New System.Drawing.Size(145, 23)
        Me.btlocy.TabIndex = 9
        '
        'btlocx
        '
        Me.btlocx.Location = New System.Drawing.Point(49, 29)
        Me.btlocx.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btlocx.Name = "btlocx"
        Me.btlocx.Properties.ReadOnly = True
        Me.btlocx.Size = New System.Drawing.Size(145, 23)
        Me.btlocx.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 75)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 17)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Y:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(21, 17)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "X:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.numItemTextSize)
        Me.GroupBox3.Controls.Add(Me.cboitemstyle)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(37, 282)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox3.Size = New System.Drawing.Size(413, 134)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Table Items"
        '
        'numItemTextSize
        '
        Me.numItemTextSize.EditValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numItemTextSize.Location = New System.Drawing.Point(164, 85)
        Me.numItemTextSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.numItemTextSize.Name = "numItemTextSize"
        Me.numItemTextSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.numItemTextSize.Properties.Increment = New Decimal(New Integer() {3125, 0, 0, 327680})
        Me.numItemTextSize.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numItemTextSize.Properties.MinValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numItemTextSize.Size = New System.Drawing.Size(216, 24)
        Me.numItemTextSize.TabIndex = 9
        '
        'cboitemstyle
        '
        Me.cboitemstyle.Location = New System.Drawing.Point(164, 40)
        Me.cboitemstyle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboitemstyle.Name = "cboitemstyle"
        Me.cboitemstyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboitemstyle.Size = New System.Drawing.Size(216, 23)
        Me.cboitemstyle.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 17)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Item Text Size:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 17)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Item Text Style:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.numHeaderTextSize)
        Me.GroupBox2.Controls.Add(Me.cbobearingtableheaderstyle)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(37, 124)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Size = New System.Drawing.Size(413, 134)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Table Header"
        '
        'numHeaderTextSize
        '
        Me.numHeaderTextSize.EditValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numHeaderTextSize.Location = New System.Drawing.Point(164, 85)
        Me.numHeaderTextSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.numHeaderTextSize.Name = "numHeaderTextSize"
        Me.numHeaderTextSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.numHeaderTextSize.Properties.Increment = New Decimal(New Integer() {3125, 0, 0, 327680})
        Me.numHeaderTextSize.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numHeaderTextSize.Properties.MinValue = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.numHeaderTextSize.Size = New System.Drawing.Size(216, 24)
        Me.numHeaderTextSize.TabIndex = 10
        '
        'cbobearingtableheaderstyle
        '
        Me.cbobearingtableheaderstyle.Location = New System.Drawing.Point(164, 40)
        Me.cbobearingtableheaderstyle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbobearingtableheaderstyle.Name = "cbobearingtableheaderstyle"
        Me.cbobearingtableheaderstyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbobearingtableheaderstyle.Size = New System.Drawing.Size(216, 23)
        Me.cbobearingtableheaderstyle.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Header Text Size:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 17)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Header Text Style:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Table Layer:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Table Type:"
        '
        'cbotablelayer
        '
        Me.cbotablelayer.DefaultLayerName = ""
        Me.cbotablelayer.Location = New System.Drawing.Point(133, 75)
        Me.cbotablelayer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbotablelayer.Name = "cbotablelayer"
        Me.cbotablelayer.Size = New System.Drawing.Size(256, 26)
        Me.cbotablelayer.TabIndex = 13
        '
        'frmBearingTableOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(837, 494)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "frmBearingTableOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Skyline Plat - Bearing Table Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.grdTblColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.nummaxlines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numgap.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboOverflow.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.btlocy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btlocx.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numItemTextSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboitemstyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numHeaderTextSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbobearingtableheaderstyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents numItemTextSize As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cboitemstyle As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbobearingtableheaderstyle As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents numgap As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboOverflow As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents radmaxlines As System.Windows.Forms.RadioButton
    Friend WithEvents radunlimitedlines As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdsetbtloc As System.Windows.Forms.Button
    Friend WithEvents btlocy As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btlocx As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents numHeaderTextSize As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents grdTblColumns As System.Windows.Forms.DataGridView
    Friend WithEvents cbotablelayer As Layer_Ctrl
    Friend WithEvents isIncluded As DataGridViewCheckBoxColumn
    Friend WithEvents colname As DataGridViewTextBoxColumn
    Friend WithEvents colwidth As DataGridViewTextBoxColumn
    Friend WithEvents coljustifystr As DataGridViewComboBoxColumn
    Friend WithEvents nummaxlines As NumericUpDown
    Friend WithEvents cbobearingtableLabelType As ComboBox
End Class
