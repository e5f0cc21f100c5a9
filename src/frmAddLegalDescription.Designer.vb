<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAddLegalDescription
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddLegalDescription))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdUpdateLegalDesc = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAddLegalDesc = New DevExpress.XtraEditors.SimpleButton()
        Me.MemoLegalDesc = New DevExpress.XtraEditors.MemoEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cboProperties = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.Panel1.SuspendLayout()
        CType(Me.MemoLegalDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProperties.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdUpdateLegalDesc)
        Me.Panel1.Controls.Add(Me.cmdAddLegalDesc)
        Me.Panel1.Controls.Add(Me.MemoLegalDesc)
        Me.Panel1.Controls.Add(Me.LabelControl2)
        Me.Panel1.Controls.Add(Me.cboProperties)
        Me.Panel1.Controls.Add(Me.LabelControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(364, 312)
        Me.Panel1.TabIndex = 0
        '
        'cmdUpdateLegalDesc
        '
        Me.cmdUpdateLegalDesc.Enabled = False
        Me.cmdUpdateLegalDesc.Location = New System.Drawing.Point(200, 263)
        Me.cmdUpdateLegalDesc.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdUpdateLegalDesc.Name = "cmdUpdateLegalDesc"
        Me.cmdUpdateLegalDesc.Size = New System.Drawing.Size(62, 23)
        Me.cmdUpdateLegalDesc.TabIndex = 5
        Me.cmdUpdateLegalDesc.Text = "Update"
        '
        'cmdAddLegalDesc
        '
        Me.cmdAddLegalDesc.Enabled = False
        Me.cmdAddLegalDesc.Location = New System.Drawing.Point(114, 263)
        Me.cmdAddLegalDesc.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdAddLegalDesc.Name = "cmdAddLegalDesc"
        Me.cmdAddLegalDesc.Size = New System.Drawing.Size(62, 23)
        Me.cmdAddLegalDesc.TabIndex = 4
        Me.cmdAddLegalDesc.Text = "Add"
        '
        'MemoLegalDesc
        '
        Me.MemoLegalDesc.Enabled = False
        Me.MemoLegalDesc.Location = New System.Drawing.Point(114, 72)
        Me.MemoLegalDesc.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MemoLegalDesc.Name = "MemoLegalDesc"
        Me.MemoLegalDesc.Size = New System.Drawing.Size(221, 167)
        Me.MemoLegalDesc.TabIndex = 3
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(24, 73)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Legal Descripton:"
        '
        'cboProperties
        '
        Me.cboProperties.Location = New System.Drawing.Point(114, 19)
        Me.cboProperties.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboProperties.Name = "cboProperties"
        Me.cboProperties.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProperties.Properties.NullText = "Please select a Property"
        Me.cboProperties.Properties.NullValuePrompt = "Select Property"
        Me.cboProperties.Size = New System.Drawing.Size(179, 20)
        Me.cboProperties.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(24, 22)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(78, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Select Property:"
        '
        'frmAddLegalDescription
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 312)
        Me.Controls.Add(Me.Panel1)
        Me.IconOptions.Image = CType(resources.GetObject("frmAddLegalDescription.IconOptions.Image"), System.Drawing.Image)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmAddLegalDescription"
        Me.Text = "Add Legal Description"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.MemoLegalDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProperties.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents cmdUpdateLegalDesc As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAddLegalDesc As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MemoLegalDesc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboProperties As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
