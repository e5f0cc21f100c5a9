<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValidateLicense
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValidateLicense))
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSubmit = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDays = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.GrpDays = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.cbReports = New DevExpress.XtraEditors.CheckEdit()
        Me.cbTelecom = New DevExpress.XtraEditors.CheckEdit()
        Me.cbIntegEnterprise = New DevExpress.XtraEditors.CheckEdit()
        Me.cbIntegStandard = New DevExpress.XtraEditors.CheckEdit()
        Me.cbEnterprise = New DevExpress.XtraEditors.CheckEdit()
        Me.cbStandard = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.grpExpire = New DevExpress.XtraEditors.GroupControl()
        Me.lblExpire = New DevExpress.XtraEditors.LabelControl()
        Me.lblNumDays = New DevExpress.XtraEditors.LabelControl()
        Me.lblDays = New DevExpress.XtraEditors.LabelControl()
        Me.cbTemporary = New DevExpress.XtraEditors.CheckEdit()
        Me.cbPermanent = New DevExpress.XtraEditors.CheckEdit()
        Me.cbRegular = New DevExpress.XtraEditors.CheckEdit()
        Me.lblAvaLic = New DevExpress.XtraEditors.LabelControl()
        Me.lblAuthLic = New DevExpress.XtraEditors.LabelControl()
        CType(Me.tbDays.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpDays.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cbReports.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTelecom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbIntegEnterprise.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbIntegStandard.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbEnterprise.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbStandard.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.grpExpire, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExpire.SuspendLayout()
        CType(Me.cbTemporary.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbPermanent.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbRegular.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(44, 41)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(176, 19)
        Me.LabelControl3.TabIndex = 1
        Me.LabelControl3.Text = "License Available to Use:"
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Enabled = False
        Me.cmdSubmit.Location = New System.Drawing.Point(44, 474)
        Me.cmdSubmit.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(95, 27)
        Me.cmdSubmit.TabIndex = 33
        Me.cmdSubmit.Text = "Check Out"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(177, 473)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 28)
        Me.cmdCancel.TabIndex = 34
        Me.cmdCancel.Text = "Cancel"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(44, 306)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(97, 19)
        Me.LabelControl1.TabIndex = 36
        Me.LabelControl1.Text = "License Type:"
        '
        'tbDays
        '
        Me.tbDays.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbDays.Location = New System.Drawing.Point(36, 5)
        Me.tbDays.Margin = New System.Windows.Forms.Padding(4)
        Me.tbDays.Name = "tbDays"
        Me.tbDays.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbDays.Properties.MaxValue = New Decimal(New Integer() {7, 0, 0, 0})
        Me.tbDays.Size = New System.Drawing.Size(79, 24)
        Me.tbDays.TabIndex = 37
        Me.tbDays.ToolTip = "Specify how many days you would like to use the license."
        Me.tbDays.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        Me.tbDays.ToolTipTitle = "License Type Usage"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(119, 10)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(37, 16)
        Me.LabelControl2.TabIndex = 38
        Me.LabelControl2.Text = "Day(s)"
        '
        'GrpDays
        '
        Me.GrpDays.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GrpDays.Controls.Add(Me.LabelControl4)
        Me.GrpDays.Controls.Add(Me.LabelControl2)
        Me.GrpDays.Controls.Add(Me.tbDays)
        Me.GrpDays.Enabled = False
        Me.GrpDays.Location = New System.Drawing.Point(100, 62)
        Me.GrpDays.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpDays.Name = "GrpDays"
        Me.GrpDays.Size = New System.Drawing.Size(171, 33)
        Me.GrpDays.TabIndex = 39
        Me.GrpDays.Visible = False
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(13, 10)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(19, 16)
        Me.LabelControl4.TabIndex = 39
        Me.LabelControl4.Text = "For"
        '
        'GroupControl1
        '
        Me.GroupControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl1.Controls.Add(Me.cbReports)
        Me.GroupControl1.Controls.Add(Me.cbTelecom)
        Me.GroupControl1.Controls.Add(Me.cbIntegEnterprise)
        Me.GroupControl1.Controls.Add(Me.cbIntegStandard)
        Me.GroupControl1.Controls.Add(Me.cbEnterprise)
        Me.GroupControl1.Controls.Add(Me.cbStandard)
        Me.GroupControl1.Location = New System.Drawing.Point(44, 68)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(227, 201)
        Me.GroupControl1.TabIndex = 40
        '
        'cbReports
        '
        Me.cbReports.Enabled = False
        Me.cbReports.Location = New System.Drawing.Point(8, 151)
        Me.cbReports.Margin = New System.Windows.Forms.Padding(4)
        Me.cbReports.Name = "cbReports"
        Me.cbReports.Properties.Caption = "Reports Extension"
        Me.cbReports.Size = New System.Drawing.Size(169, 20)
        Me.cbReports.TabIndex = 41
        '
        'cbTelecom
        '
        Me.cbTelecom.Enabled = False
        Me.cbTelecom.Location = New System.Drawing.Point(8, 67)
        Me.cbTelecom.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTelecom.Name = "cbTelecom"
        Me.cbTelecom.Properties.Caption = "Civil P && P"
        Me.cbTelecom.Properties.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.cbTelecom.Size = New System.Drawing.Size(169, 20)
        Me.cbTelecom.TabIndex = 23
        '
        'cbIntegEnterprise
        '
        Me.cbIntegEnterprise.Enabled = False
        Me.cbIntegEnterprise.Location = New System.Drawing.Point(8, 123)
        Me.cbIntegEnterprise.Margin = New System.Windows.Forms.Padding(4)
        Me.cbIntegEnterprise.Name = "cbIntegEnterprise"
        Me.cbIntegEnterprise.Properties.Caption = "Integrity Enterprise"
        Me.cbIntegEnterprise.Properties.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.cbIntegEnterprise.Size = New System.Drawing.Size(169, 20)
        Me.cbIntegEnterprise.TabIndex = 21
        Me.cbIntegEnterprise.Visible = False
        '
        'cbIntegStandard
        '
        Me.cbIntegStandard.Enabled = False
        Me.cbIntegStandard.Location = New System.Drawing.Point(8, 95)
        Me.cbIntegStandard.Margin = New System.Windows.Forms.Padding(4)
        Me.cbIntegStandard.Name = "cbIntegStandard"
        Me.cbIntegStandard.Properties.Caption = "Integrity"
        Me.cbIntegStandard.Properties.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.cbIntegStandard.Size = New System.Drawing.Size(169, 20)
        Me.cbIntegStandard.TabIndex = 22
        '
        'cbEnterprise
        '
        Me.cbEnterprise.Enabled = False
        Me.cbEnterprise.Location = New System.Drawing.Point(8, 9)
        Me.cbEnterprise.Margin = New System.Windows.Forms.Padding(4)
        Me.cbEnterprise.Name = "cbEnterprise"
        Me.cbEnterprise.Properties.Caption = "Enterprise"
        Me.cbEnterprise.Properties.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.cbEnterprise.Size = New System.Drawing.Size(169, 20)
        Me.cbEnterprise.TabIndex = 19
        '
        'cbStandard
        '
        Me.cbStandard.Enabled = False
        Me.cbStandard.Location = New System.Drawing.Point(8, 39)
        Me.cbStandard.Margin = New System.Windows.Forms.Padding(4)
        Me.cbStandard.Name = "cbStandard"
        Me.cbStandard.Properties.Caption = "Standard"
        Me.cbStandard.Properties.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.cbStandard.Size = New System.Drawing.Size(152, 20)
        Me.cbStandard.TabIndex = 20
        '
        'GroupControl2
        '
        Me.GroupControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GroupControl2.Controls.Add(Me.grpExpire)
        Me.GroupControl2.Controls.Add(Me.cbTemporary)
        Me.GroupControl2.Controls.Add(Me.cbPermanent)
        Me.GroupControl2.Controls.Add(Me.cbRegular)
        Me.GroupControl2.Controls.Add(Me.GrpDays)
        Me.GroupControl2.Location = New System.Drawing.Point(44, 334)
        Me.GroupControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(321, 112)
        Me.GroupControl2.TabIndex = 41
        '
        'grpExpire
        '
        Me.grpExpire.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.grpExpire.Controls.Add(Me.lblExpire)
        Me.grpExpire.Controls.Add(Me.lblNumDays)
        Me.grpExpire.Controls.Add(Me.lblDays)
        Me.grpExpire.Enabled = False
        Me.grpExpire.Location = New System.Drawing.Point(100, 62)
        Me.grpExpire.Margin = New System.Windows.Forms.Padding(4)
        Me.grpExpire.Name = "grpExpire"
        Me.grpExpire.Size = New System.Drawing.Size(171, 33)
        Me.grpExpire.TabIndex = 47
        Me.grpExpire.Visible = False
        '
        'lblExpire
        '
        Me.lblExpire.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblExpire.Appearance.Options.UseForeColor = True
        Me.lblExpire.Location = New System.Drawing.Point(27, 7)
        Me.lblExpire.Margin = New System.Windows.Forms.Padding(4)
        Me.lblExpire.Name = "lblExpire"
        Me.lblExpire.Size = New System.Drawing.Size(49, 16)
        Me.lblExpire.TabIndex = 44
        Me.lblExpire.Text = "Expire in"
        '
        'lblNumDays
        '
        Me.lblNumDays.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblNumDays.Appearance.Options.UseForeColor = True
        Me.lblNumDays.Location = New System.Drawing.Point(88, 7)
        Me.lblNumDays.Margin = New System.Windows.Forms.Padding(4)
        Me.lblNumDays.Name = "lblNumDays"
        Me.lblNumDays.Size = New System.Drawing.Size(7, 16)
        Me.lblNumDays.TabIndex = 46
        Me.lblNumDays.Text = "0"
        '
        'lblDays
        '
        Me.lblDays.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblDays.Appearance.Options.UseForeColor = True
        Me.lblDays.Location = New System.Drawing.Point(105, 7)
        Me.lblDays.Margin = New System.Windows.Forms.Padding(4)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(37, 16)
        Me.lblDays.TabIndex = 45
        Me.lblDays.Text = "Day(s)"
        '
        'cbTemporary
        '
        Me.cbTemporary.Location = New System.Drawing.Point(8, 65)
        Me.cbTemporary.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTemporary.Name = "cbTemporary"
        Me.cbTemporary.Properties.Caption = "Borrow"
        Me.cbTemporary.Size = New System.Drawing.Size(87, 20)
        Me.cbTemporary.TabIndex = 42
        '
        'cbPermanent
        '
        Me.cbPermanent.Enabled = False
        Me.cbPermanent.Location = New System.Drawing.Point(8, 4)
        Me.cbPermanent.Margin = New System.Windows.Forms.Padding(4)
        Me.cbPermanent.Name = "cbPermanent"
        Me.cbPermanent.Properties.Caption = "Permanent"
        Me.cbPermanent.Size = New System.Drawing.Size(169, 20)
        Me.cbPermanent.TabIndex = 40
        '
        'cbRegular
        '
        Me.cbRegular.Enabled = False
        Me.cbRegular.Location = New System.Drawing.Point(8, 34)
        Me.cbRegular.Margin = New System.Windows.Forms.Padding(4)
        Me.cbRegular.Name = "cbRegular"
        Me.cbRegular.Properties.Caption = "Regular"
        Me.cbRegular.Size = New System.Drawing.Size(87, 20)
        Me.cbRegular.TabIndex = 41
        '
        'lblAvaLic
        '
        Me.lblAvaLic.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblAvaLic.Appearance.Options.UseForeColor = True
        Me.lblAvaLic.Location = New System.Drawing.Point(44, 277)
        Me.lblAvaLic.Margin = New System.Windows.Forms.Padding(4)
        Me.lblAvaLic.Name = "lblAvaLic"
        Me.lblAvaLic.Size = New System.Drawing.Size(208, 16)
        Me.lblAvaLic.TabIndex = 42
        Me.lblAvaLic.Text = "No License Available At the Moment!"
        Me.lblAvaLic.Visible = False
        '
        'lblAuthLic
        '
        Me.lblAuthLic.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblAuthLic.Appearance.Options.UseForeColor = True
        Me.lblAuthLic.Location = New System.Drawing.Point(44, 15)
        Me.lblAuthLic.Margin = New System.Windows.Forms.Padding(4)
        Me.lblAuthLic.Name = "lblAuthLic"
        Me.lblAuthLic.Size = New System.Drawing.Size(130, 16)
        Me.lblAuthLic.TabIndex = 43
        Me.lblAuthLic.Text = "No Authorized License!"
        Me.lblAuthLic.Visible = False
        '
        'ValidateLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 519)
        Me.Controls.Add(Me.lblAuthLic)
        Me.Controls.Add(Me.lblAvaLic)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ValidateLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Service"
        CType(Me.tbDays.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpDays.ResumeLayout(False)
        Me.GrpDays.PerformLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.cbReports.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTelecom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbIntegEnterprise.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbIntegStandard.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbEnterprise.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbStandard.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.grpExpire, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExpire.ResumeLayout(False)
        Me.grpExpire.PerformLayout()
        CType(Me.cbTemporary.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbPermanent.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbRegular.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdSubmit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDays As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GrpDays As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbTelecom As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbIntegEnterprise As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbIntegStandard As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbEnterprise As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbStandard As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbTemporary As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbPermanent As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbRegular As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAvaLic As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAuthLic As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grpExpire As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblExpire As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNumDays As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDays As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbReports As DevExpress.XtraEditors.CheckEdit
End Class
