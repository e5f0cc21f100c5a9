<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BorderBand_Ctrl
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
        Me.seDraw_H = New DevExpress.XtraEditors.SpinEdit()
        Me.seDraw_Y = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelHeight = New DevExpress.XtraEditors.LabelControl()
        Me.LabelY = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSelect = New DevExpress.XtraEditors.SimpleButton()
        Me.GrpCtrl = New DevExpress.XtraEditors.GroupControl()
        CType(Me.seDraw_H.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seDraw_Y.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpCtrl.SuspendLayout()
        Me.SuspendLayout()
        '
        'seDraw_H
        '
        Me.seDraw_H.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seDraw_H.Location = New System.Drawing.Point(52, 30)
        Me.seDraw_H.Margin = New System.Windows.Forms.Padding(4)
        Me.seDraw_H.Name = "seDraw_H"
        Me.seDraw_H.Size = New System.Drawing.Size(80, 22)
        Me.seDraw_H.TabIndex = 11
        '
        'seDraw_Y
        '
        Me.seDraw_Y.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.seDraw_Y.Location = New System.Drawing.Point(52, 62)
        Me.seDraw_Y.Margin = New System.Windows.Forms.Padding(4)
        Me.seDraw_Y.Name = "seDraw_Y"
        Me.seDraw_Y.Size = New System.Drawing.Size(80, 22)
        Me.seDraw_Y.TabIndex = 10
        '
        'LabelHeight
        '
        Me.LabelHeight.Location = New System.Drawing.Point(40, 33)
        Me.LabelHeight.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(8, 16)
        Me.LabelHeight.TabIndex = 9
        Me.LabelHeight.Text = "H"
        '
        'LabelY
        '
        Me.LabelY.Location = New System.Drawing.Point(40, 65)
        Me.LabelY.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelY.Name = "LabelY"
        Me.LabelY.Size = New System.Drawing.Size(8, 16)
        Me.LabelY.TabIndex = 8
        Me.LabelY.Text = "Y"
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(6, 46)
        Me.cmdSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(22, 25)
        Me.cmdSelect.TabIndex = 12
        Me.cmdSelect.Text = "..."
        '
        'GrpCtrl
        '
        Me.GrpCtrl.Controls.Add(Me.seDraw_H)
        Me.GrpCtrl.Controls.Add(Me.cmdSelect)
        Me.GrpCtrl.Controls.Add(Me.LabelY)
        Me.GrpCtrl.Controls.Add(Me.LabelHeight)
        Me.GrpCtrl.Controls.Add(Me.seDraw_Y)
        Me.GrpCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpCtrl.Location = New System.Drawing.Point(0, 0)
        Me.GrpCtrl.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpCtrl.Name = "GrpCtrl"
        Me.GrpCtrl.Size = New System.Drawing.Size(146, 92)
        Me.GrpCtrl.TabIndex = 13
        Me.GrpCtrl.Text = "Band Name"
        '
        'BorderBand_Ctrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GrpCtrl)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "BorderBand_Ctrl"
        Me.Size = New System.Drawing.Size(146, 92)
        CType(Me.seDraw_H.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seDraw_Y.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpCtrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpCtrl.ResumeLayout(False)
        Me.GrpCtrl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents seDraw_H As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents seDraw_Y As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelHeight As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelY As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GrpCtrl As DevExpress.XtraEditors.GroupControl

End Class
