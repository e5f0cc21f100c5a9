<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class APIToken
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(APIToken))
    Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
    Me.txtToken = New DevExpress.XtraEditors.TextEdit()
    Me.cmdSubmit = New DevExpress.XtraEditors.SimpleButton()
    Me.btnProjectLocation = New DevExpress.XtraEditors.SimpleButton()
    Me.tbPath = New DevExpress.XtraEditors.TextEdit()
    Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
    CType(Me.txtToken.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.tbPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'LabelControl5
    '
    Me.LabelControl5.Appearance.Options.UseTextOptions = True
    Me.LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
    Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
    Me.LabelControl5.Location = New System.Drawing.Point(16, 43)
    Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.LabelControl5.Name = "LabelControl5"
    Me.LabelControl5.Size = New System.Drawing.Size(67, 13)
    Me.LabelControl5.TabIndex = 5
    Me.LabelControl5.Text = "API Token: "
    '
    'txtToken
    '
    Me.txtToken.Location = New System.Drawing.Point(89, 39)
    Me.txtToken.Name = "txtToken"
    Me.txtToken.Size = New System.Drawing.Size(358, 20)
    Me.txtToken.TabIndex = 8
    '
    'cmdSubmit
    '
    Me.cmdSubmit.Enabled = False
    Me.cmdSubmit.Location = New System.Drawing.Point(301, 125)
    Me.cmdSubmit.Name = "cmdSubmit"
    Me.cmdSubmit.Size = New System.Drawing.Size(146, 22)
    Me.cmdSubmit.TabIndex = 32
    Me.cmdSubmit.Text = "Create Project from Orbital"
    '
    'btnProjectLocation
    '
    Me.btnProjectLocation.Enabled = False
    Me.btnProjectLocation.Location = New System.Drawing.Point(3, 77)
    Me.btnProjectLocation.Name = "btnProjectLocation"
    Me.btnProjectLocation.Size = New System.Drawing.Size(79, 24)
    Me.btnProjectLocation.TabIndex = 34
    Me.btnProjectLocation.Text = "Project Path:"
    Me.btnProjectLocation.ToolTip = "Use to Select Custom Project Placement."
    Me.btnProjectLocation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
    Me.btnProjectLocation.ToolTipTitle = "Project creation path"
    '
    'tbPath
    '
    Me.tbPath.Location = New System.Drawing.Point(89, 80)
    Me.tbPath.Name = "tbPath"
    Me.tbPath.Properties.AppearanceReadOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
    Me.tbPath.Properties.AppearanceReadOnly.Options.UseFont = True
    Me.tbPath.Properties.ReadOnly = True
    Me.tbPath.Size = New System.Drawing.Size(358, 20)
    Me.tbPath.TabIndex = 33
    Me.tbPath.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
    Me.tbPath.ToolTipTitle = "Project"
    '
    'FBD
    '
    Me.FBD.Description = "Select Custom Project Location"
    Me.FBD.RootFolder = System.Environment.SpecialFolder.MyComputer
    '
    'APIToken
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(488, 170)
    Me.Controls.Add(Me.btnProjectLocation)
    Me.Controls.Add(Me.tbPath)
    Me.Controls.Add(Me.cmdSubmit)
    Me.Controls.Add(Me.txtToken)
    Me.Controls.Add(Me.LabelControl5)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "APIToken"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Obital API"
    CType(Me.txtToken.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.tbPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
  Friend WithEvents txtToken As DevExpress.XtraEditors.TextEdit
  Friend WithEvents cmdSubmit As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents btnProjectLocation As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents tbPath As DevExpress.XtraEditors.TextEdit
  Friend WithEvents FBD As FolderBrowserDialog
End Class
