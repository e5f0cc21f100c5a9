<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropertyReport))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.grdXingProperties = New DevExpress.XtraGrid.GridControl()
        Me.grdViewXingProperties = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdExportExcelXingProps = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFXingProps = New DevExpress.XtraEditors.SimpleButton()
        Me.lblXingTLF = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.cbOwners = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbSheet = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.navPropReports = New DevExpress.XtraBars.Navigation.NavigationPane()
        Me.navPropXing = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.navPropNoXing = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.grdPropNoXing = New DevExpress.XtraGrid.GridControl()
        Me.grdViewPropNoXing = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grdXingProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewXingProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cbOwners.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.navPropReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navPropReports.SuspendLayout()
        Me.navPropXing.SuspendLayout()
        Me.navPropNoXing.SuspendLayout()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.grdPropNoXing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewPropNoXing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.grdXingProperties)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(846, 383)
        Me.PanelControl1.TabIndex = 0
        '
        'grdXingProperties
        '
        Me.grdXingProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdXingProperties.Location = New System.Drawing.Point(2, 2)
        Me.grdXingProperties.MainView = Me.grdViewXingProperties
        Me.grdXingProperties.Name = "grdXingProperties"
        Me.grdXingProperties.Size = New System.Drawing.Size(842, 379)
        Me.grdXingProperties.TabIndex = 0
        Me.grdXingProperties.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewXingProperties})
        '
        'grdViewXingProperties
        '
        Me.grdViewXingProperties.GridControl = Me.grdXingProperties
        Me.grdViewXingProperties.Name = "grdViewXingProperties"
        Me.grdViewXingProperties.OptionsBehavior.Editable = False
        '
        'cmdExportExcelXingProps
        '
        Me.cmdExportExcelXingProps.Location = New System.Drawing.Point(698, 62)
        Me.cmdExportExcelXingProps.Name = "cmdExportExcelXingProps"
        Me.cmdExportExcelXingProps.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportExcelXingProps.TabIndex = 51
        Me.cmdExportExcelXingProps.Text = "Export to Excel"
        Me.cmdExportExcelXingProps.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'cmdExportPDFXingProps
        '
        Me.cmdExportPDFXingProps.Location = New System.Drawing.Point(538, 62)
        Me.cmdExportPDFXingProps.Name = "cmdExportPDFXingProps"
        Me.cmdExportPDFXingProps.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportPDFXingProps.TabIndex = 50
        Me.cmdExportPDFXingProps.Text = "Export to PDF"
        Me.cmdExportPDFXingProps.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        '
        'lblXingTLF
        '
        Me.lblXingTLF.Location = New System.Drawing.Point(745, 28)
        Me.lblXingTLF.Name = "lblXingTLF"
        Me.lblXingTLF.Size = New System.Drawing.Size(0, 16)
        Me.lblXingTLF.TabIndex = 49
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(538, 28)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(201, 16)
        Me.LabelControl6.TabIndex = 48
        Me.LabelControl6.Text = "Total Linear Feet of All Properties: "
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cbOwners)
        Me.PanelControl2.Controls.Add(Me.LabelControl2)
        Me.PanelControl2.Controls.Add(Me.cbSheet)
        Me.PanelControl2.Controls.Add(Me.lblFilter)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.lblXingTLF)
        Me.PanelControl2.Controls.Add(Me.LabelControl6)
        Me.PanelControl2.Controls.Add(Me.cmdExportExcelXingProps)
        Me.PanelControl2.Controls.Add(Me.cmdExportPDFXingProps)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl2.Location = New System.Drawing.Point(0, 369)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(846, 106)
        Me.PanelControl2.TabIndex = 52
        '
        'cbOwners
        '
        Me.cbOwners.EditValue = "-1"
        Me.cbOwners.Location = New System.Drawing.Point(173, 54)
        Me.cbOwners.Name = "cbOwners"
        Me.cbOwners.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbOwners.Properties.NullText = "Please Select Owner Name"
        Me.cbOwners.Properties.NullValuePrompt = "Please Select Owner Name"
        Me.cbOwners.Size = New System.Drawing.Size(180, 22)
        Me.cbOwners.TabIndex = 55
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(129, 57)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(43, 16)
        Me.LabelControl2.TabIndex = 56
        Me.LabelControl2.Text = "Owner:"
        '
        'cbSheet
        '
        Me.cbSheet.EditValue = "-1"
        Me.cbSheet.Location = New System.Drawing.Point(173, 25)
        Me.cbSheet.Name = "cbSheet"
        Me.cbSheet.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbSheet.Properties.NullText = "Please Select Sheet No."
        Me.cbSheet.Properties.NullValuePrompt = "Please Select Sheet No."
        Me.cbSheet.Size = New System.Drawing.Size(180, 22)
        Me.cbSheet.TabIndex = 52
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(62, 28)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(51, 16)
        Me.lblFilter.TabIndex = 53
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(129, 28)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(38, 16)
        Me.LabelControl1.TabIndex = 54
        Me.LabelControl1.Text = "Sheet:"
        '
        'navPropReports
        '
        Me.navPropReports.Controls.Add(Me.navPropXing)
        Me.navPropReports.Controls.Add(Me.navPropNoXing)
        Me.navPropReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navPropReports.Location = New System.Drawing.Point(0, 0)
        Me.navPropReports.Name = "navPropReports"
        Me.navPropReports.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.navPropXing, Me.navPropNoXing})
        Me.navPropReports.RegularSize = New System.Drawing.Size(1067, 565)
        Me.navPropReports.SelectedPage = Me.navPropXing
        Me.navPropReports.Size = New System.Drawing.Size(1067, 565)
        Me.navPropReports.TabIndex = 55
        Me.navPropReports.Text = "NavigationPane1"
        '
        'navPropXing
        '
        Me.navPropXing.Caption = "Property Crossings"
        Me.navPropXing.Controls.Add(Me.PanelControl2)
        Me.navPropXing.Controls.Add(Me.PanelControl1)
        Me.navPropXing.Name = "navPropXing"
        Me.navPropXing.Size = New System.Drawing.Size(846, 475)
        '
        'navPropNoXing
        '
        Me.navPropNoXing.Caption = "Property with No Crossings"
        Me.navPropNoXing.Controls.Add(Me.PanelControl3)
        Me.navPropNoXing.Name = "navPropNoXing"
        Me.navPropNoXing.Size = New System.Drawing.Size(846, 475)
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.grdPropNoXing)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(846, 475)
        Me.PanelControl3.TabIndex = 0
        '
        'grdPropNoXing
        '
        Me.grdPropNoXing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPropNoXing.Location = New System.Drawing.Point(2, 2)
        Me.grdPropNoXing.MainView = Me.grdViewPropNoXing
        Me.grdPropNoXing.Name = "grdPropNoXing"
        Me.grdPropNoXing.Size = New System.Drawing.Size(842, 471)
        Me.grdPropNoXing.TabIndex = 1
        Me.grdPropNoXing.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewPropNoXing})
        '
        'grdViewPropNoXing
        '
        Me.grdViewPropNoXing.GridControl = Me.grdPropNoXing
        Me.grdViewPropNoXing.Name = "grdViewPropNoXing"
        Me.grdViewPropNoXing.OptionsBehavior.Editable = False
        '
        'PropertyReport
        '
        Me.ClientSize = New System.Drawing.Size(1067, 565)
        Me.Controls.Add(Me.navPropReports)
        Me.IconOptions.Image = CType(resources.GetObject("PropertyReport.IconOptions.Image"), System.Drawing.Image)
        Me.Name = "PropertyReport"
        Me.Text = "Property Report"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grdXingProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewXingProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cbOwners.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.navPropReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navPropReports.ResumeLayout(False)
        Me.navPropXing.ResumeLayout(False)
        Me.navPropNoXing.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.grdPropNoXing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewPropNoXing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdXingProperties As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewXingProperties As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblXingTLF As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdExportExcelXingProps As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFXingProps As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sfd As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cbSheet As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents navPropReports As DevExpress.XtraBars.Navigation.NavigationPane
    Friend WithEvents navPropXing As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents navPropNoXing As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdPropNoXing As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewPropNoXing As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cbOwners As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
End Class
