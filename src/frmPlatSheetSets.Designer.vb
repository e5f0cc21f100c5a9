<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlatSheetSets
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
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.tbScale = New DevExpress.XtraEditors.SpinEdit()
        Me.chkAutoScale = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMetricUnits = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUSUnits = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl21 = New DevExpress.XtraEditors.LabelControl()
        Me.btnBorderRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.tbDWGNo = New DevExpress.XtraEditors.TextEdit()
        Me.tbDwgNoIncr = New DevExpress.XtraEditors.SpinEdit()
        Me.tbDWGNo_old = New DevExpress.XtraEditors.SpinEdit()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lblTotLFSS = New DevExpress.XtraEditors.TextEdit()
        Me.lblTotLF = New DevExpress.XtraEditors.TextEdit()
        Me.lblEsta = New DevExpress.XtraEditors.TextEdit()
        Me.lblBsta = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDwgNoPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.tbPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.DdBorder = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmdBorder = New DevExpress.XtraEditors.SimpleButton()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl20 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDesc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.chkUserTractNo = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAutoScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.chkMetricUnits.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUSUnits.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoIncr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDWGNo_old.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUserTractNo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.chkUserTractNo)
        Me.PanelControl1.Controls.Add(Me.tbScale)
        Me.PanelControl1.Controls.Add(Me.chkAutoScale)
        Me.PanelControl1.Controls.Add(Me.GroupBox1)
        Me.PanelControl1.Controls.Add(Me.LabelControl21)
        Me.PanelControl1.Controls.Add(Me.btnBorderRefresh)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoIncr)
        Me.PanelControl1.Controls.Add(Me.tbDWGNo_old)
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.cmdOK)
        Me.PanelControl1.Controls.Add(Me.GroupControl1)
        Me.PanelControl1.Controls.Add(Me.tbDwgNoPrefix)
        Me.PanelControl1.Controls.Add(Me.tbPrefix)
        Me.PanelControl1.Controls.Add(Me.DdBorder)
        Me.PanelControl1.Controls.Add(Me.cmdBorder)
        Me.PanelControl1.Controls.Add(Me.tbName)
        Me.PanelControl1.Controls.Add(Me.LabelControl6)
        Me.PanelControl1.Controls.Add(Me.LabelControl7)
        Me.PanelControl1.Controls.Add(Me.LabelControl12)
        Me.PanelControl1.Controls.Add(Me.LabelControl20)
        Me.PanelControl1.Controls.Add(Me.LabelControl11)
        Me.PanelControl1.Controls.Add(Me.LabelControl10)
        Me.PanelControl1.Controls.Add(Me.LabelControl9)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.tbDesc)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(917, 545)
        Me.PanelControl1.TabIndex = 5
        '
        'tbScale
        '
        Me.tbScale.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbScale.Location = New System.Drawing.Point(171, 240)
        Me.tbScale.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbScale.Name = "tbScale"
        Me.tbScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbScale.Size = New System.Drawing.Size(184, 22)
        Me.tbScale.TabIndex = 36
        Me.tbScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'chkAutoScale
        '
        Me.chkAutoScale.Location = New System.Drawing.Point(363, 241)
        Me.chkAutoScale.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkAutoScale.Name = "chkAutoScale"
        Me.chkAutoScale.Properties.Caption = "Auto"
        Me.chkAutoScale.Size = New System.Drawing.Size(61, 24)
        Me.chkAutoScale.TabIndex = 35
        Me.chkAutoScale.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw ar" &
    "ea."
        Me.chkAutoScale.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMetricUnits)
        Me.GroupBox1.Controls.Add(Me.chkUSUnits)
        Me.GroupBox1.Location = New System.Drawing.Point(171, 188)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(184, 42)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        '
        'chkMetricUnits
        '
        Me.chkMetricUnits.Location = New System.Drawing.Point(19, 11)
        Me.chkMetricUnits.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkMetricUnits.Name = "chkMetricUnits"
        Me.chkMetricUnits.Properties.Caption = "Metric"
        Me.chkMetricUnits.Size = New System.Drawing.Size(72, 24)
        Me.chkMetricUnits.TabIndex = 19
        Me.chkMetricUnits.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw ar" &
    "ea."
        Me.chkMetricUnits.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'chkUSUnits
        '
        Me.chkUSUnits.Location = New System.Drawing.Point(111, 9)
        Me.chkUSUnits.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkUSUnits.Name = "chkUSUnits"
        Me.chkUSUnits.Properties.Caption = "US"
        Me.chkUSUnits.Size = New System.Drawing.Size(61, 24)
        Me.chkUSUnits.TabIndex = 34
        Me.chkUSUnits.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw ar" &
    "ea."
        Me.chkUSUnits.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(43, 140)
        Me.LabelControl21.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(43, 16)
        Me.LabelControl21.TabIndex = 32
        Me.LabelControl21.Text = "Border:"
        '
        'btnBorderRefresh
        '
        Me.btnBorderRefresh.Appearance.Font = New System.Drawing.Font("Wingdings 3", 11.0!)
        Me.btnBorderRefresh.Appearance.Options.UseFont = True
        Me.btnBorderRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnBorderRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.btnBorderRefresh.Enabled = False
        Me.btnBorderRefresh.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnBorderRefresh.Location = New System.Drawing.Point(391, 136)
        Me.btnBorderRefresh.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnBorderRefresh.Name = "btnBorderRefresh"
        Me.btnBorderRefresh.Size = New System.Drawing.Size(31, 35)
        Me.btnBorderRefresh.TabIndex = 31
        Me.btnBorderRefresh.Text = "P"
        Me.btnBorderRefresh.ToolTip = "Refresh Text Style"
        Me.btnBorderRefresh.Visible = False
        '
        'tbDWGNo
        '
        Me.tbDWGNo.EditValue = "1"
        Me.tbDWGNo.Location = New System.Drawing.Point(171, 360)
        Me.tbDWGNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbDWGNo.Name = "tbDWGNo"
        Me.tbDWGNo.Properties.MaxLength = 255
        Me.tbDWGNo.Properties.NullValuePrompt = "Group Description"
        Me.tbDWGNo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbDWGNo.Size = New System.Drawing.Size(184, 22)
        Me.tbDWGNo.TabIndex = 13
        Me.tbDWGNo.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDwgNoIncr
        '
        Me.tbDwgNoIncr.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Enabled = False
        Me.tbDwgNoIncr.Location = New System.Drawing.Point(171, 400)
        Me.tbDwgNoIncr.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbDwgNoIncr.Name = "tbDwgNoIncr"
        Me.tbDwgNoIncr.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDwgNoIncr.Properties.MaxValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbDwgNoIncr.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.tbDwgNoIncr.Properties.NullText = "1"
        Me.tbDwgNoIncr.Size = New System.Drawing.Size(184, 22)
        Me.tbDwgNoIncr.TabIndex = 14
        Me.tbDwgNoIncr.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbDWGNo_old
        '
        Me.tbDWGNo_old.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbDWGNo_old.Location = New System.Drawing.Point(171, 360)
        Me.tbDWGNo_old.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbDWGNo_old.Name = "tbDWGNo_old"
        Me.tbDWGNo_old.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.tbDWGNo_old.Size = New System.Drawing.Size(132, 22)
        Me.tbDWGNo_old.TabIndex = 12
        Me.tbDWGNo_old.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(487, 471)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 35)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "Close"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(190, 471)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(156, 35)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "Generate Templates"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.lblTotLFSS)
        Me.GroupControl1.Controls.Add(Me.lblTotLF)
        Me.GroupControl1.Controls.Add(Me.lblEsta)
        Me.GroupControl1.Controls.Add(Me.lblBsta)
        Me.GroupControl1.Controls.Add(Me.LabelControl17)
        Me.GroupControl1.Controls.Add(Me.LabelControl15)
        Me.GroupControl1.Controls.Add(Me.LabelControl14)
        Me.GroupControl1.Controls.Add(Me.LabelControl13)
        Me.GroupControl1.Location = New System.Drawing.Point(477, 19)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(428, 219)
        Me.GroupControl1.TabIndex = 7
        Me.GroupControl1.Text = "Centerline Info:"
        '
        'lblTotLFSS
        '
        Me.lblTotLFSS.Location = New System.Drawing.Point(111, 166)
        Me.lblTotLFSS.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lblTotLFSS.Name = "lblTotLFSS"
        Me.lblTotLFSS.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLFSS.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLFSS.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLFSS.Properties.ReadOnly = True
        Me.lblTotLFSS.Size = New System.Drawing.Size(299, 22)
        Me.lblTotLFSS.TabIndex = 1
        '
        'lblTotLF
        '
        Me.lblTotLF.Location = New System.Drawing.Point(111, 122)
        Me.lblTotLF.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lblTotLF.Name = "lblTotLF"
        Me.lblTotLF.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblTotLF.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblTotLF.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblTotLF.Properties.ReadOnly = True
        Me.lblTotLF.Size = New System.Drawing.Size(299, 22)
        Me.lblTotLF.TabIndex = 1
        '
        'lblEsta
        '
        Me.lblEsta.Location = New System.Drawing.Point(111, 82)
        Me.lblEsta.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lblEsta.Name = "lblEsta"
        Me.lblEsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblEsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblEsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblEsta.Properties.ReadOnly = True
        Me.lblEsta.Size = New System.Drawing.Size(299, 22)
        Me.lblEsta.TabIndex = 1
        '
        'lblBsta
        '
        Me.lblBsta.Location = New System.Drawing.Point(111, 46)
        Me.lblBsta.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lblBsta.Name = "lblBsta"
        Me.lblBsta.Properties.AppearanceReadOnly.BorderColor = System.Drawing.Color.Transparent
        Me.lblBsta.Properties.AppearanceReadOnly.ForeColor = System.Drawing.Color.Black
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseBorderColor = True
        Me.lblBsta.Properties.AppearanceReadOnly.Options.UseForeColor = True
        Me.lblBsta.Properties.ReadOnly = True
        Me.lblBsta.Size = New System.Drawing.Size(299, 22)
        Me.lblBsta.TabIndex = 1
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(13, 171)
        Me.LabelControl17.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl17.TabIndex = 0
        Me.LabelControl17.Text = "Slope Length:"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(13, 128)
        Me.LabelControl15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl15.TabIndex = 0
        Me.LabelControl15.Text = "Horiz. Length:"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(13, 88)
        Me.LabelControl14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(70, 16)
        Me.LabelControl14.TabIndex = 0
        Me.LabelControl14.Text = "End Station:"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(13, 51)
        Me.LabelControl13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(80, 16)
        Me.LabelControl13.TabIndex = 0
        Me.LabelControl13.Text = "Begin Station:"
        '
        'tbDwgNoPrefix
        '
        Me.tbDwgNoPrefix.Location = New System.Drawing.Point(171, 320)
        Me.tbDwgNoPrefix.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbDwgNoPrefix.Name = "tbDwgNoPrefix"
        Me.tbDwgNoPrefix.Size = New System.Drawing.Size(184, 22)
        Me.tbDwgNoPrefix.TabIndex = 12
        Me.tbDwgNoPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbPrefix
        '
        Me.tbPrefix.Location = New System.Drawing.Point(171, 280)
        Me.tbPrefix.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbPrefix.Name = "tbPrefix"
        Me.tbPrefix.Size = New System.Drawing.Size(184, 22)
        Me.tbPrefix.TabIndex = 11
        Me.tbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'DdBorder
        '
        Me.DdBorder.Location = New System.Drawing.Point(100, 138)
        Me.DdBorder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DdBorder.Name = "DdBorder"
        Me.DdBorder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Delete)})
        Me.DdBorder.Properties.NullText = ""
        Me.DdBorder.Properties.NullValuePrompt = "Select Border for Group"
        Me.DdBorder.Size = New System.Drawing.Size(285, 22)
        Me.DdBorder.TabIndex = 5
        Me.DdBorder.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdBorder
        '
        Me.cmdBorder.Enabled = False
        Me.cmdBorder.Location = New System.Drawing.Point(43, 471)
        Me.cmdBorder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdBorder.Name = "cmdBorder"
        Me.cmdBorder.Size = New System.Drawing.Size(100, 35)
        Me.cmdBorder.TabIndex = 4
        Me.cmdBorder.Text = "Border"
        Me.cmdBorder.Visible = False
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(100, 31)
        Me.tbName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.MaxLength = 50
        Me.tbName.Properties.NullValuePrompt = "Group Name "
        Me.tbName.Size = New System.Drawing.Size(285, 22)
        Me.tbName.TabIndex = 1
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(125, 202)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(33, 16)
        Me.LabelControl6.TabIndex = 0
        Me.LabelControl6.Text = "Units:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(97, 244)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(61, 16)
        Me.LabelControl7.TabIndex = 0
        Me.LabelControl7.Text = "Plat Scale:"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(45, 402)
        Me.LabelControl12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(105, 16)
        Me.LabelControl12.TabIndex = 0
        Me.LabelControl12.Text = "Drawing No. Incr.:"
        '
        'LabelControl20
        '
        Me.LabelControl20.Location = New System.Drawing.Point(828, 692)
        Me.LabelControl20.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl20.Name = "LabelControl20"
        Me.LabelControl20.Size = New System.Drawing.Size(90, 16)
        Me.LabelControl20.TabIndex = 0
        Me.LabelControl20.Text = "PS XREF Prefix:"
        Me.LabelControl20.Visible = False
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(43, 362)
        Me.LabelControl11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl11.TabIndex = 0
        Me.LabelControl11.Text = "Start Drawing No.:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(62, 322)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(89, 16)
        Me.LabelControl10.TabIndex = 0
        Me.LabelControl10.Text = "Dwg No. Prefix:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(55, 282)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(98, 16)
        Me.LabelControl9.TabIndex = 0
        Me.LabelControl9.Text = "File Name Prefix:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(15, 86)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(68, 16)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Description:"
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(100, 82)
        Me.tbDesc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.MaxLength = 255
        Me.tbDesc.Properties.NullValuePrompt = "Group Description"
        Me.tbDesc.Size = New System.Drawing.Size(285, 22)
        Me.tbDesc.TabIndex = 2
        Me.tbDesc.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(49, 34)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Name:"
        '
        'chkUserTractNo
        '
        Me.chkUserTractNo.Location = New System.Drawing.Point(363, 279)
        Me.chkUserTractNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkUserTractNo.Name = "chkUserTractNo"
        Me.chkUserTractNo.Properties.Caption = "Use Tract No."
        Me.chkUserTractNo.Size = New System.Drawing.Size(107, 24)
        Me.chkUserTractNo.TabIndex = 37
        Me.chkUserTractNo.ToolTip = "Create Viewport to the maximum size specified in the border settings for draw ar" &
    "ea."
        Me.chkUserTractNo.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'frmPlatSheetSets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(917, 545)
        Me.Controls.Add(Me.PanelControl1)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmPlatSheetSets"
        Me.Text = "Plat Group"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.tbScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAutoScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.chkMetricUnits.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUSUnits.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoIncr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDWGNo_old.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.lblTotLFSS.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTotLF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblEsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBsta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwgNoPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUserTractNo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnBorderRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbDWGNo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDwgNoIncr As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbDWGNo_old As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblTotLFSS As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTotLF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblEsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblBsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDwgNoPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DdBorder As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdBorder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl20 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMetricUnits As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUSUnits As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAutoScale As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents chkUserTractNo As DevExpress.XtraEditors.CheckEdit

End Class
