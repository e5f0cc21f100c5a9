<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Monument_Ctrl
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
        Me.cbMonumentCode = New DevExpress.XtraEditors.LookUpEdit()
        Me.chkShowMonument = New DevExpress.XtraEditors.CheckEdit()
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.CbMonumentSymbol = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbMonumentTextStyle = New DevExpress.XtraEditors.LookUpEdit()
        CType(Me.cbMonumentCode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowMonument.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbMonumentSymbol.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMonumentTextStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbMonumentCode
        '
        Me.cbMonumentCode.Location = New System.Drawing.Point(2, 4)
        Me.cbMonumentCode.Name = "cbMonumentCode"
        Me.cbMonumentCode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbMonumentCode.Properties.NullText = "<Select Monument Code>"
        Me.cbMonumentCode.Properties.NullValuePrompt = "Select Monument Code "
        Me.cbMonumentCode.Size = New System.Drawing.Size(161, 23)
        Me.cbMonumentCode.TabIndex = 1
        '
        'chkShowMonument
        '
        Me.chkShowMonument.Enabled = False
        Me.chkShowMonument.Location = New System.Drawing.Point(169, 6)
        Me.chkShowMonument.Name = "chkShowMonument"
        Me.chkShowMonument.Properties.Caption = "Show"
        Me.chkShowMonument.Size = New System.Drawing.Size(58, 20)
        Me.chkShowMonument.TabIndex = 4
        '
        'btnRefresh
        '
        Me.btnRefresh.Appearance.Font = New System.Drawing.Font("Wingdings 3", 11.0!)
        Me.btnRefresh.Appearance.Options.UseFont = True
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Location = New System.Drawing.Point(482, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(24, 22)
        Me.btnRefresh.TabIndex = 5
        Me.btnRefresh.Text = "P"
        '
        'CbMonumentSymbol
        '
        Me.CbMonumentSymbol.Enabled = False
        Me.CbMonumentSymbol.Location = New System.Drawing.Point(222, 4)
        Me.CbMonumentSymbol.Name = "CbMonumentSymbol"
        Me.CbMonumentSymbol.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CbMonumentSymbol.Properties.NullText = "Select Symbol"
        Me.CbMonumentSymbol.Properties.NullValuePrompt = "Select Symbol"
        Me.CbMonumentSymbol.Size = New System.Drawing.Size(125, 23)
        Me.CbMonumentSymbol.TabIndex = 7
        '
        'cbMonumentTextStyle
        '
        Me.cbMonumentTextStyle.Enabled = False
        Me.cbMonumentTextStyle.Location = New System.Drawing.Point(353, 4)
        Me.cbMonumentTextStyle.Name = "cbMonumentTextStyle"
        Me.cbMonumentTextStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbMonumentTextStyle.Properties.NullText = "Select Text Style"
        Me.cbMonumentTextStyle.Properties.NullValuePrompt = "Select Text Style"
        Me.cbMonumentTextStyle.Size = New System.Drawing.Size(125, 23)
        Me.cbMonumentTextStyle.TabIndex = 8
        '
        'Monument_Ctrl
        '
        Me.Controls.Add(Me.cbMonumentTextStyle)
        Me.Controls.Add(Me.CbMonumentSymbol)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.chkShowMonument)
        Me.Controls.Add(Me.cbMonumentCode)
        Me.Name = "Monument_Ctrl"
        Me.Size = New System.Drawing.Size(513, 32)
        CType(Me.cbMonumentCode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowMonument.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CbMonumentSymbol.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMonumentTextStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbMonumentCode As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents chkShowMonument As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CbMonumentSymbol As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cbMonumentTextStyle As DevExpress.XtraEditors.LookUpEdit
End Class
