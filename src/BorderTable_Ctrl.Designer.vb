<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BorderTable_Ctrl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GcrpCtrl = New DevExpress.XtraEditors.GroupControl()
        Me.lblh = New DevExpress.XtraEditors.LabelControl()
        Me.Lbly = New DevExpress.XtraEditors.LabelControl()
        Me.lblx = New DevExpress.XtraEditors.LabelControl()
        Me.SeTableH = New DevExpress.XtraEditors.SpinEdit()
        Me.SeTableY = New DevExpress.XtraEditors.SpinEdit()
        Me.SeTableX = New DevExpress.XtraEditors.SpinEdit()
        Me.cmdSelect = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GcrpCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GcrpCtrl.SuspendLayout()
        CType(Me.SeTableH.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeTableY.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeTableX.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GcrpCtrl
        '
        Me.GcrpCtrl.Controls.Add(Me.lblh)
        Me.GcrpCtrl.Controls.Add(Me.Lbly)
        Me.GcrpCtrl.Controls.Add(Me.lblx)
        Me.GcrpCtrl.Controls.Add(Me.SeTableH)
        Me.GcrpCtrl.Controls.Add(Me.SeTableY)
        Me.GcrpCtrl.Controls.Add(Me.SeTableX)
        Me.GcrpCtrl.Controls.Add(Me.cmdSelect)
        Me.GcrpCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GcrpCtrl.Location = New System.Drawing.Point(0, 0)
        Me.GcrpCtrl.Name = "GcrpCtrl"
        Me.GcrpCtrl.Size = New System.Drawing.Size(330, 55)
        Me.GcrpCtrl.TabIndex = 1
        Me.GcrpCtrl.Text = "Title"
        '
        'lblh
        '
        Me.lblh.Location = New System.Drawing.Point(236, 31)
        Me.lblh.Name = "lblh"
        Me.lblh.Size = New System.Drawing.Size(7, 13)
        Me.lblh.TabIndex = 7
        Me.lblh.Text = "H"
        '
        'Lbly
        '
        Me.Lbly.Location = New System.Drawing.Point(141, 31)
        Me.Lbly.Name = "Lbly"
        Me.Lbly.Size = New System.Drawing.Size(6, 13)
        Me.Lbly.TabIndex = 7
        Me.Lbly.Text = "Y"
        '
        'lblx
        '
        Me.lblx.Location = New System.Drawing.Point(47, 31)
        Me.lblx.Name = "lblx"
        Me.lblx.Size = New System.Drawing.Size(6, 13)
        Me.lblx.TabIndex = 7
        Me.lblx.Text = "X"
        '
        'SeTableH
        '
        Me.SeTableH.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SeTableH.Location = New System.Drawing.Point(246, 27)
        Me.SeTableH.Name = "SeTableH"
        Me.SeTableH.Size = New System.Drawing.Size(71, 20)
        Me.SeTableH.TabIndex = 6
        '
        'SeTableY
        '
        Me.SeTableY.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SeTableY.Location = New System.Drawing.Point(150, 27)
        Me.SeTableY.Name = "SeTableY"
        Me.SeTableY.Size = New System.Drawing.Size(71, 20)
        Me.SeTableY.TabIndex = 3
        '
        'SeTableX
        '
        Me.SeTableX.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SeTableX.Location = New System.Drawing.Point(57, 27)
        Me.SeTableX.Name = "SeTableX"
        Me.SeTableX.Size = New System.Drawing.Size(71, 20)
        Me.SeTableX.TabIndex = 2
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(13, 26)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(19, 20)
        Me.cmdSelect.TabIndex = 0
        Me.cmdSelect.Text = "..."
        '
        'BorderTable_Ctrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GcrpCtrl)
        Me.Name = "BorderTable_Ctrl"
        Me.Size = New System.Drawing.Size(330, 55)
        CType(Me.GcrpCtrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GcrpCtrl.ResumeLayout(False)
        Me.GcrpCtrl.PerformLayout()
        CType(Me.SeTableH.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeTableY.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeTableX.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GcrpCtrl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblh As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Lbly As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblx As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SeTableH As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SeTableY As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SeTableX As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdSelect As DevExpress.XtraEditors.SimpleButton

End Class
