<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XingDataReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XingDataReport))
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.grdXingData = New DevExpress.XtraGrid.GridControl()
        Me.grdViewXingData = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.cbToStation = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cbFromStation = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lblProject = New DevExpress.XtraEditors.LabelControl()
        Me.lblCenterline = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbLayer = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdExportExcelCodes = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFCodes = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grdXingData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewXingData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cbToStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFromStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbLayer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.PanelControl1.Controls.Add(Me.grdXingData)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1067, 431)
        Me.PanelControl1.TabIndex = 0
        '
        'grdXingData
        '
        Me.grdXingData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdXingData.Location = New System.Drawing.Point(2, 2)
        Me.grdXingData.MainView = Me.grdViewXingData
        Me.grdXingData.Name = "grdXingData"
        Me.grdXingData.Size = New System.Drawing.Size(1063, 427)
        Me.grdXingData.TabIndex = 1
        Me.grdXingData.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewXingData})
        '
        'grdViewXingData
        '
        Me.grdViewXingData.GridControl = Me.grdXingData
        Me.grdViewXingData.Name = "grdViewXingData"
        Me.grdViewXingData.OptionsBehavior.Editable = False
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cbToStation)
        Me.PanelControl2.Controls.Add(Me.LabelControl5)
        Me.PanelControl2.Controls.Add(Me.cbFromStation)
        Me.PanelControl2.Controls.Add(Me.LabelControl4)
        Me.PanelControl2.Controls.Add(Me.lblProject)
        Me.PanelControl2.Controls.Add(Me.lblCenterline)
        Me.PanelControl2.Controls.Add(Me.LabelControl3)
        Me.PanelControl2.Controls.Add(Me.LabelControl2)
        Me.PanelControl2.Controls.Add(Me.cbLayer)
        Me.PanelControl2.Controls.Add(Me.lblFilter)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.cmdExportExcelCodes)
        Me.PanelControl2.Controls.Add(Me.cmdExportPDFCodes)
        Me.PanelControl2.Location = New System.Drawing.Point(0, 434)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(1067, 129)
        Me.PanelControl2.TabIndex = 1
        '
        'cbToStation
        '
        Me.cbToStation.EditValue = "-1"
        Me.cbToStation.Enabled = False
        Me.cbToStation.Location = New System.Drawing.Point(398, 79)
        Me.cbToStation.Name = "cbToStation"
        Me.cbToStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbToStation.Properties.NullText = "To Station"
        Me.cbToStation.Properties.NullValuePrompt = "To Station"
        Me.cbToStation.Size = New System.Drawing.Size(188, 23)
        Me.cbToStation.TabIndex = 64
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(372, 82)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(20, 16)
        Me.LabelControl5.TabIndex = 65
        Me.LabelControl5.Text = "To:"
        '
        'cbFromStation
        '
        Me.cbFromStation.EditValue = "-1"
        Me.cbFromStation.Enabled = False
        Me.cbFromStation.Location = New System.Drawing.Point(180, 79)
        Me.cbFromStation.Name = "cbFromStation"
        Me.cbFromStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbFromStation.Properties.NullText = "From Station"
        Me.cbFromStation.Properties.NullValuePrompt = "From Station"
        Me.cbFromStation.Size = New System.Drawing.Size(188, 23)
        Me.cbFromStation.TabIndex = 62
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(97, 82)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(79, 16)
        Me.LabelControl4.TabIndex = 63
        Me.LabelControl4.Text = "Station From:"
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(99, 19)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(40, 16)
        Me.lblProject.TabIndex = 61
        Me.lblProject.Text = "Project"
        '
        'lblCenterline
        '
        Me.lblCenterline.Location = New System.Drawing.Point(559, 19)
        Me.lblCenterline.Name = "lblCenterline"
        Me.lblCenterline.Size = New System.Drawing.Size(58, 16)
        Me.lblCenterline.TabIndex = 60
        Me.lblCenterline.Text = "Centerline"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(490, 19)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(63, 16)
        Me.LabelControl3.TabIndex = 59
        Me.LabelControl3.Text = "Centerline:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(48, 19)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(45, 16)
        Me.LabelControl2.TabIndex = 58
        Me.LabelControl2.Text = "Project:"
        '
        'cbLayer
        '
        Me.cbLayer.EditValue = "-1"
        Me.cbLayer.Location = New System.Drawing.Point(180, 49)
        Me.cbLayer.Name = "cbLayer"
        Me.cbLayer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLayer.Properties.NullText = "Please Select Xing Layer"
        Me.cbLayer.Properties.NullValuePrompt = "Please Select Xing Layer"
        Me.cbLayer.Size = New System.Drawing.Size(188, 23)
        Me.cbLayer.TabIndex = 55
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(48, 52)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(51, 16)
        Me.lblFilter.TabIndex = 56
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(140, 52)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(36, 16)
        Me.LabelControl1.TabIndex = 57
        Me.LabelControl1.Text = "Layer:"
        '
        'cmdExportExcelCodes
        '
        Me.cmdExportExcelCodes.Location = New System.Drawing.Point(844, 78)
        Me.cmdExportExcelCodes.Name = "cmdExportExcelCodes"
        Me.cmdExportExcelCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportExcelCodes.TabIndex = 53
        Me.cmdExportExcelCodes.Text = "Export to Excel"
        Me.cmdExportExcelCodes.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdExportPDFCodes
        '
        Me.cmdExportPDFCodes.Location = New System.Drawing.Point(684, 78)
        Me.cmdExportPDFCodes.Name = "cmdExportPDFCodes"
        Me.cmdExportPDFCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportPDFCodes.TabIndex = 52
        Me.cmdExportPDFCodes.Text = "Export to PDF"
        Me.cmdExportPDFCodes.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'XingDataReport
        '
        Me.ClientSize = New System.Drawing.Size(1067, 565)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.IconOptions.Image = CType(resources.GetObject("XingDataReport.IconOptions.Image"), System.Drawing.Image)
        Me.Name = "XingDataReport"
        Me.Text = "Xing Data Report"
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grdXingData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewXingData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cbToStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFromStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbLayer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sfd As SaveFileDialog
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdXingData As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewXingData As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdExportExcelCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbLayer As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCenterline As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProject As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbToStation As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbFromStation As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
End Class
