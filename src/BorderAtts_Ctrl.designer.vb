<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BorderAtts_Ctrl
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
        Me.CmdSelectAtt = New DevExpress.XtraEditors.SimpleButton()
        Me.AttributeName = New DevExpress.XtraEditors.TextEdit()
        Me.LABEL = New DevExpress.XtraEditors.LabelControl()
        CType(Me.AttributeName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdSelectAtt
        '
        Me.CmdSelectAtt.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CmdSelectAtt.Appearance.Font = New System.Drawing.Font("Wingdings", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.CmdSelectAtt.Appearance.Options.UseFont = True
        Me.CmdSelectAtt.Location = New System.Drawing.Point(196, 6)
        Me.CmdSelectAtt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdSelectAtt.Name = "CmdSelectAtt"
        Me.CmdSelectAtt.Size = New System.Drawing.Size(42, 25)
        Me.CmdSelectAtt.TabIndex = 0
        Me.CmdSelectAtt.Text = "E"
        '
        'AttributeName
        '
        Me.AttributeName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AttributeName.Location = New System.Drawing.Point(70, 6)
        Me.AttributeName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AttributeName.Name = "AttributeName"
        Me.AttributeName.Size = New System.Drawing.Size(121, 22)
        Me.AttributeName.TabIndex = 1
        '
        'LABEL
        '
        Me.LABEL.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LABEL.Appearance.Options.UseTextOptions = True
        Me.LABEL.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LABEL.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.None
        Me.LABEL.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LABEL.Location = New System.Drawing.Point(38, 10)
        Me.LABEL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LABEL.Name = "LABEL"
        Me.LABEL.Size = New System.Drawing.Size(30, 16)
        Me.LABEL.TabIndex = 2
        Me.LABEL.Text = "Label"
        '
        'BorderAtts_Ctrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.LABEL)
        Me.Controls.Add(Me.AttributeName)
        Me.Controls.Add(Me.CmdSelectAtt)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "BorderAtts_Ctrl"
        Me.Size = New System.Drawing.Size(241, 35)
        CType(Me.AttributeName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmdSelectAtt As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AttributeName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LABEL As DevExpress.XtraEditors.LabelControl
End Class
