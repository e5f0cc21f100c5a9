<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class EditAlignment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditAlignment))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.radScanOption = New DevExpress.XtraEditors.RadioGroup()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.CboAlignments = New DevExpress.XtraEditors.LookUpEdit()
        Me.CmdUpdateAlign = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl5 = New DevExpress.XtraEditors.GroupControl()
        Me.cbDesignator = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblParent = New DevExpress.XtraEditors.LabelControl()
        Me.CboAlignmentsParent = New DevExpress.XtraEditors.LookUpEdit()
        Me.chkInterstate = New DevExpress.XtraEditors.CheckEdit()
        Me.cbLineType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cbProductType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbRouteType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.radScanOption.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CboAlignments.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl5.SuspendLayout()
        CType(Me.cbDesignator.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CboAlignmentsParent.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkInterstate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbLineType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbProductType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbRouteType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.radScanOption)
        Me.GroupControl1.Location = New System.Drawing.Point(19, 55)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(307, 71)
        Me.GroupControl1.TabIndex = 34
        Me.GroupControl1.Text = "Scanning Option"
        '
        'radScanOption
        '
        Me.radScanOption.Location = New System.Drawing.Point(24, 29)
        Me.radScanOption.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radScanOption.Name = "radScanOption"
        Me.radScanOption.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.radScanOption.Properties.Appearance.Options.UseBackColor = True
        Me.radScanOption.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.radScanOption.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Horizontal Stations"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Slope Stations")})
        Me.radScanOption.Size = New System.Drawing.Size(263, 31)
        Me.radScanOption.TabIndex = 22
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(19, 9)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(85, 13)
        Me.LabelControl6.TabIndex = 33
        Me.LabelControl6.Text = "Select Centerline:"
        '
        'CboAlignments
        '
        Me.CboAlignments.Location = New System.Drawing.Point(19, 24)
        Me.CboAlignments.Name = "CboAlignments"
        Me.CboAlignments.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CboAlignments.Properties.NullText = "Select Centerline"
        Me.CboAlignments.Properties.NullValuePrompt = "Select Centerline"
        Me.CboAlignments.Properties.NullValuePromptShowForEmptyValue = True
        Me.CboAlignments.Size = New System.Drawing.Size(307, 20)
        Me.CboAlignments.TabIndex = 32
        '
        'CmdUpdateAlign
        '
        Me.CmdUpdateAlign.Location = New System.Drawing.Point(102, 335)
        Me.CmdUpdateAlign.Name = "CmdUpdateAlign"
        Me.CmdUpdateAlign.Size = New System.Drawing.Size(135, 19)
        Me.CmdUpdateAlign.TabIndex = 31
        Me.CmdUpdateAlign.Text = "Update Centerline"
        '
        'GroupControl5
        '
        Me.GroupControl5.Controls.Add(Me.cbDesignator)
        Me.GroupControl5.Controls.Add(Me.lblParent)
        Me.GroupControl5.Controls.Add(Me.CboAlignmentsParent)
        Me.GroupControl5.Controls.Add(Me.chkInterstate)
        Me.GroupControl5.Controls.Add(Me.cbLineType)
        Me.GroupControl5.Controls.Add(Me.LabelControl5)
        Me.GroupControl5.Controls.Add(Me.cbProductType)
        Me.GroupControl5.Controls.Add(Me.LabelControl3)
        Me.GroupControl5.Controls.Add(Me.LabelControl2)
        Me.GroupControl5.Controls.Add(Me.cbRouteType)
        Me.GroupControl5.Controls.Add(Me.LabelControl9)
        Me.GroupControl5.Location = New System.Drawing.Point(19, 140)
        Me.GroupControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupControl5.Name = "GroupControl5"
        Me.GroupControl5.Size = New System.Drawing.Size(307, 183)
        Me.GroupControl5.TabIndex = 30
        Me.GroupControl5.Text = "Centerline Options"
        '
        'cbDesignator
        '
        Me.cbDesignator.Location = New System.Drawing.Point(83, 50)
        Me.cbDesignator.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbDesignator.Name = "cbDesignator"
        Me.cbDesignator.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbDesignator.Properties.Items.AddRange(New Object() {"NGL", "Gas", "Liquids"})
        Me.cbDesignator.Properties.NullValuePrompt = "DWGNAME:HANDLE"
        Me.cbDesignator.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbDesignator.Size = New System.Drawing.Size(207, 20)
        Me.cbDesignator.TabIndex = 28
        '
        'lblParent
        '
        Me.lblParent.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblParent.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblParent.Location = New System.Drawing.Point(4, 150)
        Me.lblParent.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.Size = New System.Drawing.Size(37, 13)
        Me.lblParent.TabIndex = 27
        Me.lblParent.Text = "Parent"
        Me.lblParent.Visible = False
        '
        'CboAlignmentsParent
        '
        Me.CboAlignmentsParent.Location = New System.Drawing.Point(43, 147)
        Me.CboAlignmentsParent.Name = "CboAlignmentsParent"
        Me.CboAlignmentsParent.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CboAlignmentsParent.Properties.NullText = "AID"
        Me.CboAlignmentsParent.Properties.NullValuePrompt = "AID"
        Me.CboAlignmentsParent.Properties.NullValuePromptShowForEmptyValue = True
        Me.CboAlignmentsParent.Size = New System.Drawing.Size(246, 20)
        Me.CboAlignmentsParent.TabIndex = 26
        Me.CboAlignmentsParent.Visible = False
        '
        'chkInterstate
        '
        Me.chkInterstate.Location = New System.Drawing.Point(83, 30)
        Me.chkInterstate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkInterstate.Name = "chkInterstate"
        Me.chkInterstate.Properties.Caption = "Interstate"
        Me.chkInterstate.Size = New System.Drawing.Size(71, 19)
        Me.chkInterstate.TabIndex = 8
        '
        'cbLineType
        '
        Me.cbLineType.Location = New System.Drawing.Point(83, 122)
        Me.cbLineType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbLineType.Name = "cbLineType"
        Me.cbLineType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLineType.Properties.Items.AddRange(New Object() {"Jurisdiction", "DOT", "Non-Jurisdictional", "Regulated", "Non-Regulated", "Reroute"})
        Me.cbLineType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbLineType.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbLineType.Size = New System.Drawing.Size(207, 20)
        Me.cbLineType.TabIndex = 5
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl5.Location = New System.Drawing.Point(11, 125)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl5.TabIndex = 4
        Me.LabelControl5.Text = "Line Type"
        '
        'cbProductType
        '
        Me.cbProductType.Location = New System.Drawing.Point(83, 74)
        Me.cbProductType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbProductType.Name = "cbProductType"
        Me.cbProductType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbProductType.Properties.Items.AddRange(New Object() {"NGL", "Gas", "Liquids"})
        Me.cbProductType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbProductType.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbProductType.Size = New System.Drawing.Size(207, 20)
        Me.cbProductType.TabIndex = 3
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl3.Location = New System.Drawing.Point(11, 77)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Product Type"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl2.Location = New System.Drawing.Point(11, 53)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Designator"
        '
        'cbRouteType
        '
        Me.cbRouteType.Location = New System.Drawing.Point(83, 98)
        Me.cbRouteType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbRouteType.Name = "cbRouteType"
        Me.cbRouteType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbRouteType.Properties.Items.AddRange(New Object() {"Mainline", "Lateral", "Gathering"})
        Me.cbRouteType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbRouteType.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbRouteType.Size = New System.Drawing.Size(207, 20)
        Me.cbRouteType.TabIndex = 7
        '
        'LabelControl9
        '
        Me.LabelControl9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl9.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl9.Location = New System.Drawing.Point(11, 100)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl9.TabIndex = 6
        Me.LabelControl9.Text = "Route Type"
        '
        'EditAlignment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 363)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.CboAlignments)
        Me.Controls.Add(Me.CmdUpdateAlign)
        Me.Controls.Add(Me.GroupControl5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditAlignment"
        Me.Text = "Edit Centerline"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.radScanOption.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CboAlignments.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl5.ResumeLayout(False)
        CType(Me.cbDesignator.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CboAlignmentsParent.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkInterstate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbLineType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProductType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbRouteType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents radScanOption As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CboAlignments As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents CmdUpdateAlign As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbDesignator As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblParent As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CboAlignmentsParent As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents chkInterstate As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbLineType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbProductType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbRouteType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
End Class
