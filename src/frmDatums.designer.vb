<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatums
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatums))
        Me.cbSheets = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmdok = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdsave = New DevExpress.XtraEditors.SimpleButton()
        Me.tbcurrentdatum = New DevExpress.XtraEditors.TextEdit()
        Me.tbDatum = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lbgv = New DevExpress.XtraEditors.ListBoxControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.cbSheets.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbcurrentdatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbSheets
        '
        Me.cbSheets.Location = New System.Drawing.Point(23, 49)
        Me.cbSheets.Name = "cbSheets"
        Me.cbSheets.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbSheets.Size = New System.Drawing.Size(118, 20)
        Me.cbSheets.TabIndex = 79
        '
        'cmdok
        '
        Me.cmdok.Location = New System.Drawing.Point(175, 258)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.Size = New System.Drawing.Size(95, 23)
        Me.cmdok.TabIndex = 78
        Me.cmdok.Text = "OK"
        '
        'cmdsave
        '
        Me.cmdsave.Location = New System.Drawing.Point(175, 217)
        Me.cmdsave.Name = "cmdsave"
        Me.cmdsave.Size = New System.Drawing.Size(95, 23)
        Me.cmdsave.TabIndex = 77
        Me.cmdsave.Text = "Apply"
        '
        'tbcurrentdatum
        '
        Me.tbcurrentdatum.EditValue = ""
        Me.tbcurrentdatum.Location = New System.Drawing.Point(175, 117)
        Me.tbcurrentdatum.Name = "tbcurrentdatum"
        Me.tbcurrentdatum.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.tbcurrentdatum.Properties.Appearance.Options.UseBackColor = True
        Me.tbcurrentdatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbcurrentdatum.Size = New System.Drawing.Size(112, 20)
        Me.tbcurrentdatum.TabIndex = 76
        '
        'tbDatum
        '
        Me.tbDatum.EditValue = ""
        Me.tbDatum.Location = New System.Drawing.Point(175, 178)
        Me.tbDatum.Name = "tbDatum"
        Me.tbDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbDatum.Size = New System.Drawing.Size(112, 20)
        Me.tbDatum.TabIndex = 75
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(175, 159)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(55, 13)
        Me.LabelControl4.TabIndex = 74
        Me.LabelControl4.Text = "New Datum"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(175, 101)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl3.TabIndex = 73
        Me.LabelControl3.Text = "Current Datum"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.LabelControl2.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LabelControl2.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat
        Me.LabelControl2.Location = New System.Drawing.Point(175, 30)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(133, 39)
        Me.LabelControl2.TabIndex = 72
        Me.LabelControl2.Text = "You must execute sheets before you can set datums per sheet!"
        '
        'lbgv
        '
        Me.lbgv.Location = New System.Drawing.Point(23, 120)
        Me.lbgv.Name = "lbgv"
        Me.lbgv.Size = New System.Drawing.Size(118, 161)
        Me.lbgv.TabIndex = 71
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(23, 101)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl1.TabIndex = 70
        Me.LabelControl1.Text = "Graph Views"
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(23, 30)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(33, 13)
        Me.LabelControl15.TabIndex = 69
        Me.LabelControl15.Text = "Sheets"
        '
        'frmDatums
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(331, 311)
        Me.Controls.Add(Me.cbSheets)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.cmdsave)
        Me.Controls.Add(Me.tbcurrentdatum)
        Me.Controls.Add(Me.tbDatum)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.lbgv)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.LabelControl15)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDatums"
        Me.Text = "User Datums"
        CType(Me.cbSheets.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbcurrentdatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbSheets As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmdok As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdsave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbcurrentdatum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDatum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbgv As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
End Class
