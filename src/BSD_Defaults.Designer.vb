<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BSD_Defaults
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BSD_Defaults))
        Me.Frame1 = New DevExpress.XtraEditors.GroupControl()
        Me.cmdRestore = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCopyUser = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.GridControlName = New DevExpress.XtraGrid.GridControl()
        Me.GridViewName = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.cmdRestore)
        Me.Frame1.Controls.Add(Me.cmdCopyUser)
        Me.Frame1.Controls.Add(Me.cmdDelete)
        Me.Frame1.Controls.Add(Me.cmdSave)
        Me.Frame1.Controls.Add(Me.tbName)
        Me.Frame1.Controls.Add(Me.LabelControl1)
        Me.Frame1.Controls.Add(Me.GridControlName)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Frame1.Location = New System.Drawing.Point(0, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(365, 268)
        Me.Frame1.TabIndex = 1
        Me.Frame1.Text = "Saved Names List"
        '
        'cmdRestore
        '
        Me.cmdRestore.Location = New System.Drawing.Point(233, 204)
        Me.cmdRestore.Name = "cmdRestore"
        Me.cmdRestore.Size = New System.Drawing.Size(75, 23)
        Me.cmdRestore.TabIndex = 5
        Me.cmdRestore.Text = "&Restore"
        '
        'cmdCopyUser
        '
        Me.cmdCopyUser.Location = New System.Drawing.Point(107, 236)
        Me.cmdCopyUser.Name = "cmdCopyUser"
        Me.cmdCopyUser.Size = New System.Drawing.Size(138, 23)
        Me.cmdCopyUser.TabIndex = 6
        Me.cmdCopyUser.Text = "Copy User Defaults"
        Me.cmdCopyUser.Visible = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(139, 204)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(75, 23)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(47, 204)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "Save"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(80, 173)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(228, 20)
        Me.tbName.TabIndex = 2
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(47, 176)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Name:"
        '
        'GridControlName
        '
        Me.GridControlName.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridControlName.Location = New System.Drawing.Point(2, 20)
        Me.GridControlName.MainView = Me.GridViewName
        Me.GridControlName.Name = "GridControlName"
        Me.GridControlName.Size = New System.Drawing.Size(361, 137)
        Me.GridControlName.TabIndex = 0
        Me.GridControlName.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewName})
        '
        'GridViewName
        '
        Me.GridViewName.GridControl = Me.GridControlName
        Me.GridViewName.Name = "GridViewName"
        Me.GridViewName.OptionsBehavior.Editable = False
        Me.GridViewName.OptionsView.ShowGroupPanel = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(139, 276)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "&OK"
        '
        'BSD_Defaults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 306)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BSD_Defaults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Defaults"
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdRestore As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCopyUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControlName As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewName As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
End Class
