<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OwnershipEnvirDataRow_Ctrl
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
        cbOwnerEnvTextStyle = New DevExpress.XtraEditors.LookUpEdit()
        TbSuffix = New DevExpress.XtraEditors.TextEdit()
        CbDescription = New DevExpress.XtraEditors.ComboBoxEdit()
        TbPrefix = New DevExpress.XtraEditors.TextEdit()
        btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Cbunderline = New DevExpress.XtraEditors.CheckEdit()
        CbCircle = New DevExpress.XtraEditors.CheckEdit()
        SpBubbleradius = New DevExpress.XtraEditors.SpinEdit()
        CbCircleLayer = New Layer_Ctrl()
        CType(cbOwnerEnvTextStyle.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(TbSuffix.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(CbDescription.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(TbPrefix.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Cbunderline.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(CbCircle.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(SpBubbleradius.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' cbOwnerEnvTextStyle
        ' 
        cbOwnerEnvTextStyle.Location = New Point(217, 2)
        cbOwnerEnvTextStyle.Margin = New Padding(3, 4, 3, 4)
        cbOwnerEnvTextStyle.Name = "cbOwnerEnvTextStyle"
        cbOwnerEnvTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cbOwnerEnvTextStyle.Properties.NullText = "Select Text Style"
        cbOwnerEnvTextStyle.Properties.NullValuePrompt = "Select Text Style"
        cbOwnerEnvTextStyle.Size = New Size(133, 22)
        cbOwnerEnvTextStyle.TabIndex = 38
        cbOwnerEnvTextStyle.Tag = ""
        cbOwnerEnvTextStyle.ToolTip = "Select the Text Style "
        cbOwnerEnvTextStyle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        cbOwnerEnvTextStyle.ToolTipTitle = "Text Style"
        ' 
        ' TbSuffix
        ' 
        TbSuffix.Location = New Point(160, 2)
        TbSuffix.Margin = New Padding(3, 4, 3, 4)
        TbSuffix.Name = "TbSuffix"
        TbSuffix.Size = New Size(54, 22)
        TbSuffix.TabIndex = 35
        TbSuffix.ToolTip = "Suffix for Description"
        TbSuffix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        TbSuffix.ToolTipTitle = "Data Row"
        ' 
        ' CbDescription
        ' 
        CbDescription.EditValue = "<Blank>"
        CbDescription.Location = New Point(56, 2)
        CbDescription.Margin = New Padding(3, 4, 3, 4)
        CbDescription.Name = "CbDescription"
        CbDescription.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        CbDescription.Properties.Items.AddRange(New Object() {"<Blank>", "ParcelNo", "OwnerName", "LinkedDoc", "LinkField", "Area", "ExtraDesc", "County", "State", "City", "Section", "Township", "Range", "City,State", "Section,Township,Range", "County,State", "Volume,Page", "Survey,Abstract", "Roddage", "Linear Distance", "Slope Distance"})
        CbDescription.Properties.NullText = "<Blank>"
        CbDescription.Properties.NullValuePrompt = "Select data for Row"
        CbDescription.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        CbDescription.Size = New Size(103, 22)
        CbDescription.TabIndex = 37
        CbDescription.ToolTip = "Description Data"
        CbDescription.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        CbDescription.ToolTipTitle = "Data Row"
        ' 
        ' TbPrefix
        ' 
        TbPrefix.Location = New Point(1, 2)
        TbPrefix.Margin = New Padding(3, 4, 3, 4)
        TbPrefix.Name = "TbPrefix"
        TbPrefix.Size = New Size(54, 22)
        TbPrefix.TabIndex = 36
        TbPrefix.ToolTip = "Prefix for Description"
        TbPrefix.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        TbPrefix.ToolTipTitle = "Data Row"
        ' 
        ' btnRefresh
        ' 
        btnRefresh.Appearance.Font = New Font("Wingdings 3", 11F)
        btnRefresh.Appearance.Options.UseFont = True
        btnRefresh.BackgroundImageLayout = ImageLayout.None
        btnRefresh.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        btnRefresh.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.TopCenter
        btnRefresh.Location = New Point(350, 4)
        btnRefresh.Margin = New Padding(3, 4, 3, 4)
        btnRefresh.Name = "btnRefresh"
        btnRefresh.Size = New Size(24, 22)
        btnRefresh.TabIndex = 41
        btnRefresh.Text = "P"
        btnRefresh.ToolTip = "Refresh Text Style"
        ' 
        ' Cbunderline
        ' 
        Cbunderline.Location = New Point(374, 4)
        Cbunderline.Margin = New Padding(3, 4, 3, 4)
        Cbunderline.Name = "Cbunderline"
        Cbunderline.Properties.Caption = "Underline"
        Cbunderline.Size = New Size(77, 24)
        Cbunderline.TabIndex = 39
        Cbunderline.Tag = ""
        Cbunderline.ToolTip = "Underline Data Row Text Option"
        Cbunderline.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Cbunderline.ToolTipTitle = "Data Row"
        ' 
        ' CbCircle
        ' 
        CbCircle.Location = New Point(451, 4)
        CbCircle.Margin = New Padding(3, 4, 3, 4)
        CbCircle.Name = "CbCircle"
        CbCircle.Properties.Caption = "Circle"
        CbCircle.Size = New Size(57, 24)
        CbCircle.TabIndex = 40
        CbCircle.Tag = ""
        CbCircle.ToolTip = "Circle Data Row Text Option"
        CbCircle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        CbCircle.ToolTipTitle = "Data Row"
        ' 
        ' SpBubbleradius
        ' 
        SpBubbleradius.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        SpBubbleradius.Location = New Point(688, 2)
        SpBubbleradius.Margin = New Padding(3, 4, 3, 4)
        SpBubbleradius.Name = "SpBubbleradius"
        SpBubbleradius.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        SpBubbleradius.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 327680})
        SpBubbleradius.RightToLeft = RightToLeft.No
        SpBubbleradius.Size = New Size(72, 24)
        SpBubbleradius.TabIndex = 47
        SpBubbleradius.ToolTip = "Radius of Bubble, Should be Larger than Text Height"
        SpBubbleradius.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        SpBubbleradius.ToolTipTitle = "Bubble"
        ' 
        ' CbCircleLayer
        ' 
        CbCircleLayer.DefaultLayerName = ""
        CbCircleLayer.Location = New Point(507, 2)
        CbCircleLayer.Margin = New Padding(3, 2, 3, 2)
        CbCircleLayer.Name = "CbCircleLayer"
        CbCircleLayer.Size = New Size(180, 26)
        CbCircleLayer.TabIndex = 12
        ' 
        ' OwnershipEnvirDataRow_Ctrl
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(SpBubbleradius)
        Controls.Add(btnRefresh)
        Controls.Add(Cbunderline)
        Controls.Add(CbCircle)
        Controls.Add(cbOwnerEnvTextStyle)
        Controls.Add(CbCircleLayer)
        Controls.Add(TbSuffix)
        Controls.Add(CbDescription)
        Controls.Add(TbPrefix)
        Margin = New Padding(3, 2, 3, 2)
        Name = "OwnershipEnvirDataRow_Ctrl"
        Size = New Size(766, 30)
        CType(cbOwnerEnvTextStyle.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(TbSuffix.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(CbDescription.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(TbPrefix.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Cbunderline.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(CbCircle.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(SpBubbleradius.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents cbOwnerEnvTextStyle As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents TbSuffix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CbDescription As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Cbunderline As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CbCircle As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CbCircleLayer As Layer_Ctrl
    Friend WithEvents SpBubbleradius As DevExpress.XtraEditors.SpinEdit
End Class
