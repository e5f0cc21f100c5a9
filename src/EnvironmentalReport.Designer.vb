<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EnvironmentalReport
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(EnvironmentalReport))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.grdXingEnts = New DevExpress.XtraGrid.GridControl()
        Me.grdViewXingEnts = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdExportExcelXingEnts = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFXingEnts = New DevExpress.XtraEditors.SimpleButton()
        Me.lblXingTLF = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.cbSheet = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.navEntReports = New DevExpress.XtraBars.Navigation.NavigationPane()
        Me.navEntXing = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.navEntNoXing = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.grdEntNoXing = New DevExpress.XtraGrid.GridControl()
        Me.grdViewEntNoXing = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grdXingEnts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewXingEnts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.navEntReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navEntReports.SuspendLayout()
        Me.navEntXing.SuspendLayout()
        Me.navEntNoXing.SuspendLayout()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.grdEntNoXing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewEntNoXing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.grdXingEnts)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(856, 383)
        Me.PanelControl1.TabIndex = 0
        '
        'grdXingEnts
        '
        Me.grdXingEnts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdXingEnts.Location = New System.Drawing.Point(2, 2)
        Me.grdXingEnts.MainView = Me.grdViewXingEnts
        Me.grdXingEnts.Name = "grdXingEnts"
        Me.grdXingEnts.Size = New System.Drawing.Size(852, 379)
        Me.grdXingEnts.TabIndex = 0
        Me.grdXingEnts.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewXingEnts})
        '
        'grdViewXingEnts
        '
        Me.grdViewXingEnts.GridControl = Me.grdXingEnts
        Me.grdViewXingEnts.Name = "grdViewXingEnts"
        Me.grdViewXingEnts.OptionsBehavior.Editable = False
        '
        'cmdExportExcelXingEnts
        '
        Me.cmdExportExcelXingEnts.Location = New System.Drawing.Point(698, 62)
        Me.cmdExportExcelXingEnts.Name = "cmdExportExcelXingEnts"
        Me.cmdExportExcelXingEnts.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportExcelXingEnts.TabIndex = 51
        Me.cmdExportExcelXingEnts.Text = "Export to Excel"
        Me.cmdExportExcelXingEnts.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'cmdExportPDFXingEnts
        '
        Me.cmdExportPDFXingEnts.Location = New System.Drawing.Point(538, 62)
        Me.cmdExportPDFXingEnts.Name = "cmdExportPDFXingEnts"
        Me.cmdExportPDFXingEnts.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportPDFXingEnts.TabIndex = 50
        Me.cmdExportPDFXingEnts.Text = "Export to PDF"
        Me.cmdExportPDFXingEnts.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'lblXingTLF
        '
        Me.lblXingTLF.Location = New System.Drawing.Point(745, 28)
        Me.lblXingTLF.Name = "lblXingTLF"
        Me.lblXingTLF.Size = New System.Drawing.Size(0, 13)
        Me.lblXingTLF.TabIndex = 49
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(482, 28)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(214, 13)
        Me.LabelControl6.TabIndex = 48
        Me.LabelControl6.Text = "Total Linear Feet of All Environmental Lands:"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cbSheet)
        Me.PanelControl2.Controls.Add(Me.lblFilter)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.lblXingTLF)
        Me.PanelControl2.Controls.Add(Me.LabelControl6)
        Me.PanelControl2.Controls.Add(Me.cmdExportExcelXingEnts)
        Me.PanelControl2.Controls.Add(Me.cmdExportPDFXingEnts)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl2.Location = New System.Drawing.Point(0, 386)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(856, 106)
        Me.PanelControl2.TabIndex = 52
        '
        'cbSheet
        '
        Me.cbSheet.EditValue = "-1"
        Me.cbSheet.Location = New System.Drawing.Point(173, 25)
        Me.cbSheet.Name = "cbSheet"
        Me.cbSheet.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbSheet.Properties.NullText = "Please Select Sheet No."
        Me.cbSheet.Properties.NullValuePrompt = "Please Select Sheet No."
        Me.cbSheet.Size = New System.Drawing.Size(172, 20)
        Me.cbSheet.TabIndex = 52
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(62, 28)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(43, 13)
        Me.lblFilter.TabIndex = 53
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(129, 28)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(32, 13)
        Me.LabelControl1.TabIndex = 54
        Me.LabelControl1.Text = "Sheet:"
        '
        'navEntReports
        '
        Me.navEntReports.Controls.Add(Me.navEntXing)
        Me.navEntReports.Controls.Add(Me.navEntNoXing)
        Me.navEntReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navEntReports.Location = New System.Drawing.Point(0, 0)
        Me.navEntReports.Name = "navEntReports"
        Me.navEntReports.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.navEntXing, Me.navEntNoXing})
        Me.navEntReports.RegularSize = New System.Drawing.Size(1067, 565)
        Me.navEntReports.SelectedPage = Me.navEntXing
        Me.navEntReports.Size = New System.Drawing.Size(1067, 565)
        Me.navEntReports.TabIndex = 55
        Me.navEntReports.Text = "NavigationPane1"
        '
        'navEntXing
        '
        Me.navEntXing.Caption = "Environmental Crossings"
        Me.navEntXing.Controls.Add(Me.PanelControl2)
        Me.navEntXing.Controls.Add(Me.PanelControl1)
        Me.navEntXing.Name = "navEntXing"
        Me.navEntXing.Size = New System.Drawing.Size(856, 492)
        '
        'navEntNoXing
        '
        Me.navEntNoXing.Caption = "Environmental with No Crossings"
        Me.navEntNoXing.Controls.Add(Me.PanelControl3)
        Me.navEntNoXing.Name = "navEntNoXing"
        Me.navEntNoXing.Size = New System.Drawing.Size(856, 492)
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.grdEntNoXing)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(856, 492)
        Me.PanelControl3.TabIndex = 0
        '
        'grdEntNoXing
        '
        Me.grdEntNoXing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdEntNoXing.Location = New System.Drawing.Point(2, 2)
        Me.grdEntNoXing.MainView = Me.grdViewEntNoXing
        Me.grdEntNoXing.Name = "grdEntNoXing"
        Me.grdEntNoXing.Size = New System.Drawing.Size(852, 488)
        Me.grdEntNoXing.TabIndex = 1
        Me.grdEntNoXing.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewEntNoXing})
        '
        'grdViewEntNoXing
        '
        Me.grdViewEntNoXing.GridControl = Me.grdEntNoXing
        Me.grdViewEntNoXing.Name = "grdViewEntNoXing"
        Me.grdViewEntNoXing.OptionsBehavior.Editable = False
        '
        'EnvironmentalReport
        '
        Me.ClientSize = New System.Drawing.Size(1067, 565)
        Me.Controls.Add(Me.navEntReports)
        Me.IconOptions.Image = CType(resources.GetObject("EnvironmentalReport.IconOptions.Image"), System.Drawing.Image)
        Me.Name = "EnvironmentalReport"
        Me.Text = "Environmental Report"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grdXingEnts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewXingEnts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.navEntReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navEntReports.ResumeLayout(False)
        Me.navEntXing.ResumeLayout(False)
        Me.navEntNoXing.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.grdEntNoXing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewEntNoXing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdXingEnts As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewXingEnts As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblXingTLF As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdExportExcelXingEnts As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFXingEnts As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sfd As SaveFileDialog
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cbSheet As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents navEntReports As DevExpress.XtraBars.Navigation.NavigationPane
    Friend WithEvents navEntXing As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents navEntNoXing As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdEntNoXing As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewEntNoXing As DevExpress.XtraGrid.Views.Grid.GridView
End Class
