<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoginForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.txtUsername = New DevExpress.XtraEditors.TextEdit()
        Me.cmdSubmit = New DevExpress.XtraEditors.SimpleButton()
        Me.txtPassword = New DevExpress.XtraEditors.TextEdit()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkShowPwd = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemember = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRememberPwd = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.txtUsername.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowPwd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemember.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRememberPwd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.Appearance.Options.UseTextOptions = True
        Me.LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl5.Location = New System.Drawing.Point(14, 36)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl5.TabIndex = 5
        Me.LabelControl5.Text = "User ID/Email: "
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(119, 31)
        Me.txtUsername.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(219, 22)
        Me.txtUsername.TabIndex = 8
        Me.txtUsername.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.txtUsername.ToolTipTitle = "Log in User ID"
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Enabled = False
        Me.cmdSubmit.Location = New System.Drawing.Point(163, 189)
        Me.cmdSubmit.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(95, 27)
        Me.cmdSubmit.TabIndex = 17
        Me.cmdSubmit.Text = "Submit"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(119, 82)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Properties.AppearanceReadOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.txtPassword.Properties.AppearanceReadOnly.Options.UseFont = True
        Me.txtPassword.Properties.UseSystemPasswordChar = True
        Me.txtPassword.Size = New System.Drawing.Size(219, 22)
        Me.txtPassword.TabIndex = 12
        Me.txtPassword.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.txtPassword.ToolTipTitle = "Log in password"
        '
        'FBD
        '
        Me.FBD.Description = "Select Custom Project Location"
        Me.FBD.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'chkShowPwd
        '
        Me.chkShowPwd.Location = New System.Drawing.Point(345, 81)
        Me.chkShowPwd.Name = "chkShowPwd"
        Me.chkShowPwd.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPwd.Properties.Appearance.Options.UseFont = True
        Me.chkShowPwd.Properties.Caption = "Show"
        Me.chkShowPwd.Size = New System.Drawing.Size(83, 24)
        Me.chkShowPwd.TabIndex = 14
        '
        'chkRemember
        '
        Me.chkRemember.Location = New System.Drawing.Point(119, 117)
        Me.chkRemember.Name = "chkRemember"
        Me.chkRemember.Properties.Caption = "Remember me"
        Me.chkRemember.Size = New System.Drawing.Size(127, 24)
        Me.chkRemember.TabIndex = 15
        '
        'chkRememberPwd
        '
        Me.chkRememberPwd.Location = New System.Drawing.Point(119, 146)
        Me.chkRememberPwd.Name = "chkRememberPwd"
        Me.chkRememberPwd.Properties.Caption = "Remember my password"
        Me.chkRememberPwd.Size = New System.Drawing.Size(219, 24)
        Me.chkRememberPwd.TabIndex = 16
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl1.Location = New System.Drawing.Point(30, 85)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(89, 16)
        Me.LabelControl1.TabIndex = 7
        Me.LabelControl1.Text = "Password: "
        '
        'LoginForm
        '
        Me.AcceptButton = Me.cmdSubmit
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 229)
        Me.Controls.Add(Me.chkRememberPwd)
        Me.Controls.Add(Me.chkRemember)
        Me.Controls.Add(Me.chkShowPwd)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.LabelControl5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log in"
        Me.TopMost = True
        CType(Me.txtUsername.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowPwd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemember.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRememberPwd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtUsername As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdSubmit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkShowPwd As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemember As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRememberPwd As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
