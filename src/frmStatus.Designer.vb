<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatus
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatus))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.HyperlinkLabelControl1 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.MPB = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.CmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.Action = New DevExpress.XtraEditors.LabelControl()
        Me.txtStatus = New DevExpress.XtraEditors.LabelControl()
        Me.PBC = New DevExpress.XtraEditors.ProgressBarControl()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.MPB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PanelControl1.Appearance.Image = CType(resources.GetObject("PanelControl1.Appearance.Image"), System.Drawing.Image)
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Appearance.Options.UseImage = True
        Me.PanelControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.HyperlinkLabelControl1)
        Me.PanelControl1.Controls.Add(Me.MPB)
        Me.PanelControl1.Controls.Add(Me.CmdCancel)
        Me.PanelControl1.Controls.Add(Me.Action)
        Me.PanelControl1.Controls.Add(Me.txtStatus)
        Me.PanelControl1.Controls.Add(Me.PBC)
        Me.PanelControl1.Controls.Add(Me.Image1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(637, 281)
        Me.PanelControl1.TabIndex = 7
        '
        'LabelControl1
        '
        Me.LabelControl1.AllowHtmlString = True
        Me.LabelControl1.AllowHtmlTextInToolTip = DevExpress.Utils.DefaultBoolean.[True]
        Me.LabelControl1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Roboto", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.Black
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Appearance.Options.UseForeColor = True
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl1.Location = New System.Drawing.Point(31, 228)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(507, 18)
        Me.LabelControl1.TabIndex = 12
        Me.LabelControl1.Text = " Don't miss your chance to meet us in Vegas for Certification && Deployment!"
        Me.LabelControl1.Visible = False
        '
        'HyperlinkLabelControl1
        '
        Me.HyperlinkLabelControl1.Appearance.Font = New System.Drawing.Font("Roboto", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperlinkLabelControl1.Appearance.Options.UseFont = True
        Me.HyperlinkLabelControl1.Location = New System.Drawing.Point(507, 228)
        Me.HyperlinkLabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HyperlinkLabelControl1.Name = "HyperlinkLabelControl1"
        Me.HyperlinkLabelControl1.Size = New System.Drawing.Size(75, 18)
        Me.HyperlinkLabelControl1.TabIndex = 11
        Me.HyperlinkLabelControl1.Text = "<href=https://events.example/learn>Learn more</href>"
        Me.HyperlinkLabelControl1.Visible = False
        '
        'MPB
        '
        Me.MPB.EditValue = 0
        Me.MPB.Location = New System.Drawing.Point(0, 0)
        Me.MPB.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MPB.Name = "MPB"
        Me.MPB.Size = New System.Drawing.Size(637, 16)
        Me.MPB.TabIndex = 9
        Me.MPB.Visible = False
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(253, 168)
        Me.CmdCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(132, 30)
        Me.CmdCancel.TabIndex = 8
        Me.CmdCancel.Text = "Cancel"
        '
        'Action
        '
        Me.Action.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Action.Appearance.Options.UseFont = True
        Me.Action.Appearance.Options.UseTextOptions = True
        Me.Action.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.Action.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.Action.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.Action.Dock = System.Windows.Forms.DockStyle.Top
        Me.Action.Location = New System.Drawing.Point(2, 2)
        Me.Action.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Action.Name = "Action"
        Me.Action.Size = New System.Drawing.Size(633, 52)
        Me.Action.TabIndex = 7
        '
        'txtStatus
        '
        Me.txtStatus.AllowHtmlString = True
        Me.txtStatus.AllowHtmlTextInToolTip = DevExpress.Utils.DefaultBoolean.[True]
        Me.txtStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtStatus.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtStatus.Appearance.Options.UseForeColor = True
        Me.txtStatus.Appearance.Options.UseTextOptions = True
        Me.txtStatus.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtStatus.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.txtStatus.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.txtStatus.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.txtStatus.Location = New System.Drawing.Point(16, 36)
        Me.txtStatus.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(605, 47)
        Me.txtStatus.TabIndex = 6
        Me.txtStatus.Text = "Status"
        '
        'PBC
        '
        Me.PBC.Location = New System.Drawing.Point(155, 94)
        Me.PBC.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PBC.Name = "PBC"
        Me.PBC.Properties.ShowTitle = True
        Me.PBC.Size = New System.Drawing.Size(328, 38)
        Me.PBC.TabIndex = 5
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.InitialImage = CType(resources.GetObject("Image1.InitialImage"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(220, 79)
        Me.Image1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(0, 26)
        Me.Image1.TabIndex = 4
        Me.Image1.TabStop = False
        Me.Image1.Visible = False
        '
        'frmStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 281)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IconOptions.Icon = CType(resources.GetObject("frmStatus.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.MPB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents MPB As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents CmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Action As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PBC As DevExpress.XtraEditors.ProgressBarControl
    Public WithEvents Image1 As PictureBox
    Friend WithEvents HyperlinkLabelControl1 As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
