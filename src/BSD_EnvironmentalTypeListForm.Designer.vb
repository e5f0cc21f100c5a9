<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BSD_EnvironmentalTypeListForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BSD_EnvironmentalTypeListForm))
        Me.grdEnvTypeLists = New DevExpress.XtraGrid.GridControl()
        Me.grdEnvTypeListsV = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LbName = New System.Windows.Forms.Label()
        Me.tbTypeNameEnvType = New DevExpress.XtraEditors.TextEdit()
        Me.CmdDeleteEnvType = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdUpdateEnvType = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdAddEnvType = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdSetCloseEnvType = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grdEnvTypeLists, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdEnvTypeListsV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTypeNameEnvType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdEnvTypeLists
        '
        Me.grdEnvTypeLists.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdEnvTypeLists.Location = New System.Drawing.Point(0, 0)
        Me.grdEnvTypeLists.MainView = Me.grdEnvTypeListsV
        Me.grdEnvTypeLists.Name = "grdEnvTypeLists"
        Me.grdEnvTypeLists.Size = New System.Drawing.Size(455, 231)
        Me.grdEnvTypeLists.TabIndex = 2
        Me.grdEnvTypeLists.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdEnvTypeListsV})
        '
        'grdEnvTypeListsV
        '
        Me.grdEnvTypeListsV.GridControl = Me.grdEnvTypeLists
        Me.grdEnvTypeListsV.Name = "grdEnvTypeListsV"
        Me.grdEnvTypeListsV.OptionsBehavior.Editable = False
        Me.grdEnvTypeListsV.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.grdEnvTypeListsV.OptionsView.ShowGroupPanel = False
        '
        'LbName
        '
        Me.LbName.AccessibleRole = System.Windows.Forms.AccessibleRole.MenuBar
        Me.LbName.AutoSize = True
        Me.LbName.Location = New System.Drawing.Point(100, 248)
        Me.LbName.Name = "LbName"
        Me.LbName.Size = New System.Drawing.Size(59, 13)
        Me.LbName.TabIndex = 5
        Me.LbName.Text = "New Type:"
        '
        'tbTypeNameEnvType
        '
        Me.tbTypeNameEnvType.Location = New System.Drawing.Point(167, 244)
        Me.tbTypeNameEnvType.Name = "tbTypeNameEnvType"
        Me.tbTypeNameEnvType.Size = New System.Drawing.Size(187, 20)
        Me.tbTypeNameEnvType.TabIndex = 4
        '
        'CmdDeleteEnvType
        '
        Me.CmdDeleteEnvType.Enabled = False
        Me.CmdDeleteEnvType.Location = New System.Drawing.Point(278, 286)
        Me.CmdDeleteEnvType.Name = "CmdDeleteEnvType"
        Me.CmdDeleteEnvType.Size = New System.Drawing.Size(92, 23)
        Me.CmdDeleteEnvType.TabIndex = 10
        Me.CmdDeleteEnvType.Text = "Delete"
        '
        'CmdUpdateEnvType
        '
        Me.CmdUpdateEnvType.Enabled = False
        Me.CmdUpdateEnvType.Location = New System.Drawing.Point(182, 286)
        Me.CmdUpdateEnvType.Name = "CmdUpdateEnvType"
        Me.CmdUpdateEnvType.Size = New System.Drawing.Size(92, 23)
        Me.CmdUpdateEnvType.TabIndex = 9
        Me.CmdUpdateEnvType.Text = "Update"
        '
        'CmdAddEnvType
        '
        Me.CmdAddEnvType.Enabled = False
        Me.CmdAddEnvType.Location = New System.Drawing.Point(84, 286)
        Me.CmdAddEnvType.Name = "CmdAddEnvType"
        Me.CmdAddEnvType.Size = New System.Drawing.Size(92, 23)
        Me.CmdAddEnvType.TabIndex = 8
        Me.CmdAddEnvType.Text = "Add"
        '
        'CmdSetCloseEnvType
        '
        Me.CmdSetCloseEnvType.Enabled = False
        Me.CmdSetCloseEnvType.Location = New System.Drawing.Point(182, 335)
        Me.CmdSetCloseEnvType.Name = "CmdSetCloseEnvType"
        Me.CmdSetCloseEnvType.Size = New System.Drawing.Size(92, 23)
        Me.CmdSetCloseEnvType.TabIndex = 11
        Me.CmdSetCloseEnvType.Text = "Set and Close"
        '
        'BSD_EnvironmentalTypeListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 375)
        Me.Controls.Add(Me.CmdSetCloseEnvType)
        Me.Controls.Add(Me.CmdDeleteEnvType)
        Me.Controls.Add(Me.CmdUpdateEnvType)
        Me.Controls.Add(Me.CmdAddEnvType)
        Me.Controls.Add(Me.LbName)
        Me.Controls.Add(Me.tbTypeNameEnvType)
        Me.Controls.Add(Me.grdEnvTypeLists)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BSD_EnvironmentalTypeListForm"
        Me.Text = "Wet Type List"
        CType(Me.grdEnvTypeLists, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdEnvTypeListsV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTypeNameEnvType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grdEnvTypeLists As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdEnvTypeListsV As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LbName As Label
    Friend WithEvents tbTypeNameEnvType As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CmdDeleteEnvType As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CmdUpdateEnvType As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CmdAddEnvType As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CmdSetCloseEnvType As DevExpress.XtraEditors.SimpleButton
End Class
