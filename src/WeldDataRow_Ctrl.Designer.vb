<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeldDataRow_Ctrl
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
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.CbtextStyle = New DevExpress.XtraEditors.LookUpEdit()
        Me.TbSuffix = New DevExpress.XtraEditors.TextEdit()
        Me.CbField = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TbPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.seWeldBndPerc = New DevExpress.XtraEditors.SpinEdit()
        Me.CbHyperlink = New DevExpress.XtraEditors.CheckEdit()
        Me.CbFieldHyperlink = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.CbtextStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbField.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seWeldBndPerc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbHyperlink.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbFieldHyperlink.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRefresh
        '
        Me.btnRefresh.Appearance.Font = New System.Drawing.Font("Wingdings 3", 11.0!)
        Me.btnRefresh.Appearance.Options.UseFont = True
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.[Default]
        Me.btnRefresh.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefresh.Location = New System.Drawing.Point(405, 6)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(24, 22)
        Me.btnRefresh.TabIndex = 28
        Me.btnRefresh.Text = "P"
        Me.btnRefresh.ToolTip = "Refresh Text Style"
        '
        'CbtextStyle
        '
        Me.CbtextStyle.Location = New System.Drawing.Point(258, 4)
        Me.CbtextStyle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbtextStyle.Name = "CbtextStyle"
        Me.CbtextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbtextStyle.Properties.NullText = "Select Text Style"
        Me.CbtextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.CbtextStyle.Size = New System.Drawing.Size(146, 22)
        Me.CbtextStyle.TabIndex = 27
        Me.CbtextStyle.ToolTip = "Text Style for the selected Field."
        Me.CbtextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbtextStyle.ToolTipTitle = "Text Style"
        '
        'TbSuffix
        '
        Me.TbSuffix.Location = New System.Drawing.Point(195, 4)
        Me.TbSuffix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbSuffix.Name = "TbSuffix"
        Me.TbSuffix.Size = New System.Drawing.Size(61, 22)
        Me.TbSuffix.TabIndex = 25
        Me.TbSuffix.ToolTip = "Suffix for Field"
        Me.TbSuffix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbSuffix.ToolTipTitle = "Data Row"
        '
        'CbField
        '
        Me.CbField.EditValue = "<Blank>"
        Me.CbField.Location = New System.Drawing.Point(68, 4)
        Me.CbField.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbField.Name = "CbField"
        Me.CbField.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbField.Properties.Items.AddRange(New Object() {"<Blank>"})
        Me.CbField.Properties.NullText = "<Blank>"
        Me.CbField.Properties.NullValuePrompt = "Select data for Row"
        Me.CbField.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CbField.Size = New System.Drawing.Size(123, 22)
        Me.CbField.TabIndex = 26
        Me.CbField.ToolTip = "Field Data"
        Me.CbField.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbField.ToolTipTitle = "Data Row"
        '
        'TbPrefix
        '
        Me.TbPrefix.Location = New System.Drawing.Point(3, 4)
        Me.TbPrefix.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbPrefix.Name = "TbPrefix"
        Me.TbPrefix.Size = New System.Drawing.Size(61, 22)
        Me.TbPrefix.TabIndex = 24
        Me.TbPrefix.ToolTip = "Prefix for Field"
        Me.TbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.TbPrefix.ToolTipTitle = "Data Row"
        '
        'seWeldBndPerc
        '
        Me.seWeldBndPerc.EditValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.seWeldBndPerc.Location = New System.Drawing.Point(431, 4)
        Me.seWeldBndPerc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.seWeldBndPerc.Name = "seWeldBndPerc"
        Me.seWeldBndPerc.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.seWeldBndPerc.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.seWeldBndPerc.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.seWeldBndPerc.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.seWeldBndPerc.Size = New System.Drawing.Size(59, 24)
        Me.seWeldBndPerc.TabIndex = 34
        '
        'CbHyperlink
        '
        Me.CbHyperlink.Location = New System.Drawing.Point(495, 4)
        Me.CbHyperlink.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbHyperlink.Name = "CbHyperlink"
        Me.CbHyperlink.Properties.Caption = "Hyperlink"
        Me.CbHyperlink.Size = New System.Drawing.Size(83, 24)
        Me.CbHyperlink.TabIndex = 40
        Me.CbHyperlink.Tag = ""
        Me.CbHyperlink.ToolTip = "Attach hyperlink to text"
        Me.CbHyperlink.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbHyperlink.ToolTipTitle = "Data Row"
        '
        'CbFieldHyperlink
        '
        Me.CbFieldHyperlink.EditValue = "<Blank>"
        Me.CbFieldHyperlink.Enabled = False
        Me.CbFieldHyperlink.Location = New System.Drawing.Point(571, 4)
        Me.CbFieldHyperlink.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbFieldHyperlink.Name = "CbFieldHyperlink"
        Me.CbFieldHyperlink.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbFieldHyperlink.Properties.Items.AddRange(New Object() {"<Blank>"})
        Me.CbFieldHyperlink.Properties.NullText = "<Blank>"
        Me.CbFieldHyperlink.Properties.NullValuePrompt = "Select data for Row"
        Me.CbFieldHyperlink.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CbFieldHyperlink.Size = New System.Drawing.Size(133, 22)
        Me.CbFieldHyperlink.TabIndex = 41
        Me.CbFieldHyperlink.ToolTip = "Field Data"
        Me.CbFieldHyperlink.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbFieldHyperlink.ToolTipTitle = "Data Row"
        '
        'WeldDataRow_Ctrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CbFieldHyperlink)
        Me.Controls.Add(Me.CbHyperlink)
        Me.Controls.Add(Me.seWeldBndPerc)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.CbtextStyle)
        Me.Controls.Add(Me.TbSuffix)
        Me.Controls.Add(Me.CbField)
        Me.Controls.Add(Me.TbPrefix)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "WeldDataRow_Ctrl"
        Me.Size = New System.Drawing.Size(709, 30)
        CType(Me.CbtextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbSuffix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbField.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.seWeldBndPerc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbHyperlink.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbFieldHyperlink.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CbtextStyle As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents TbSuffix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CbField As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents seWeldBndPerc As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents CbHyperlink As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CbFieldHyperlink As DevExpress.XtraEditors.ComboBoxEdit
End Class
