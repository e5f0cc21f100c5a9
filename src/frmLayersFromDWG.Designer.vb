<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLayersFromDWG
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLayersFromDWG))
        Me.lstXingLayers = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
        Me.radioDesc = New DevExpress.XtraEditors.RadioGroup()
        Me.txtDescription = New DevExpress.XtraEditors.TextEdit()
        Me.chkUCase = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl52 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lstDbXingLayers = New DevExpress.XtraEditors.ListBoxControl()
        CType(Me.lstXingLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.radioDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUCase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstDbXingLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstXingLayers
        '
        Me.lstXingLayers.CheckOnClick = True
        Me.lstXingLayers.Location = New System.Drawing.Point(22, 32)
        Me.lstXingLayers.Name = "lstXingLayers"
        Me.lstXingLayers.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstXingLayers.Size = New System.Drawing.Size(247, 472)
        Me.lstXingLayers.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(324, 383)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(97, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(324, 434)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(97, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'radioDesc
        '
        Me.radioDesc.Location = New System.Drawing.Point(275, 181)
        Me.radioDesc.Name = "radioDesc"
        Me.radioDesc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.radioDesc.Properties.Appearance.Options.UseBackColor = True
        Me.radioDesc.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.radioDesc.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Use layer description", True, CType(True, Object)), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Use layer name as description", True, CType(False, Object)), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Overwrite layer description with", True, CType(False, Object))})
        Me.radioDesc.Size = New System.Drawing.Size(181, 84)
        Me.radioDesc.TabIndex = 6
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(296, 271)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(153, 20)
        Me.txtDescription.TabIndex = 7
        '
        'chkUCase
        '
        Me.chkUCase.EditValue = True
        Me.chkUCase.Location = New System.Drawing.Point(286, 115)
        Me.chkUCase.Name = "chkUCase"
        Me.chkUCase.Properties.Caption = "Force upper case description"
        Me.chkUCase.Size = New System.Drawing.Size(166, 20)
        Me.chkUCase.TabIndex = 8
        '
        'LabelControl52
        '
        Me.LabelControl52.Location = New System.Drawing.Point(24, 13)
        Me.LabelControl52.Name = "LabelControl52"
        Me.LabelControl52.Size = New System.Drawing.Size(140, 13)
        Me.LabelControl52.TabIndex = 9
        Me.LabelControl52.Text = "Layers from current drawing:"
        Me.LabelControl52.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(471, 13)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(169, 13)
        Me.LabelControl1.TabIndex = 10
        Me.LabelControl1.Text = "Xing Layers from project database:"
        Me.LabelControl1.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'lstDbXingLayers
        '
        Me.lstDbXingLayers.Location = New System.Drawing.Point(469, 33)
        Me.lstDbXingLayers.Name = "lstDbXingLayers"
        Me.lstDbXingLayers.Size = New System.Drawing.Size(247, 472)
        Me.lstDbXingLayers.TabIndex = 11
        '
        'frmLayersFromDWG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 549)
        Me.Controls.Add(Me.lstDbXingLayers)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.LabelControl52)
        Me.Controls.Add(Me.chkUCase)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.radioDesc)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lstXingLayers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("frmLayersFromDWG.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "frmLayersFromDWG"
        Me.Text = "Add Xing layers from Active DWG"
        CType(Me.lstXingLayers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.radioDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUCase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstDbXingLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstXingLayers As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents radioDesc As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents txtDescription As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkUCase As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl52 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lstDbXingLayers As DevExpress.XtraEditors.ListBoxControl
End Class
