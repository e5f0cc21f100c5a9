<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaterialReport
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaterialReport))
        Me.navMaterial = New DevExpress.XtraBars.Navigation.NavigationPane()
        Me.navMatBySheet = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lblCenterline = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.cbCategory = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdExportExcel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAllMatDeleteSelectedView = New DevExpress.XtraEditors.SimpleButton()
        Me.tbAllMatViewName = New DevExpress.XtraEditors.TextEdit()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BBIExportToExcelProp = New DevExpress.XtraBars.BarButtonItem()
        Me.BBIExportToPDFProp = New DevExpress.XtraBars.BarButtonItem()
        Me.cbSheet = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cbMaterial = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbAllMatViewSelect = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdAllMatSaveView = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.grdMatbySheet = New DevExpress.XtraGrid.GridControl()
        Me.grdviewMatbySheet = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.navMatCost = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl()
        Me.lblCenterline1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.cbCatCost = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.lblTotalCost = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSaveUnitPrice = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.tbUnitPrice = New DevExpress.XtraEditors.SpinEdit()
        Me.cbMaterialCostSet = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdExportExcelMatCost = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFMatCost = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.cbMaterialCost = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.grdMatCost = New DevExpress.XtraGrid.GridControl()
        Me.grdviewMatCost = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PuReportPopupProp = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        CType(Me.navMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navMaterial.SuspendLayout()
        Me.navMatBySheet.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cbCategory.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAllMatViewName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMaterial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAllMatViewSelect.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.grdMatbySheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdviewMatbySheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navMatCost.SuspendLayout()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl4.SuspendLayout()
        CType(Me.cbCatCost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbUnitPrice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMaterialCostSet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMaterialCost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.grdMatCost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdviewMatCost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PuReportPopupProp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'navMaterial
        '
        Me.navMaterial.Controls.Add(Me.navMatBySheet)
        Me.navMaterial.Controls.Add(Me.navMatCost)
        Me.navMaterial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navMaterial.Location = New System.Drawing.Point(0, 0)
        Me.navMaterial.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.navMaterial.Name = "navMaterial"
        Me.navMaterial.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.navMatBySheet, Me.navMatCost})
        Me.navMaterial.RegularSize = New System.Drawing.Size(921, 514)
        Me.navMaterial.SelectedPage = Me.navMatBySheet
        Me.navMaterial.Size = New System.Drawing.Size(921, 514)
        Me.navMaterial.TabIndex = 0
        Me.navMaterial.Text = "NavigationPane1"
        '
        'navMatBySheet
        '
        Me.navMatBySheet.Caption = "All Materials"
        Me.navMatBySheet.Controls.Add(Me.PanelControl1)
        Me.navMatBySheet.Controls.Add(Me.PanelControl2)
        Me.navMatBySheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.navMatBySheet.Name = "navMatBySheet"
        Me.navMatBySheet.Size = New System.Drawing.Size(803, 441)
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.lblCenterline)
        Me.PanelControl1.Controls.Add(Me.LabelControl14)
        Me.PanelControl1.Controls.Add(Me.cbCategory)
        Me.PanelControl1.Controls.Add(Me.LabelControl10)
        Me.PanelControl1.Controls.Add(Me.cmdExportExcel)
        Me.PanelControl1.Controls.Add(Me.cmdExportPDF)
        Me.PanelControl1.Controls.Add(Me.cmdAllMatDeleteSelectedView)
        Me.PanelControl1.Controls.Add(Me.tbAllMatViewName)
        Me.PanelControl1.Controls.Add(Me.cbSheet)
        Me.PanelControl1.Controls.Add(Me.lblFilter)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.cbMaterial)
        Me.PanelControl1.Controls.Add(Me.cbAllMatViewSelect)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.cmdAllMatSaveView)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 309)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(803, 124)
        Me.PanelControl1.TabIndex = 38
        '
        'lblCenterline
        '
        Me.lblCenterline.Location = New System.Drawing.Point(100, 19)
        Me.lblCenterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblCenterline.Name = "lblCenterline"
        Me.lblCenterline.Size = New System.Drawing.Size(49, 13)
        Me.lblCenterline.TabIndex = 45
        Me.lblCenterline.Text = "Centerline"
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(43, 19)
        Me.LabelControl14.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl14.TabIndex = 44
        Me.LabelControl14.Text = "Centerline: "
        '
        'cbCategory
        '
        Me.cbCategory.EditValue = ""
        Me.cbCategory.Location = New System.Drawing.Point(138, 94)
        Me.cbCategory.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbCategory.Properties.NullText = "Please Select Category"
        Me.cbCategory.Properties.NullValuePrompt = "Please Select Category"
        Me.cbCategory.Size = New System.Drawing.Size(147, 20)
        Me.cbCategory.TabIndex = 42
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(85, 97)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl10.TabIndex = 43
        Me.LabelControl10.Text = "Category:"
        '
        'cmdExportExcel
        '
        Me.cmdExportExcel.Location = New System.Drawing.Point(626, 97)
        Me.cmdExportExcel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExportExcel.Name = "cmdExportExcel"
        Me.cmdExportExcel.Size = New System.Drawing.Size(117, 20)
        Me.cmdExportExcel.TabIndex = 41
        Me.cmdExportExcel.Text = "Export to Excel"
        Me.cmdExportExcel.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdExportPDF
        '
        Me.cmdExportPDF.Location = New System.Drawing.Point(489, 97)
        Me.cmdExportPDF.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExportPDF.Name = "cmdExportPDF"
        Me.cmdExportPDF.Size = New System.Drawing.Size(117, 20)
        Me.cmdExportPDF.TabIndex = 40
        Me.cmdExportPDF.Text = "Export to PDF"
        Me.cmdExportPDF.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdAllMatDeleteSelectedView
        '
        Me.cmdAllMatDeleteSelectedView.Enabled = False
        Me.cmdAllMatDeleteSelectedView.Location = New System.Drawing.Point(626, 67)
        Me.cmdAllMatDeleteSelectedView.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdAllMatDeleteSelectedView.Name = "cmdAllMatDeleteSelectedView"
        Me.cmdAllMatDeleteSelectedView.Size = New System.Drawing.Size(117, 20)
        Me.cmdAllMatDeleteSelectedView.TabIndex = 39
        Me.cmdAllMatDeleteSelectedView.Tag = "AllMat"
        Me.cmdAllMatDeleteSelectedView.Text = "Delete Selected View"
        Me.cmdAllMatDeleteSelectedView.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbAllMatViewName
        '
        Me.tbAllMatViewName.Location = New System.Drawing.Point(472, 44)
        Me.tbAllMatViewName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAllMatViewName.MenuManager = Me.BarManager1
        Me.tbAllMatViewName.Name = "tbAllMatViewName"
        Me.tbAllMatViewName.Size = New System.Drawing.Size(147, 20)
        Me.tbAllMatViewName.TabIndex = 38
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BBIExportToExcelProp, Me.BBIExportToPDFProp})
        Me.BarManager1.MaxItemId = 2
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.barDockControlTop.Size = New System.Drawing.Size(921, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 514)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.barDockControlBottom.Size = New System.Drawing.Size(921, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 514)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(921, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 514)
        '
        'BBIExportToExcelProp
        '
        Me.BBIExportToExcelProp.Caption = "Export to Excel"
        Me.BBIExportToExcelProp.Id = 0
        Me.BBIExportToExcelProp.Name = "BBIExportToExcelProp"
        '
        'BBIExportToPDFProp
        '
        Me.BBIExportToPDFProp.Caption = "Export to PDF"
        Me.BBIExportToPDFProp.Id = 1
        Me.BBIExportToPDFProp.Name = "BBIExportToPDFProp"
        '
        'cbSheet
        '
        Me.cbSheet.EditValue = "-1"
        Me.cbSheet.Location = New System.Drawing.Point(138, 47)
        Me.cbSheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbSheet.Name = "cbSheet"
        Me.cbSheet.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbSheet.Properties.NullText = "Please Select Sheet No."
        Me.cbSheet.Properties.NullValuePrompt = "Please Select Sheet No."
        Me.cbSheet.Size = New System.Drawing.Size(147, 20)
        Me.cbSheet.TabIndex = 29
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(43, 50)
        Me.lblFilter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(43, 13)
        Me.lblFilter.TabIndex = 30
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(100, 50)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(32, 13)
        Me.LabelControl1.TabIndex = 31
        Me.LabelControl1.Text = "Sheet:"
        '
        'cbMaterial
        '
        Me.cbMaterial.EditValue = ""
        Me.cbMaterial.Location = New System.Drawing.Point(138, 71)
        Me.cbMaterial.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbMaterial.Name = "cbMaterial"
        Me.cbMaterial.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbMaterial.Properties.NullText = "Please Select MatDesc"
        Me.cbMaterial.Properties.NullValuePrompt = "Please Select MatDesc"
        Me.cbMaterial.Size = New System.Drawing.Size(147, 20)
        Me.cbMaterial.TabIndex = 32
        '
        'cbAllMatViewSelect
        '
        Me.cbAllMatViewSelect.EditValue = "-1"
        Me.cbAllMatViewSelect.Location = New System.Drawing.Point(472, 67)
        Me.cbAllMatViewSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbAllMatViewSelect.Name = "cbAllMatViewSelect"
        Me.cbAllMatViewSelect.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbAllMatViewSelect.Properties.NullText = "Please Select View"
        Me.cbAllMatViewSelect.Properties.NullValuePrompt = "Please Select View"
        Me.cbAllMatViewSelect.Size = New System.Drawing.Size(147, 20)
        Me.cbAllMatViewSelect.TabIndex = 34
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(89, 73)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(42, 13)
        Me.LabelControl2.TabIndex = 33
        Me.LabelControl2.Text = "Material:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(405, 70)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(58, 13)
        Me.LabelControl3.TabIndex = 35
        Me.LabelControl3.Text = "Select View:"
        '
        'cmdAllMatSaveView
        '
        Me.cmdAllMatSaveView.Enabled = False
        Me.cmdAllMatSaveView.Location = New System.Drawing.Point(626, 43)
        Me.cmdAllMatSaveView.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdAllMatSaveView.Name = "cmdAllMatSaveView"
        Me.cmdAllMatSaveView.Size = New System.Drawing.Size(117, 20)
        Me.cmdAllMatSaveView.TabIndex = 36
        Me.cmdAllMatSaveView.Tag = "AllMat"
        Me.cmdAllMatSaveView.Text = "Save View"
        Me.cmdAllMatSaveView.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(403, 50)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl4.TabIndex = 37
        Me.LabelControl4.Text = "Create View:"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.LabelControl13)
        Me.PanelControl2.Controls.Add(Me.LabelControl5)
        Me.PanelControl2.Controls.Add(Me.grdMatbySheet)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(803, 309)
        Me.PanelControl2.TabIndex = 39
        '
        'LabelControl13
        '
        Me.LabelControl13.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl13.Appearance.Options.UseForeColor = True
        Me.LabelControl13.Location = New System.Drawing.Point(271, 12)
        Me.LabelControl13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(258, 13)
        Me.LabelControl13.TabIndex = 44
        Me.LabelControl13.Text = "Reports reflect the data on the sheets have been run"
        Me.LabelControl13.ToolTip = "If no sheets run the report will contain no data"
        Me.LabelControl13.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(538, 12)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(233, 13)
        Me.LabelControl5.TabIndex = 34
        Me.LabelControl5.Text = "Right click column header to use Column Selector"
        Me.LabelControl5.ToolTip = "Use Column Selector to remove/add existing columns into grid for displaying"
        '
        'grdMatbySheet
        '
        Me.grdMatbySheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMatbySheet.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.grdMatbySheet.Location = New System.Drawing.Point(2, 2)
        Me.grdMatbySheet.MainView = Me.grdviewMatbySheet
        Me.grdMatbySheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.grdMatbySheet.MenuManager = Me.BarManager1
        Me.grdMatbySheet.Name = "grdMatbySheet"
        Me.grdMatbySheet.Size = New System.Drawing.Size(799, 305)
        Me.grdMatbySheet.TabIndex = 0
        Me.grdMatbySheet.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdviewMatbySheet})
        '
        'grdviewMatbySheet
        '
        Me.grdviewMatbySheet.DetailHeight = 284
        Me.grdviewMatbySheet.GridControl = Me.grdMatbySheet
        Me.grdviewMatbySheet.Name = "grdviewMatbySheet"
        Me.grdviewMatbySheet.OptionsBehavior.Editable = False
        Me.grdviewMatbySheet.OptionsEditForm.PopupEditFormWidth = 686
        '
        'navMatCost
        '
        Me.navMatCost.Caption = "Material Cost"
        Me.navMatCost.Controls.Add(Me.PanelControl4)
        Me.navMatCost.Controls.Add(Me.PanelControl3)
        Me.navMatCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.navMatCost.Name = "navMatCost"
        Me.navMatCost.Size = New System.Drawing.Size(803, 441)
        '
        'PanelControl4
        '
        Me.PanelControl4.Controls.Add(Me.lblCenterline1)
        Me.PanelControl4.Controls.Add(Me.LabelControl16)
        Me.PanelControl4.Controls.Add(Me.cbCatCost)
        Me.PanelControl4.Controls.Add(Me.LabelControl11)
        Me.PanelControl4.Controls.Add(Me.lblTotalCost)
        Me.PanelControl4.Controls.Add(Me.LabelControl6)
        Me.PanelControl4.Controls.Add(Me.cmdSaveUnitPrice)
        Me.PanelControl4.Controls.Add(Me.LabelControl12)
        Me.PanelControl4.Controls.Add(Me.tbUnitPrice)
        Me.PanelControl4.Controls.Add(Me.cbMaterialCostSet)
        Me.PanelControl4.Controls.Add(Me.LabelControl8)
        Me.PanelControl4.Controls.Add(Me.cmdExportExcelMatCost)
        Me.PanelControl4.Controls.Add(Me.cmdExportPDFMatCost)
        Me.PanelControl4.Controls.Add(Me.LabelControl7)
        Me.PanelControl4.Controls.Add(Me.cbMaterialCost)
        Me.PanelControl4.Controls.Add(Me.LabelControl9)
        Me.PanelControl4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl4.Location = New System.Drawing.Point(0, 323)
        Me.PanelControl4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.Size = New System.Drawing.Size(803, 110)
        Me.PanelControl4.TabIndex = 41
        '
        'lblCenterline1
        '
        Me.lblCenterline1.Location = New System.Drawing.Point(537, 16)
        Me.lblCenterline1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblCenterline1.Name = "lblCenterline1"
        Me.lblCenterline1.Size = New System.Drawing.Size(49, 13)
        Me.lblCenterline1.TabIndex = 52
        Me.lblCenterline1.Text = "Centerline"
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(479, 16)
        Me.LabelControl16.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl16.TabIndex = 51
        Me.LabelControl16.Text = "Centerline: "
        '
        'cbCatCost
        '
        Me.cbCatCost.EditValue = ""
        Me.cbCatCost.Location = New System.Drawing.Point(122, 81)
        Me.cbCatCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbCatCost.Name = "cbCatCost"
        Me.cbCatCost.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbCatCost.Properties.NullText = "Please Select Category"
        Me.cbCatCost.Properties.NullValuePrompt = "Please Select Category"
        Me.cbCatCost.Size = New System.Drawing.Size(147, 20)
        Me.cbCatCost.TabIndex = 49
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(72, 84)
        Me.LabelControl11.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl11.TabIndex = 50
        Me.LabelControl11.Text = "Category:"
        '
        'lblTotalCost
        '
        Me.lblTotalCost.Location = New System.Drawing.Point(615, 46)
        Me.lblTotalCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblTotalCost.Name = "lblTotalCost"
        Me.lblTotalCost.Size = New System.Drawing.Size(0, 13)
        Me.lblTotalCost.TabIndex = 48
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(476, 46)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(129, 13)
        Me.LabelControl6.TabIndex = 47
        Me.LabelControl6.Text = "Total Cost of All Materials: "
        '
        'cmdSaveUnitPrice
        '
        Me.cmdSaveUnitPrice.Location = New System.Drawing.Point(260, 33)
        Me.cmdSaveUnitPrice.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdSaveUnitPrice.Name = "cmdSaveUnitPrice"
        Me.cmdSaveUnitPrice.Size = New System.Drawing.Size(51, 20)
        Me.cmdSaveUnitPrice.TabIndex = 46
        Me.cmdSaveUnitPrice.Text = "Save"
        Me.cmdSaveUnitPrice.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cmdSaveUnitPrice.ToolTipTitle = "Save Unit Price for Selected Material"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(181, 37)
        Me.LabelControl12.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(6, 13)
        Me.LabelControl12.TabIndex = 45
        Me.LabelControl12.Text = "$"
        '
        'tbUnitPrice
        '
        Me.tbUnitPrice.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.tbUnitPrice.Location = New System.Drawing.Point(189, 33)
        Me.tbUnitPrice.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbUnitPrice.Name = "tbUnitPrice"
        Me.tbUnitPrice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbUnitPrice.Properties.MaxValue = New Decimal(New Integer() {250000, 0, 0, 0})
        Me.tbUnitPrice.Size = New System.Drawing.Size(65, 20)
        Me.tbUnitPrice.TabIndex = 44
        Me.tbUnitPrice.Tag = "UnitPrice"
        Me.tbUnitPrice.ToolTip = "Unit Price for each Material"
        Me.tbUnitPrice.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbUnitPrice.ToolTipTitle = "Unit Price for each Material"
        '
        'cbMaterialCostSet
        '
        Me.cbMaterialCostSet.EditValue = ""
        Me.cbMaterialCostSet.Location = New System.Drawing.Point(26, 34)
        Me.cbMaterialCostSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbMaterialCostSet.Name = "cbMaterialCostSet"
        Me.cbMaterialCostSet.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbMaterialCostSet.Properties.NullText = "Please Select MatDesc"
        Me.cbMaterialCostSet.Properties.NullValuePrompt = "Please Select MatDesc"
        Me.cbMaterialCostSet.Size = New System.Drawing.Size(147, 20)
        Me.cbMaterialCostSet.TabIndex = 43
        Me.cbMaterialCostSet.Tag = "CostSet"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(26, 16)
        Me.LabelControl8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(122, 13)
        Me.LabelControl8.TabIndex = 42
        Me.LabelControl8.Text = "Set Unit Price for Material"
        '
        'cmdExportExcelMatCost
        '
        Me.cmdExportExcelMatCost.Location = New System.Drawing.Point(613, 69)
        Me.cmdExportExcelMatCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExportExcelMatCost.Name = "cmdExportExcelMatCost"
        Me.cmdExportExcelMatCost.Size = New System.Drawing.Size(117, 20)
        Me.cmdExportExcelMatCost.TabIndex = 41
        Me.cmdExportExcelMatCost.Text = "Export to Excel"
        Me.cmdExportExcelMatCost.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdExportPDFMatCost
        '
        Me.cmdExportPDFMatCost.Location = New System.Drawing.Point(476, 69)
        Me.cmdExportPDFMatCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExportPDFMatCost.Name = "cmdExportPDFMatCost"
        Me.cmdExportPDFMatCost.Size = New System.Drawing.Size(117, 20)
        Me.cmdExportPDFMatCost.TabIndex = 40
        Me.cmdExportPDFMatCost.Text = "Export to PDF"
        Me.cmdExportPDFMatCost.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(26, 63)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(39, 13)
        Me.LabelControl7.TabIndex = 30
        Me.LabelControl7.Text = "Filter By"
        '
        'cbMaterialCost
        '
        Me.cbMaterialCost.EditValue = ""
        Me.cbMaterialCost.Location = New System.Drawing.Point(122, 62)
        Me.cbMaterialCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbMaterialCost.Name = "cbMaterialCost"
        Me.cbMaterialCost.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbMaterialCost.Properties.NullText = "Please Select MatDesc"
        Me.cbMaterialCost.Properties.NullValuePrompt = "Please Select MatDesc"
        Me.cbMaterialCost.Size = New System.Drawing.Size(147, 20)
        Me.cbMaterialCost.TabIndex = 32
        Me.cbMaterialCost.Tag = "Cost"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(76, 64)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(42, 13)
        Me.LabelControl9.TabIndex = 33
        Me.LabelControl9.Text = "Material:"
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.grdMatCost)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(803, 323)
        Me.PanelControl3.TabIndex = 40
        '
        'grdMatCost
        '
        Me.grdMatCost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMatCost.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.grdMatCost.Location = New System.Drawing.Point(2, 2)
        Me.grdMatCost.MainView = Me.grdviewMatCost
        Me.grdMatCost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.grdMatCost.MenuManager = Me.BarManager1
        Me.grdMatCost.Name = "grdMatCost"
        Me.grdMatCost.Size = New System.Drawing.Size(799, 319)
        Me.grdMatCost.TabIndex = 0
        Me.grdMatCost.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdviewMatCost})
        '
        'grdviewMatCost
        '
        Me.grdviewMatCost.DetailHeight = 284
        Me.grdviewMatCost.GridControl = Me.grdMatCost
        Me.grdviewMatCost.Name = "grdviewMatCost"
        Me.grdviewMatCost.OptionsBehavior.Editable = False
        Me.grdviewMatCost.OptionsEditForm.PopupEditFormWidth = 686
        '
        'PuReportPopupProp
        '
        Me.PuReportPopupProp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BBIExportToExcelProp), New DevExpress.XtraBars.LinkPersistInfo(Me.BBIExportToPDFProp)})
        Me.PuReportPopupProp.Manager = Me.BarManager1
        Me.PuReportPopupProp.Name = "PuReportPopupProp"
        '
        'MaterialReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 514)
        Me.Controls.Add(Me.navMaterial)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("MaterialReport.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "MaterialReport"
        Me.Text = "Material Report"
        CType(Me.navMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navMaterial.ResumeLayout(False)
        Me.navMatBySheet.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.cbCategory.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAllMatViewName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSheet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMaterial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAllMatViewSelect.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.grdMatbySheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdviewMatbySheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navMatCost.ResumeLayout(False)
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl4.ResumeLayout(False)
        Me.PanelControl4.PerformLayout()
        CType(Me.cbCatCost.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbUnitPrice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMaterialCostSet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbMaterialCost.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.grdMatCost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdviewMatCost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PuReportPopupProp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents navMaterial As DevExpress.XtraBars.Navigation.NavigationPane
    Friend WithEvents navMatBySheet As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents navMatCost As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents grdMatbySheet As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdviewMatbySheet As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbMaterial As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbSheet As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbAllMatViewSelect As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdAllMatSaveView As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PuReportPopupProp As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BBIExportToExcelProp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BBIExportToPDFProp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents sfd As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tbAllMatViewName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdAllMatDeleteSelectedView As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportExcel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl4 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdExportExcelMatCost As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFMatCost As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbMaterialCost As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdMatCost As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdviewMatCost As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cbMaterialCostSet As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbUnitPrice As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdSaveUnitPrice As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblTotalCost As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbCategory As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbCatCost As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCenterline As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCenterline1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
End Class
