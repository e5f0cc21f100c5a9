<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAttributeMatching
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnremoveAttribute = New System.Windows.Forms.Button()
        Me.radPlat = New System.Windows.Forms.RadioButton()
        Me.radTabular = New System.Windows.Forms.RadioButton()
        Me.lblfield = New System.Windows.Forms.Label()
        Me.lbltable = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkuseUpperCase = New System.Windows.Forms.CheckBox()
        Me.Gridlabeltags = New System.Windows.Forms.DataGridView()
        Me.Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GrdTBElements = New System.Windows.Forms.DataGridView()
        Me.Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.collayer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnrclose = New System.Windows.Forms.Button()
        Me.cboTableSource = New System.Windows.Forms.ComboBox()
        Me.cbofield = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Gridlabeltags, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.GrdTBElements, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbofield)
        Me.GroupBox1.Controls.Add(Me.cboTableSource)
        Me.GroupBox1.Controls.Add(Me.btnremoveAttribute)
        Me.GroupBox1.Controls.Add(Me.radPlat)
        Me.GroupBox1.Controls.Add(Me.radTabular)
        Me.GroupBox1.Controls.Add(Me.lblfield)
        Me.GroupBox1.Controls.Add(Me.lbltable)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1586, 739)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Attributes"
        '
        'btnremoveAttribute
        '
        Me.btnremoveAttribute.Enabled = False
        Me.btnremoveAttribute.Location = New System.Drawing.Point(1274, 280)
        Me.btnremoveAttribute.Name = "btnremoveAttribute"
        Me.btnremoveAttribute.Size = New System.Drawing.Size(189, 46)
        Me.btnremoveAttribute.TabIndex = 10
        Me.btnremoveAttribute.Text = "ClearAttribute"
        Me.btnremoveAttribute.UseVisualStyleBackColor = True
        '
        'radPlat
        '
        Me.radPlat.AutoSize = True
        Me.radPlat.Enabled = False
        Me.radPlat.Location = New System.Drawing.Point(1470, 168)
        Me.radPlat.Name = "radPlat"
        Me.radPlat.Size = New System.Drawing.Size(80, 29)
        Me.radPlat.TabIndex = 8
        Me.radPlat.TabStop = True
        Me.radPlat.Text = "Plat"
        Me.radPlat.UseVisualStyleBackColor = True
        '
        'radTabular
        '
        Me.radTabular.AutoSize = True
        Me.radTabular.Location = New System.Drawing.Point(1470, 128)
        Me.radTabular.Name = "radTabular"
        Me.radTabular.Size = New System.Drawing.Size(97, 29)
        Me.radTabular.TabIndex = 7
        Me.radTabular.TabStop = True
        Me.radTabular.Text = "Table"
        Me.radTabular.UseVisualStyleBackColor = True
        '
        'lblfield
        '
        Me.lblfield.AutoSize = True
        Me.lblfield.Location = New System.Drawing.Point(1269, 177)
        Me.lblfield.Name = "lblfield"
        Me.lblfield.Size = New System.Drawing.Size(65, 25)
        Me.lblfield.TabIndex = 6
        Me.lblfield.Text = "Field:"
        '
        'lbltable
        '
        Me.lbltable.AutoSize = True
        Me.lbltable.Location = New System.Drawing.Point(1269, 98)
        Me.lbltable.Name = "lbltable"
        Me.lbltable.Size = New System.Drawing.Size(72, 25)
        Me.lbltable.TabIndex = 4
        Me.lbltable.Text = "Table:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.875!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1231, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Attribute Data Source"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkuseUpperCase)
        Me.GroupBox3.Controls.Add(Me.Gridlabeltags)
        Me.GroupBox3.Location = New System.Drawing.Point(608, 45)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(546, 678)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "All Other Attributes"
        '
        'chkuseUpperCase
        '
        Me.chkuseUpperCase.AutoSize = True
        Me.chkuseUpperCase.Location = New System.Drawing.Point(21, 625)
        Me.chkuseUpperCase.Name = "chkuseUpperCase"
        Me.chkuseUpperCase.Size = New System.Drawing.Size(202, 29)
        Me.chkuseUpperCase.TabIndex = 2
        Me.chkuseUpperCase.Text = "Use Upper Case"
        Me.chkuseUpperCase.UseVisualStyleBackColor = True
        '
        'Gridlabeltags
        '
        Me.Gridlabeltags.BackgroundColor = System.Drawing.SystemColors.Info
        Me.Gridlabeltags.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Gridlabeltags.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Selected, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn1})
        Me.Gridlabeltags.Location = New System.Drawing.Point(21, 31)
        Me.Gridlabeltags.MultiSelect = False
        Me.Gridlabeltags.Name = "Gridlabeltags"
        Me.Gridlabeltags.RowHeadersVisible = False
        Me.Gridlabeltags.RowTemplate.Height = 33
        Me.Gridlabeltags.Size = New System.Drawing.Size(505, 587)
        Me.Gridlabeltags.TabIndex = 1
        '
        'Selected
        '
        Me.Selected.DataPropertyName = "isIncluded"
        Me.Selected.HeaderText = "Selected"
        Me.Selected.Name = "Selected"
        Me.Selected.Width = 70
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "tagname"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Dwg. Attribute"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 215
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "fieldsource"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Location"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 215
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GrdTBElements)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(546, 678)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Template Attributes Keywords"
        '
        'GrdTBElements
        '
        Me.GrdTBElements.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdTBElements.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Name, Me.collayer})
        Me.GrdTBElements.Location = New System.Drawing.Point(26, 31)
        Me.GrdTBElements.MultiSelect = False
        Me.GrdTBElements.Name = "GrdTBElements"
        Me.GrdTBElements.RowHeadersVisible = False
        Me.GrdTBElements.RowTemplate.Height = 33
        Me.GrdTBElements.Size = New System.Drawing.Size(505, 587)
        Me.GrdTBElements.TabIndex = 0
        '
        'Name
        '
        Me.Name.HeaderText = "Title Block Keyword"
        Me.Name.Name = "Name"
        Me.Name.Width = 250
        '
        'collayer
        '
        Me.collayer.HeaderText = "Dwg. Attribute"
        Me.collayer.Name = "collayer"
        Me.collayer.Width = 250
        '
        'btnrclose
        '
        Me.btnrclose.Location = New System.Drawing.Point(666, 796)
        Me.btnrclose.Name = "btnrclose"
        Me.btnrclose.Size = New System.Drawing.Size(189, 46)
        Me.btnrclose.TabIndex = 11
        Me.btnrclose.Text = "Close"
        Me.btnrclose.UseVisualStyleBackColor = True
        '
        'cboTableSource
        '
        Me.cboTableSource.FormattingEnabled = True
        Me.cboTableSource.Location = New System.Drawing.Point(1199, 128)
        Me.cboTableSource.Name = "cboTableSource"
        Me.cboTableSource.Size = New System.Drawing.Size(229, 33)
        Me.cboTableSource.TabIndex = 13
        '
        'cbofield
        '
        Me.cbofield.FormattingEnabled = True
        Me.cbofield.Location = New System.Drawing.Point(1199, 205)
        Me.cbofield.Name = "cbofield"
        Me.cbofield.Size = New System.Drawing.Size(229, 33)
        Me.cbofield.TabIndex = 14
        '
        'frmAttributeMatching
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1622, 868)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnrclose)
        Me.Controls.Add(Me.GroupBox1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Title Block Attrribute Matching and Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Gridlabeltags, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.GrdTBElements, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents radPlat As RadioButton
    Friend WithEvents radTabular As RadioButton
    Friend WithEvents lblfield As Label
    Friend WithEvents lbltable As Label
    Friend WithEvents GrdTBElements As DataGridView
    Friend WithEvents Selected As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents Name As DataGridViewTextBoxColumn
    Friend WithEvents collayer As DataGridViewTextBoxColumn
    Friend WithEvents btnremoveAttribute As Button
    Friend WithEvents chkuseUpperCase As CheckBox
    Friend WithEvents btnrclose As Button
    Public WithEvents Gridlabeltags As DataGridView
    Friend WithEvents cboTableSource As ComboBox
    Friend WithEvents cbofield As ComboBox
End Class
