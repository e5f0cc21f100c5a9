<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Layer_Ctrl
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
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Me.Layer = New DevExpress.XtraEditors.TextEdit()
        Me.CbLayer = New DevExpress.XtraEditors.LookUpEdit()
        Me.CmdNewlayer = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.Layer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbLayer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Layer
        '
        Me.Layer.Location = New System.Drawing.Point(1, 1)
        Me.Layer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Layer.Name = "Layer"
        Me.Layer.Properties.NullValuePrompt = "Select Layer"
        Me.Layer.Properties.NullValuePromptShowForEmptyValue = True
        Me.Layer.Size = New System.Drawing.Size(117, 22)
        Me.Layer.TabIndex = 12
        '
        'CbLayer
        '
        Me.CbLayer.EditValue = ""
        Me.CbLayer.EnterMoveNextControl = True
        Me.CbLayer.Location = New System.Drawing.Point(1, 1)
        Me.CbLayer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbLayer.Name = "CbLayer"
        Me.CbLayer.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.CbLayer.Properties.BestFitRowCount = 1
        Me.CbLayer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbLayer.Properties.NullText = ""
        Me.CbLayer.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.CbLayer.Size = New System.Drawing.Size(136, 22)
        Me.CbLayer.TabIndex = 13
        Me.CbLayer.TabStop = False
        '
        'CmdNewlayer
        '
        Me.CmdNewlayer.Location = New System.Drawing.Point(143, 1)
        Me.CmdNewlayer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdNewlayer.Name = "CmdNewlayer"
        Me.CmdNewlayer.Size = New System.Drawing.Size(28, 22)
        ToolTipTitleItem1.Text = "Layer"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Create New Layer"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.CmdNewlayer.SuperTip = SuperToolTip1
        Me.CmdNewlayer.TabIndex = 14
        Me.CmdNewlayer.Text = "..."
        Me.CmdNewlayer.ToolTip = "Create New Layer"
        Me.CmdNewlayer.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.CmdNewlayer.ToolTipTitle = "Layer"
        '
        'Layer_ControlX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CmdNewlayer)
        Me.Controls.Add(Me.Layer)
        Me.Controls.Add(Me.CbLayer)
        Me.Name = "Layer_ControlX"
        Me.Size = New System.Drawing.Size(175, 26)
        CType(Me.Layer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbLayer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Layer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CbLayer As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents CmdNewlayer As DevExpress.XtraEditors.SimpleButton
End Class
