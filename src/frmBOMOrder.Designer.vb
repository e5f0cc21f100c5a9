<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBOMOrder
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBOMOrder))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.gridMatDesc = New DevExpress.XtraGrid.GridControl()
        Me.gvMatDesc = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUpdateClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.gridMatDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvMatDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.gridMatDesc)
        Me.PanelControl1.Location = New System.Drawing.Point(12, 12)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(310, 298)
        Me.PanelControl1.TabIndex = 1
        '
        'gridMatDesc
        '
        Me.gridMatDesc.Location = New System.Drawing.Point(5, 5)
        Me.gridMatDesc.MainView = Me.gvMatDesc
        Me.gridMatDesc.Name = "gridMatDesc"
        Me.gridMatDesc.Size = New System.Drawing.Size(300, 288)
        Me.gridMatDesc.TabIndex = 0
        Me.gridMatDesc.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvMatDesc})
        '
        'gvMatDesc
        '
        Me.gvMatDesc.GridControl = Me.gridMatDesc
        Me.gvMatDesc.Name = "gvMatDesc"
        Me.gvMatDesc.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvMatDesc.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvMatDesc.OptionsCustomization.AllowColumnMoving = False
        Me.gvMatDesc.OptionsCustomization.AllowFilter = False
        Me.gvMatDesc.OptionsCustomization.AllowGroup = False
        Me.gvMatDesc.OptionsCustomization.AllowSort = False
        Me.gvMatDesc.OptionsFilter.AllowFilterEditor = False
        Me.gvMatDesc.OptionsMenu.EnableColumnMenu = False
        Me.gvMatDesc.OptionsMenu.EnableFooterMenu = False
        Me.gvMatDesc.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvMatDesc.OptionsView.ShowGroupPanel = False
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Appearance.Font = New System.Drawing.Font("Wingdings 3", 16.0!)
        Me.btnMoveDown.Appearance.Options.UseFont = True
        Me.btnMoveDown.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.btnMoveDown.Location = New System.Drawing.Point(329, 50)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(30, 24)
        Me.btnMoveDown.TabIndex = 8
        Me.btnMoveDown.Text = "È"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Appearance.Font = New System.Drawing.Font("Wingdings 3", 16.0!)
        Me.btnMoveUp.Appearance.Options.UseFont = True
        Me.btnMoveUp.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.btnMoveUp.Location = New System.Drawing.Point(329, 20)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(30, 24)
        Me.btnMoveUp.TabIndex = 7
        Me.btnMoveUp.Text = "Ç"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(268, 317)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(50, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Close"
        '
        'btnUpdateClose
        '
        Me.btnUpdateClose.Location = New System.Drawing.Point(193, 317)
        Me.btnUpdateClose.Name = "btnUpdateClose"
        Me.btnUpdateClose.Size = New System.Drawing.Size(50, 23)
        Me.btnUpdateClose.TabIndex = 5
        Me.btnUpdateClose.Text = "Update"
        '
        'frmBOMOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 347)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdateClose)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBOMOrder"
        Me.Text = "BOM Order"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.gridMatDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvMatDesc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents gridMatDesc As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvMatDesc As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUpdateClose As DevExpress.XtraEditors.SimpleButton
End Class
