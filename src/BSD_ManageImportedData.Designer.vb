Imports System.ComponentModel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BSD_ManageImportedData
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(BSD_ManageImportedData))
        DefaultToolTipController1 = New DevExpress.Utils.DefaultToolTipController(components)
        PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        lsttables = New DevExpress.XtraEditors.ListBoxControl()
        PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        GridImport = New GridControl()
        GridImportV = New GridView()
        GridView2 = New GridView()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Bar1 = New DevExpress.XtraBars.Bar()
        BtnMenuDeleteall = New DevExpress.XtraBars.BarButtonItem()
        BtnMenuDeleteSelected = New DevExpress.XtraBars.BarButtonItem()
        submentExport = New DevExpress.XtraBars.BarSubItem()
        BtnExportXls = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        BtnSelectAll = New DevExpress.XtraBars.BarButtonItem()
        BtnClearSelection = New DevExpress.XtraBars.BarButtonItem()
        btnRefresh = New DevExpress.XtraBars.BarButtonItem()
        BarAndDockingController1 = New DevExpress.XtraBars.BarAndDockingController(components)
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        btnDeleteSelection = New DevExpress.XtraBars.BarButtonItem()
        BtnDeleteAll = New DevExpress.XtraBars.BarButtonItem()
        btnSetActive = New DevExpress.XtraBars.BarButtonItem()
        PropertyDescriptionControl1 = New DevExpress.XtraVerticalGrid.PropertyDescriptionControl()
        PopupMenu1 = New DevExpress.XtraBars.PopupMenu(components)
        XpServerCollectionSource1 = New DevExpress.Xpo.XPServerCollectionSource(components)
        Session1 = New DevExpress.Xpo.Session(components)
        XpCollection1 = New DevExpress.Xpo.XPCollection(components)
        ImportTableBindingSource = New BindingSource(components)
        CType(PanelControl1, ComponentModel.ISupportInitialize).BeginInit()
        PanelControl1.SuspendLayout()
        CType(lsttables, ComponentModel.ISupportInitialize).BeginInit()
        CType(PanelControl2, ComponentModel.ISupportInitialize).BeginInit()
        PanelControl2.SuspendLayout()
        CType(GridImport, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridImportV, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView2, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarAndDockingController1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).BeginInit()
        CType(XpServerCollectionSource1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Session1, ComponentModel.ISupportInitialize).BeginInit()
        CType(XpCollection1, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportTableBindingSource, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' DefaultToolTipController1
        ' 
        DefaultToolTipController1.DefaultController.AllowHtmlText = True
        DefaultToolTipController1.DefaultController.AutoPopDelay = 10000
        DefaultToolTipController1.DefaultController.IconSize = DevExpress.Utils.ToolTipIconSize.Large
        DefaultToolTipController1.DefaultController.RoundRadius = 15
        DefaultToolTipController1.DefaultController.ToolTipType = DevExpress.Utils.ToolTipType.SuperTip
        ' 
        ' PanelControl1
        ' 
        DefaultToolTipController1.SetAllowHtmlText(PanelControl1, DevExpress.Utils.DefaultBoolean.[Default])
        PanelControl1.Controls.Add(lsttables)
        PanelControl1.Dock = DockStyle.Left
        PanelControl1.Location = New Point(0, 24)
        PanelControl1.Margin = New Padding(3, 4, 3, 4)
        PanelControl1.Name = "PanelControl1"
        PanelControl1.Size = New Size(233, 791)
        PanelControl1.TabIndex = 13
        ' 
        ' lsttables
        ' 
        lsttables.Dock = DockStyle.Fill
        lsttables.Location = New Point(2, 2)
        lsttables.Margin = New Padding(3, 4, 3, 4)
        lsttables.Name = "lsttables"
        lsttables.Size = New Size(229, 787)
        lsttables.TabIndex = 8
        ' 
        ' PanelControl2
        ' 
        DefaultToolTipController1.SetAllowHtmlText(PanelControl2, DevExpress.Utils.DefaultBoolean.[Default])
        PanelControl2.Controls.Add(GridImport)
        PanelControl2.Dock = DockStyle.Fill
        PanelControl2.Location = New Point(233, 24)
        PanelControl2.Margin = New Padding(3, 4, 3, 4)
        PanelControl2.Name = "PanelControl2"
        PanelControl2.Size = New Size(1617, 791)
        PanelControl2.TabIndex = 14
        ' 
        ' GridImport
        ' 
        GridImport.Dock = DockStyle.Fill
        GridImport.EmbeddedNavigator.Margin = New Padding(3, 4, 3, 4)
        GridImport.Location = New Point(2, 2)
        GridImport.MainView = GridImportV
        GridImport.Margin = New Padding(3, 4, 3, 4)
        GridImport.Name = "GridImport"
        GridImport.Size = New Size(1613, 787)
        GridImport.TabIndex = 3
        GridImport.ViewCollection.AddRange(New BaseView() {GridImportV, GridView2})
        ' 
        ' GridImportV
        ' 
        GridImportV.DetailHeight = 431
        GridImportV.GridControl = GridImport
        GridImportV.Name = "GridImportV"
        GridImportV.OptionsBehavior.Editable = False
        GridImportV.OptionsCustomization.AllowGroup = False
        GridImportV.OptionsSelection.MultiSelect = True
        GridImportV.OptionsView.ColumnAutoWidth = False
        GridImportV.OptionsView.ShowGroupPanel = False
        ' 
        ' GridView2
        ' 
        GridView2.DetailHeight = 431
        GridView2.GridControl = GridImport
        GridView2.Name = "GridView2"
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Margin = New Padding(3, 4, 3, 4)
        barDockControlTop.Size = New Size(1850, 24)
        ' 
        ' BarManager1
        ' 
        BarManager1.AutoSaveInRegistry = True
        BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Bar1})
        BarManager1.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Export", New Guid("146c44f5-22ba-41a7-af2f-4eef1e73fd3d")), New DevExpress.XtraBars.BarManagerCategory("Delete", New Guid("385c6fc1-f68e-4a90-8140-93a46198c46f")), New DevExpress.XtraBars.BarManagerCategory("Selection", New Guid("cb9254ea-a3a0-4355-92c3-044bcae6bdb4")), New DevExpress.XtraBars.BarManagerCategory("Refresh", New Guid("7a52e9e5-4c62-4865-9b74-7102f5a38fd6"))})
        BarManager1.Controller = BarAndDockingController1
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.HideBarsWhenMerging = False
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {btnDeleteSelection, BtnDeleteAll, BtnSelectAll, BtnClearSelection, BtnMenuDeleteall, BtnMenuDeleteSelected, submentExport, BtnExportXls, BarSubItem2, btnRefresh, btnSetActive, BarButtonItem2})
        BarManager1.MaxItemId = 27
        BarManager1.RegistryPath = "Software\Skyline\"
        ' 
        ' Bar1
        ' 
        Bar1.BarName = "Main"
        Bar1.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Bar1.DockCol = 0
        Bar1.DockRow = 0
        Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Bar1.FloatSize = New Size(1857, 20)
        Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BtnMenuDeleteall, True), New DevExpress.XtraBars.LinkPersistInfo(BtnMenuDeleteSelected, True), New DevExpress.XtraBars.LinkPersistInfo(submentExport, True), New DevExpress.XtraBars.LinkPersistInfo(BarSubItem2, True), New DevExpress.XtraBars.LinkPersistInfo(btnRefresh, True)})
        Bar1.OptionsBar.AllowQuickCustomization = False
        Bar1.OptionsBar.AutoPopupMode = CType(3, DevExpress.XtraBars.BarAutoPopupMode)
        Bar1.OptionsBar.DisableClose = True
        Bar1.OptionsBar.DrawDragBorder = False
        Bar1.OptionsBar.UseWholeRow = True
        Bar1.Text = "Main"
        ' 
        ' BtnMenuDeleteall
        ' 
        BtnMenuDeleteall.Caption = "Delete All"
        BtnMenuDeleteall.CategoryGuid = New Guid("385c6fc1-f68e-4a90-8140-93a46198c46f")
        BtnMenuDeleteall.Id = 5
        BtnMenuDeleteall.Name = "BtnMenuDeleteall"
        ' 
        ' BtnMenuDeleteSelected
        ' 
        BtnMenuDeleteSelected.Caption = "Delete Selected"
        BtnMenuDeleteSelected.CategoryGuid = New Guid("385c6fc1-f68e-4a90-8140-93a46198c46f")
        BtnMenuDeleteSelected.Id = 6
        BtnMenuDeleteSelected.Name = "BtnMenuDeleteSelected"
        ' 
        ' submentExport
        ' 
        submentExport.Caption = "Export"
        submentExport.CategoryGuid = New Guid("146c44f5-22ba-41a7-af2f-4eef1e73fd3d")
        submentExport.Id = 7
        submentExport.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BtnExportXls), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem2)})
        submentExport.Name = "submentExport"
        ' 
        ' BtnExportXls
        ' 
        BtnExportXls.Caption = "Export XLS"
        BtnExportXls.CategoryGuid = New Guid("146c44f5-22ba-41a7-af2f-4eef1e73fd3d")
        BtnExportXls.Id = 8
        BtnExportXls.Name = "BtnExportXls"
        ' 
        ' BarButtonItem2
        ' 
        BarButtonItem2.Caption = "Export Json"
        BarButtonItem2.Id = 29
        BarButtonItem2.Name = "BarButtonItem2"
        ' 
        ' BarSubItem2
        ' 
        BarSubItem2.Caption = "Selection"
        BarSubItem2.Id = 11
        BarSubItem2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BtnSelectAll), New DevExpress.XtraBars.LinkPersistInfo(BtnClearSelection)})
        BarSubItem2.Name = "BarSubItem2"
        ' 
        ' BtnSelectAll
        ' 
        BtnSelectAll.Caption = "Select All"
        BtnSelectAll.CategoryGuid = New Guid("cb9254ea-a3a0-4355-92c3-044bcae6bdb4")
        BtnSelectAll.Id = 2
        BtnSelectAll.Name = "BtnSelectAll"
        ' 
        ' BtnClearSelection
        ' 
        BtnClearSelection.Caption = "Clear Selection"
        BtnClearSelection.CategoryGuid = New Guid("cb9254ea-a3a0-4355-92c3-044bcae6bdb4")
        BtnClearSelection.Id = 3
        BtnClearSelection.Name = "BtnClearSelection"
        ' 
        ' btnRefresh
        ' 
        btnRefresh.Caption = "Refresh"
        btnRefresh.Id = 23
        btnRefresh.Name = "btnRefresh"
        ' 
        ' BarAndDockingController1
        ' 
        BarAndDockingController1.PropertiesBar.AllowLinkLighting = False
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 815)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Margin = New Padding(3, 4, 3, 4)
        barDockControlBottom.Size = New Size(1850, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 24)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Margin = New Padding(3, 4, 3, 4)
        barDockControlLeft.Size = New Size(0, 791)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(1850, 24)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Margin = New Padding(3, 4, 3, 4)
        barDockControlRight.Size = New Size(0, 791)
        ' 
        ' btnDeleteSelection
        ' 
        btnDeleteSelection.Caption = "Delete Selected"
        btnDeleteSelection.CategoryGuid = New Guid("385c6fc1-f68e-4a90-8140-93a46198c46f")
        btnDeleteSelection.Id = 0
        btnDeleteSelection.Name = "btnDeleteSelection"
        ' 
        ' BtnDeleteAll
        ' 
        BtnDeleteAll.Caption = "Delete ALL"
        BtnDeleteAll.CategoryGuid = New Guid("385c6fc1-f68e-4a90-8140-93a46198c46f")
        BtnDeleteAll.Id = 1
        BtnDeleteAll.Name = "BtnDeleteAll"
        ' 
        ' btnSetActive
        ' 
        btnSetActive.Caption = "Set as Active/Inactive"
        btnSetActive.CausesValidation = True
        btnSetActive.Id = 26
        btnSetActive.Name = "btnSetActive"
        ' 
        ' PropertyDescriptionControl1
        ' 
        PropertyDescriptionControl1.Location = New Point(0, 0)
        PropertyDescriptionControl1.Name = "PropertyDescriptionControl1"
        PropertyDescriptionControl1.Size = New Size(150, 100)
        PropertyDescriptionControl1.TabIndex = 0
        PropertyDescriptionControl1.TabStop = False
        ' 
        ' PopupMenu1
        ' 
        PopupMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BtnSelectAll), New DevExpress.XtraBars.LinkPersistInfo(BtnClearSelection), New DevExpress.XtraBars.LinkPersistInfo(btnDeleteSelection, True), New DevExpress.XtraBars.LinkPersistInfo(BtnDeleteAll), New DevExpress.XtraBars.LinkPersistInfo(submentExport), New DevExpress.XtraBars.LinkPersistInfo(btnSetActive)})
        PopupMenu1.Manager = BarManager1
        PopupMenu1.Name = "PopupMenu1"
        ' 
        ' XpServerCollectionSource1
        ' 
        XpServerCollectionSource1.AllowEdit = True
        XpServerCollectionSource1.AllowRemove = True
        XpServerCollectionSource1.DeleteObjectOnRemove = True
        XpServerCollectionSource1.Session = Session1
        ' 
        ' XpCollection1
        ' 
        XpCollection1.Session = Session1
        ' 
        ' ImportTableBindingSource
        ' 
        ImportTableBindingSource.DataSource = GetType(Import_Table)
        ' 
        ' BSD_ManageImportedData
        ' 
        DefaultToolTipController1.SetAllowHtmlText(Me, DevExpress.Utils.DefaultBoolean.[Default])
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1850, 815)
        Controls.Add(PanelControl2)
        Controls.Add(PanelControl1)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        FormBorderStyle = FormBorderStyle.FixedDialog
        IconOptions.Icon = CType(resources.GetObject("BSD_ManageImportedData.IconOptions.Icon"), Icon)
        Margin = New Padding(3, 4, 3, 4)
        Name = "BSD_ManageImportedData"
        Text = "Manage Imported Data"
        CType(PanelControl1, ComponentModel.ISupportInitialize).EndInit()
        PanelControl1.ResumeLayout(False)
        CType(lsttables, ComponentModel.ISupportInitialize).EndInit()
        CType(PanelControl2, ComponentModel.ISupportInitialize).EndInit()
        PanelControl2.ResumeLayout(False)
        CType(GridImport, ComponentModel.ISupportInitialize).EndInit()
        CType(GridImportV, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView2, ComponentModel.ISupportInitialize).EndInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(BarAndDockingController1, ComponentModel.ISupportInitialize).EndInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).EndInit()
        CType(XpServerCollectionSource1, ComponentModel.ISupportInitialize).EndInit()
        CType(Session1, ComponentModel.ISupportInitialize).EndInit()
        CType(XpCollection1, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportTableBindingSource, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents GridImport As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridImportV As GridView
    Friend WithEvents GridView2 As GridView
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnDeleteSelection As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnDeleteAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnSelectAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnClearSelection As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents XpServerCollectionSource1 As DevExpress.Xpo.XPServerCollectionSource
    Friend WithEvents Session1 As DevExpress.Xpo.Session
    Friend WithEvents DefaultToolTipController1 As DevExpress.Utils.DefaultToolTipController
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BtnMenuDeleteall As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarAndDockingController1 As DevExpress.XtraBars.BarAndDockingController
    Friend WithEvents BtnMenuDeleteSelected As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents submentExport As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BtnExportXls As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents XpCollection1 As DevExpress.Xpo.XPCollection
    Friend WithEvents PropertyDescriptionControl1 As DevExpress.XtraVerticalGrid.PropertyDescriptionControl
    Friend WithEvents ImportTableBindingSource As BindingSource
    Friend WithEvents lsttables As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents btnRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnSetActive As DevExpress.XtraBars.BarButtonItem
End Class
