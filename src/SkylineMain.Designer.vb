<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SkylineMain
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.navMain = New DevExpress.XtraBars.Navigation.NavigationPane()
        Me.pgJobs = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowJobs = New System.Windows.Forms.FlowLayoutPanel()
        Me.pgSetup = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.navProject = New DevExpress.XtraBars.Navigation.NavigationPane()
        Me.pgProject = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowProject = New System.Windows.Forms.FlowLayoutPanel()
        Me.pgCenterline = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowCenterline = New System.Windows.Forms.FlowLayoutPanel()
        Me.pgLayers = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowLayers = New System.Windows.Forms.FlowLayoutPanel()
        Me.navTextStyles = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.pgPlat = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowPlat = New System.Windows.Forms.FlowLayoutPanel()
        Me.pgFeatures = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.flowFeatures = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboProj = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboAlign = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboGroup = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbMetesBounds = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboBorder = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboFeatureTable = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboWetType = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboTopSurface = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboNGSurface = New DevExpress.XtraEditors.LookUpEdit()
        Me.cboConnections = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbMatCategory = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbEntityType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.tbCode = New DevExpress.XtraEditors.TextEdit()
        Me.tbConName = New DevExpress.XtraEditors.TextEdit()
        Me.tbServer = New DevExpress.XtraEditors.TextEdit()
        Me.tbDatabase = New DevExpress.XtraEditors.TextEdit()
        Me.tbUser = New DevExpress.XtraEditors.TextEdit()
        Me.tbPassword = New DevExpress.XtraEditors.TextEdit()
        Me.ceWinAuth = New DevExpress.XtraEditors.CheckEdit()
        Me.ceOverlap = New DevExpress.XtraEditors.CheckEdit()
        Me.seScale = New DevExpress.XtraEditors.SpinEdit()
        Me.lyrCenterline = New Skyline.Layer_Ctrl()
        Me.grdLayers = New DevExpress.XtraGrid.GridControl()
        Me.grdLayersV = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grdTextStyles = New DevExpress.XtraGrid.GridControl()
        Me.grdTextStylesV = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grdFeatures = New DevExpress.XtraGrid.GridControl()
        Me.grdFeaturesV = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.monRow1 = New Skyline.Monument_Ctrl()
        Me.monRow2 = New Skyline.Monument_Ctrl()
        Me.bdrAtt = New Skyline.BorderAtts_Ctrl()
        Me.bdrBand = New Skyline.BorderBand_Ctrl()
        Me.bdrTable = New Skyline.BorderTable_Ctrl()
        Me.lblStatus = New DevExpress.XtraEditors.LabelControl()
        Me.SuspendLayout()
        '
        'navMain: page 1 holds navProject
        '
        Me.navMain.Controls.Add(Me.pgJobs)
        Me.navMain.Controls.Add(Me.pgSetup)
        Me.navMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.navMain.Name = "navMain"
        Me.navMain.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.pgJobs, Me.pgSetup})
        Me.navMain.RegularSize = New System.Drawing.Size(620, 700)
        Me.navMain.SelectedPage = Me.pgSetup
        Me.navMain.Size = New System.Drawing.Size(620, 700)
        Me.pgJobs.Caption = "Drawing"
        Me.pgJobs.Name = "pgJobs"
        Me.pgJobs.Controls.Add(Me.flowJobs)
        Me.pgSetup.Caption = "Project"
        Me.pgSetup.Name = "pgSetup"
        Me.pgSetup.Controls.Add(Me.navProject)
        '
        'navProject: page 2 is the layers page
        '
        Me.navProject.Controls.Add(Me.pgProject)
        Me.navProject.Controls.Add(Me.pgCenterline)
        Me.navProject.Controls.Add(Me.pgLayers)
        Me.navProject.Controls.Add(Me.navTextStyles)
        Me.navProject.Controls.Add(Me.pgPlat)
        Me.navProject.Controls.Add(Me.pgFeatures)
        Me.navProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navProject.Name = "navProject"
        Me.navProject.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.pgProject, Me.pgCenterline, Me.pgLayers, Me.navTextStyles, Me.pgPlat, Me.pgFeatures})
        Me.navProject.RegularSize = New System.Drawing.Size(600, 680)
        Me.navProject.SelectedPage = Me.pgProject
        Me.pgProject.Caption = "Project"
        Me.pgProject.Name = "pgProject"
        Me.pgProject.Controls.Add(Me.flowProject)
        Me.pgCenterline.Caption = "Centerlines"
        Me.pgCenterline.Name = "pgCenterline"
        Me.pgCenterline.Controls.Add(Me.flowCenterline)
        Me.pgLayers.Caption = "Layers"
        Me.pgLayers.Name = "pgLayers"
        Me.pgLayers.Controls.Add(Me.flowLayers)
        Me.navTextStyles.Caption = "Text Styles"
        Me.navTextStyles.Name = "navTextStyles"
        Me.navTextStyles.Controls.Add(Me.grdTextStyles)
        Me.pgPlat.Caption = "Plat"
        Me.pgPlat.Name = "pgPlat"
        Me.pgPlat.Controls.Add(Me.flowPlat)
        Me.pgFeatures.Caption = "Features"
        Me.pgFeatures.Name = "pgFeatures"
        Me.pgFeatures.Controls.Add(Me.flowFeatures)
        For Each fl As System.Windows.Forms.FlowLayoutPanel In New System.Windows.Forms.FlowLayoutPanel() {Me.flowJobs, Me.flowProject, Me.flowCenterline, Me.flowLayers, Me.flowPlat, Me.flowFeatures}
            fl.Dock = System.Windows.Forms.DockStyle.Fill
            fl.AutoScroll = True
        Next
        Me.flowJobs.Name = "flowJobs"
        Me.flowProject.Name = "flowProject"
        Me.flowCenterline.Name = "flowCenterline"
        Me.flowLayers.Name = "flowLayers"
        Me.flowPlat.Name = "flowPlat"
        Me.flowFeatures.Name = "flowFeatures"
        '
        'lookups
        '
        Me.CboProj.Name = "CboProj"
        Me.CboProj.Enabled = False
        Me.CboProj.Properties.NullText = "Project"
        Me.CboProj.Size = New System.Drawing.Size(300, 20)
        Me.cboAlign.Name = "cboAlign"
        Me.cboAlign.Properties.NullText = "Centerline"
        Me.cboAlign.Size = New System.Drawing.Size(300, 20)
        Me.cboGroup.Name = "cboGroup"
        Me.cboGroup.Properties.NullText = "Group"
        Me.cboGroup.Size = New System.Drawing.Size(300, 20)
        Me.cbMetesBounds.Name = "cbMetesBounds"
        Me.cbMetesBounds.Properties.NullText = "Metes and bounds text style"
        Me.cbMetesBounds.Size = New System.Drawing.Size(300, 20)
        Me.cboBorder.Name = "cboBorder"
        Me.cboBorder.Properties.NullText = "Border"
        Me.cboBorder.Size = New System.Drawing.Size(300, 20)
        Me.cboFeatureTable.Name = "cboFeatureTable"
        Me.cboFeatureTable.Properties.NullText = "Feature table"
        Me.cboFeatureTable.Size = New System.Drawing.Size(300, 20)
        Me.cboWetType.Name = "cboWetType"
        Me.cboWetType.Properties.NullText = "Wet type"
        Me.cboWetType.Size = New System.Drawing.Size(300, 20)
        Me.cboTopSurface.Name = "cboTopSurface"
        Me.cboTopSurface.Properties.NullText = "Top of pipe surface"
        Me.cboTopSurface.Size = New System.Drawing.Size(200, 20)
        Me.cboNGSurface.Name = "cboNGSurface"
        Me.cboNGSurface.Properties.NullText = "Natural ground surface"
        Me.cboNGSurface.Size = New System.Drawing.Size(200, 20)
        Me.cboConnections.Name = "cboConnections"
        Me.cboConnections.Properties.NullText = "Saved connections"
        Me.cboConnections.Size = New System.Drawing.Size(300, 20)
        Me.cbMatCategory.Name = "cbMatCategory"
        Me.cbMatCategory.ToolTip = "Material category for linear events"
        Me.cbMatCategory.Size = New System.Drawing.Size(200, 20)
        Me.cbEntityType.Name = "cbEntityType"
        Me.cbEntityType.ToolTip = "Entity type of a new code"
        Me.cbEntityType.Properties.Items.AddRange(New Object() {"Linear", "Point", "FT_Line", "FT_Point"})
        Me.cbEntityType.Size = New System.Drawing.Size(120, 20)
        '
        'text boxes and checks
        '
        Me.tbCode.Name = "tbCode"
        Me.tbCode.ToolTip = "Code"
        Me.tbCode.Size = New System.Drawing.Size(120, 20)
        Me.tbConName.Name = "tbConName"
        Me.tbConName.ToolTip = "Connection name"
        Me.tbServer.Name = "tbServer"
        Me.tbServer.ToolTip = "Server"
        Me.tbDatabase.Name = "tbDatabase"
        Me.tbDatabase.ToolTip = "Database or Access file"
        Me.tbUser.Name = "tbUser"
        Me.tbUser.ToolTip = "User"
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.ToolTip = "Password"
        Me.tbPassword.Properties.UseSystemPasswordChar = True
        Me.ceWinAuth.Name = "ceWinAuth"
        Me.ceWinAuth.Properties.Caption = "Windows authentication"
        Me.ceWinAuth.Size = New System.Drawing.Size(160, 20)
        Me.ceOverlap.Name = "ceOverlap"
        Me.ceOverlap.Properties.Caption = "Overlap"
        Me.seScale.Name = "seScale"
        Me.seScale.ToolTip = "Label scale factor"
        Me.seScale.Properties.MinValue = 0.01D
        Me.seScale.Properties.MaxValue = 10000D
        Me.seScale.Value = 1D
        '
        'grids
        '
        Me.grdLayers.MainView = Me.grdLayersV
        Me.grdLayers.Name = "grdLayers"
        Me.grdLayers.Size = New System.Drawing.Size(560, 400)
        Me.grdLayers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdLayersV})
        Me.grdLayersV.GridControl = Me.grdLayers
        Me.grdLayersV.Name = "grdLayersV"
        Me.grdTextStyles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTextStyles.MainView = Me.grdTextStylesV
        Me.grdTextStyles.Name = "grdTextStyles"
        Me.grdTextStyles.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdTextStylesV})
        Me.grdTextStylesV.GridControl = Me.grdTextStyles
        Me.grdTextStylesV.Name = "grdTextStylesV"
        Me.grdFeatures.MainView = Me.grdFeaturesV
        Me.grdFeatures.Name = "grdFeatures"
        Me.grdFeatures.Size = New System.Drawing.Size(560, 360)
        Me.grdFeatures.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdFeaturesV})
        Me.grdFeaturesV.GridControl = Me.grdFeatures
        Me.grdFeaturesV.Name = "grdFeaturesV"
        '
        'user controls
        '
        Me.lyrCenterline.Name = "lyrCenterline"
        Me.monRow1.Name = "monRow1"
        Me.monRow1.Tag = "1"
        Me.monRow2.Name = "monRow2"
        Me.monRow2.Tag = "2"
        Me.bdrAtt.Name = "bdrAtt"
        Me.bdrAtt.AttLabel = "Name tag"
        Me.bdrAtt.Att_FieldName = "NameTag"
        Me.bdrAtt.SelectionPrompt = "Select the name attribute"
        Me.bdrBand.Name = "bdrBand"
        Me.bdrBand.BandName = "Property band"
        Me.bdrBand.Band_FieldName_Y = "YDistPropBnd"
        Me.bdrBand.Band_FieldName_Height = "HeightPropBnd"
        Me.bdrBand.SelectionPrompt = "Pick the band"
        Me.bdrTable.Name = "bdrTable"
        Me.bdrTable.Title = "PI table"
        Me.bdrTable.TableName = "PI"
        Me.bdrTable.Table_FieldName_X = "PiTableXDis"
        Me.bdrTable.Table_FieldName_Y = "PITableYDis"
        Me.bdrTable.Table_FieldName_H = "PITableHt"
        Me.bdrTable.SelectionPrompt = "Pick the table"
        '
        'flow contents (job buttons are added in code)
        '
        Me.flowJobs.Controls.AddRange(New System.Windows.Forms.Control() {Me.lyrCenterline, Me.seScale, Me.cbMatCategory, Me.cboTopSurface, Me.cboNGSurface, Me.tbCode, Me.cbEntityType})
        Me.flowProject.Controls.AddRange(New System.Windows.Forms.Control() {Me.CboProj, Me.cboConnections, Me.tbConName, Me.tbServer, Me.tbDatabase, Me.tbUser, Me.tbPassword, Me.ceWinAuth})
        Me.flowCenterline.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboAlign, Me.cboGroup})
        Me.flowLayers.Controls.AddRange(New System.Windows.Forms.Control() {Me.grdLayers})
        Me.flowPlat.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbMetesBounds, Me.monRow1, Me.monRow2, Me.cboBorder, Me.bdrAtt, Me.bdrBand, Me.bdrTable})
        Me.flowFeatures.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboFeatureTable, Me.ceOverlap, Me.grdFeatures, Me.cboWetType})
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Text = "Sign in to unlock the projects."
        '
        'SkylineMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.Controls.Add(Me.navMain)
        Me.Controls.Add(Me.lblStatus)
        Me.IsMdiContainer = True
        Me.Name = "SkylineMain"
        Me.Text = "Skyline"
        Me.ResumeLayout(False)
    End Sub

    Public WithEvents navMain As DevExpress.XtraBars.Navigation.NavigationPane
    Friend WithEvents pgJobs As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgSetup As DevExpress.XtraBars.Navigation.NavigationPage
    Public WithEvents navProject As DevExpress.XtraBars.Navigation.NavigationPane
    Friend WithEvents pgProject As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgCenterline As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgLayers As DevExpress.XtraBars.Navigation.NavigationPage
    Public WithEvents navTextStyles As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgPlat As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgFeatures As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents flowJobs As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flowProject As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flowCenterline As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flowLayers As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flowPlat As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flowFeatures As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents CboProj As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboAlign As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboGroup As DevExpress.XtraEditors.LookUpEdit
    Public WithEvents cbMetesBounds As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboBorder As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboFeatureTable As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboWetType As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboTopSurface As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboNGSurface As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cboConnections As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cbMatCategory As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbEntityType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents tbCode As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbConName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDatabase As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ceWinAuth As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceOverlap As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents seScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lyrCenterline As Skyline.Layer_Ctrl
    Friend WithEvents grdLayers As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdLayersV As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grdTextStyles As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdTextStylesV As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grdFeatures As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdFeaturesV As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents monRow1 As Skyline.Monument_Ctrl
    Friend WithEvents monRow2 As Skyline.Monument_Ctrl
    Friend WithEvents bdrAtt As Skyline.BorderAtts_Ctrl
    Friend WithEvents bdrBand As Skyline.BorderBand_Ctrl
    Friend WithEvents bdrTable As Skyline.BorderTable_Ctrl
    Friend WithEvents lblStatus As DevExpress.XtraEditors.LabelControl
End Class
