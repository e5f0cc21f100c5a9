<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodeReport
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(CodeReport))
        Me.sfd = New SaveFileDialog()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.grdCodes = New DevExpress.XtraGrid.GridControl()
        Me.grdViewCodes = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.cbCodes = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdExportExcelCodes = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFCodes = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grdCodes, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewCodes, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cbCodes.Properties, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridView1
        '
        Me.GridView1.Name = "GridView1"
        '
        'GridView2
        '
        Me.GridView2.Name = "GridView2"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.grdCodes)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1067, 431)
        Me.PanelControl1.TabIndex = 0
        '
        'grdCodes
        '
        Me.grdCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCodes.Location = New System.Drawing.Point(2, 2)
        Me.grdCodes.MainView = Me.grdViewCodes
        Me.grdCodes.Name = "grdCodes"
        Me.grdCodes.Size = New System.Drawing.Size(1063, 427)
        Me.grdCodes.TabIndex = 1
        Me.grdCodes.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewCodes})
        '
        'grdViewCodes
        '
        Me.grdViewCodes.GridControl = Me.grdCodes
        Me.grdViewCodes.Name = "grdViewCodes"
        Me.grdViewCodes.OptionsBehavior.Editable = False
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cbCodes)
        Me.PanelControl2.Controls.Add(Me.lblFilter)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.cmdExportExcelCodes)
        Me.PanelControl2.Controls.Add(Me.cmdExportPDFCodes)
        Me.PanelControl2.Location = New System.Drawing.Point(0, 434)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(1067, 128)
        Me.PanelControl2.TabIndex = 1
        '
        'cbCodes
        '
        Me.cbCodes.EditValue = "-1"
        Me.cbCodes.Location = New System.Drawing.Point(182, 42)
        Me.cbCodes.Name = "cbCodes"
        Me.cbCodes.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbCodes.Properties.NullText = "Please Select Code"
        Me.cbCodes.Properties.NullValuePrompt = "Please Select Code"
        Me.cbCodes.Size = New System.Drawing.Size(172, 20)
        Me.cbCodes.TabIndex = 55
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(71, 45)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(43, 13)
        Me.lblFilter.TabIndex = 56
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(138, 45)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(29, 13)
        Me.LabelControl1.TabIndex = 57
        Me.LabelControl1.Text = "Code:"
        '
        'cmdExportExcelCodes
        '
        Me.cmdExportExcelCodes.Location = New System.Drawing.Point(787, 68)
        Me.cmdExportExcelCodes.Name = "cmdExportExcelCodes"
        Me.cmdExportExcelCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportExcelCodes.TabIndex = 53
        Me.cmdExportExcelCodes.Text = "Export to Excel"
        Me.cmdExportExcelCodes.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        '
        'cmdExportPDFCodes
        '
        Me.cmdExportPDFCodes.Location = New System.Drawing.Point(627, 68)
        Me.cmdExportPDFCodes.Name = "cmdExportPDFCodes"
        Me.cmdExportPDFCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportPDFCodes.TabIndex = 52
        Me.cmdExportPDFCodes.Text = "Export to PDF"
        Me.cmdExportPDFCodes.ToolTipIconType = CType(5, DevExpress.Utils.ToolTipIconType)
        '
        'CodeReport
        '
        Me.ClientSize = New System.Drawing.Size(1067, 565)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.IconOptions.Image = CType(resources.GetObject("CodeReport.IconOptions.Image"), Image)
        Me.Name = "CodeReport"
        Me.Text = "Code Report"
        CType(Me.GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grdCodes, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewCodes, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cbCodes.Properties, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sfd As SaveFileDialog
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdCodes As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewCodes As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdExportExcelCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbCodes As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
