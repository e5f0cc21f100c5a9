Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports DevExpress.XtraEditors

''' <summary>
''' The switchboard: the project, centerline and group choice, and one button for each form and
''' drawing job. The login opens on Load; the licence check-out unlocks CboProj and the buttons.
''' </summary>
Public Class SkylineMain
    Private glbU As New glbUtils
    Private glbD As New glbDraw
    ''' <summary>
    ''' Set around each programmatic change of a lookup's data source or value, so that the
    ''' EditValueChanged handlers return at once and the selection logic runs only once, when the
    ''' setter calls it afterwards.
    ''' </summary>
    Private loading As Boolean
    ''' <summary>
    ''' dtGroups holds the group list of the current centerline that LoadGroup searches.
    ''' dtFeatureTables holds the FT_Line and FT_Point codes, and stays Nothing until a project is
    ''' selected.
    ''' </summary>
    Private dtGroups, dtFeatureTables As DataTable
    ''' <summary>
    ''' Kept so LicenseAction can relabel it for Telecom licences.
    ''' </summary>
    Private btnNewCenterline As SimpleButton
    ' The border page: a new border's draw area (length, height, X and Y distance in the border).
    Private seDrawLen As New SpinEdit With {.Name = "seDrawLen", .ToolTip = "Draw area length"}
    Private seDrawHgt As New SpinEdit With {.Name = "seDrawHgt", .ToolTip = "Draw area height"}
    Private seDrawX As New SpinEdit With {.Name = "seDrawX", .ToolTip = "Draw area X distance"}
    Private seDrawY As New SpinEdit With {.Name = "seDrawY", .ToolTip = "Draw area Y distance"}
    ' Buttons unlocked by the licence (0), by a chosen project (1) and by a chosen centerline (2).
    Private levelButtons() As List(Of SimpleButton) = {New List(Of SimpleButton), New List(Of SimpleButton), New List(Of SimpleButton)}

    ''' <summary>
    ''' Buttons appear in each flow panel in the order they are added here, and none works until the
    ''' licence step enables its level.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        lyrCenterline.Text = "ALIGNMENT_CL"
        AddButton(flowProject, "New Project", 0, Sub() OpenForm(New NewProject With {.Mainform = Me}, False))
        AddButton(flowProject, "Project Defaults", 0, Sub() OpenForm(New BSD_Defaults, False))
        AddButton(flowProject, "Save SQL Connection", 0, Sub() SaveConnection(False))
        AddButton(flowProject, "Save Default Connection", 0, Sub() SaveConnection(True))
        AddButton(flowProject, "Save Access Connection", 0, AddressOf SaveAccessConnection)
        AddButton(flowProject, "Manage Imported Data", 1, Sub() OpenForm(New BSD_ManageImportedData With {.MainForm = Me}, False))
        AddButton(flowProject, "Code Report", 1, Sub() OpenForm(New CodeReport With {.MainForm = Me}, True))
        AddButton(flowProject, "Environmental Report", 1, Sub() OpenForm(New EnvironmentalReport With {.MainForm = Me}, True))
        AddButton(flowProject, "Property Report", 1, Sub() OpenForm(New PropertyReport With {.MainForm = Me}, True))
        AddButton(flowProject, "Material Report", 1, Sub() OpenForm(New MaterialReport With {.MainForm = Me}, True))
        AddButton(flowProject, "Survey Data Report", 1, Sub() OpenForm(New SurveyDataReport With {.MainForm = Me}, True))
        AddButton(flowProject, "Xing Data Report", 1, Sub() OpenForm(New XingDataReport With {.MainForm = Me}, True))

        ' The returned button is kept so its caption can change with the licence type.
        btnNewCenterline = AddButton(flowCenterline, "New Centerline", 1, AddressOf NewCenterline)
        AddButton(flowCenterline, "Edit Centerline", 2, Sub() OpenForm(New EditAlignment With {.MainForm = Me}, True))
        AddButton(flowCenterline, "New Group", 2, Sub() OpenForm(New NewGroup With {.Mainform = Me}, True))
        AddButton(flowCenterline, "New Smart Group", 2, Sub() OpenForm(New NewSmartGroup With {.Mainform = Me}, True))
        AddButton(flowCenterline, "New Vertical Group", 2, Sub() OpenForm(New NewVerticalGroup With {.Mainform = Me}, True))
        AddButton(flowCenterline, "Plat Group", 2, Sub() OpenForm(New frmPlatSheetSets With {.Mainform = Me}, True))
        AddButton(flowCenterline, "Sheets", 2, Sub() OpenForm(New frmSymbols, False))
        AddButton(flowCenterline, "PI Table", 2, AddressOf OpenPITable)

        AddButton(flowLayers, "Layers from DWG", 1, Sub() OpenForm(New frmLayersFromDWG With {.MainForm = Me}, False))
        AddButton(flowPlat, "Bearing Table Settings", 1, AddressOf OpenBearingTable)
        AddButton(flowPlat, "Movement Adjustment", 1, Sub() OpenForm(New frmPopUpMove, False))
        AddButton(flowPlat, "Attribute Matching", 1, AddressOf OpenAttributeMatching)
        ' The draw area editors are added just before Add Border, so they sit beside the button
        ' that reads them.
        flowPlat.Controls.AddRange({seDrawLen, seDrawHgt, seDrawX, seDrawY})
        AddButton(flowPlat, "Add Border", 1, AddressOf AddBorder)
        AddButton(flowPlat, "Delete Border", 1, AddressOf DeleteBorder)
        AddBorderEditors()
        AddButton(flowFeatures, "Add Feature Row", 2, AddressOf OpenAddFeature)
        AddButton(flowFeatures, "Wet Types", 1, Sub() OpenForm(New BSD_EnvironmentalTypeListForm With {.MainForm = Me}, False))
        AddButton(flowFeatures, "Legal Description", 1, Sub() OpenForm(New frmAddLegalDescription With {.MainForm = Me}, False))

        ' The crossing scans read the crossing layers (AllXLay) that readXLayers fills.
        AddJob("Scan Crossings 2D", Function()
                                         ' The crossing layer list is re-read before each crossing
                                         ' job, so layers changed since the last run are picked
                                         ' up.
                                         glbU.readXLayers()
                                         Return glbU.NEWScanX(AlignHandle)
                                     End Function)
        AddJob("Scan Crossings 3D", Function()
                                         glbU.readXLayers()
                                         Return glbU.NewScanX3D()
                                     End Function)
        AddJob("Update Crossings", Function()
                                       glbU.readXLayers()
                                       glbU.NewScanXUpdate()
                                       Return Nothing
                                   End Function)
        AddJob("Scan Points", Function() glbU.ScanPoints())
        AddJob("Scan Point Blocks", Function() glbU.NewScanPointBlocks())
        AddJob("Scan AEC Points", Function() glbU.ScanAECPoints())
        AddJob("Scan User Points", Function() glbU.ScanUserPoints())
        AddJob("Scan Linear Events", Function() glbU.ScanLinearEvents(cbMatCategory.Text))
        AddJob("Scan Ownership", Function() glbU.ScanOwnership())
        AddJob("Scan Environmental", Function() glbU.ScanEnvironmetal())
        ' The station jobs pass the current group id. It is 0 until a group is loaded, because
        ' SelectAlignment resets it on every centerline change.
        AddJob("Station Major", Function() glbU.StationAlignMajor(1, LabelScale, CInt(Skyline_Globals.GroupID)))
        AddJob("Station Minor", Function() glbU.StationAlignMinor(1, LabelScale, CInt(Skyline_Globals.GroupID)))
        AddJob("Station MP", Function() glbU.StationAlignMP(1, CInt(Skyline_Globals.GroupID), LabelScale))
        AddJob("Station Equations", Function()
                                        glbU.StationAlignEquation(LabelScale, CShort(GroupStaType))
                                        Return Nothing
                                    End Function)
        AddJob("Delete Station Labels", AddressOf DeleteStationLabels)
        AddJob("Draw Centerline 2D", Function() glbD.DrawAlign(True))
        AddJob("Draw Centerline 3D", Function() glbD.Draw3DAlign(True))
        AddJob("Draw Segments", Function() glbD.DrawSegAlign(True))
        AddJob("Draw Reverse 2D", Function() glbD.DrawAlign2DReverse(True))
        AddJob("Draw Reverse 3D", Function() glbD.DrawAlign3DReverse(True))
        AddJob("Redraw Centerline", AddressOf RedrawCenterline)
        AddJob("Parse Import Table", AddressOf ParseImportTable)
        ' SurveyFile opens a save dialog when its first argument is True and an open dialog
        ' otherwise, then hands the chosen path to the reader or writer.
        AddJob("Read Trimble File", Function() SurveyFile(False, Sub(f) Call New BSD_Survey().readTrimbleFile(f)))
        AddJob("Write Trimble File", Function() SurveyFile(True, Sub(f) Call New BSD_Survey().writeTrimbleFile(f)))
        AddJob("Read FXL File", Function() SurveyFile(False, Sub(f) Call New BSD_Survey().readFXLFile(f)))
        AddJob("Xref Model Files", AddressOf XrefModels)
        AddJob("Xref Model File", AddressOf XrefModelFile)
        AddJob("Depth of Cover", AddressOf DepthOfCover)
        AddJob("Property Lat/Long", Function() CalcPropLL("*"))
        AddJob("Point Lat/Long", Function() glbU.UpdatePointLL(CInt(alignID)))
        AddJob("Add Code", AddressOf AddCode)
        AddJob("Verify Code", Function() If(glbU.VerifyCode(tbCode.Text.Trim), "code exists", "code not found"))
        AddJob("Create Code Block", Function() glbU.CreateCodeBlock(tbCode.Text.Trim))
        AddJob("Read Codes and Symbols", Function() glbU.readCodes_Symbols())
        AddJob("Delete Symbols", Function() glbU.DeleteSymbols(appname & alignID))
        AddJob("Delete Templates", Function() glbU.DeleteTemplates(appname))
        ' AddRowPages registers the reload actions that LoadRows runs each time a project is
        ' selected.
        AddRowPages()
    End Sub

#Region "Members the other forms call"
    ''' <summary>
    ''' Runs after a successful check-out: shows the edition and unlocks the licence-level buttons.
    ''' </summary>
    Public Sub LicenseAction()
        ' The index is licenseType. A value outside 0 to 4 gives an empty edition name, so the
        ' title is then just "Skyline - ".
        Dim editions() As String = {"Standard", "Enterprise", "Integrity", "Integrity Enterprise", "Civil P & P"}
        ' licType is appended in parentheses only when it is not empty; for example, licenseType 1
        ' with licType "Trial" gives "Skyline - Enterprise (Trial)".
        Me.Text = "Skyline - " & If(licenseType >= 0 AndAlso licenseType < editions.Length, editions(licenseType), "") & If(String.IsNullOrEmpty(licType), "", " (" & licType & ")")
        btnNewCenterline.Text = If(licenseType = Skyline_Globals.licenseTypes.TELECOM, "New Centerline (Telecom)", "New Centerline")
        For Each b In levelButtons(0) : b.Enabled = True : Next
        ' The saved connection list is filled only once a licence is in place.
        LoadConnections()
        lblStatus.Text = "Choose a project."
    End Sub

    ''' <summary>
    ''' Reloads the project list from the seed and selects projId; 0 selects none.
    ''' </summary>
    Public Sub LoadingUP1(ByVal projId As Long)
        Dim row As DataRow = Nothing
        Try
            ' The DataSet is cleared first, so a reload does not add the projects again to the old
            ' rows.
            Projects.Clear()
            ' The project list is always read from SeedDB, never from a project's own database.
            Using da As New OleDbDataAdapter("SELECT ProjID, Name, Description, Units, ProjType, Path, Projection_No, Projection_Desc, Projection_Datum, Projection_Param, Projection_FileName FROM [Project] ORDER BY Name", SeedDB)
                da.Fill(Projects, "Project")
            End Using
            Prj = New BindingSource(Projects, "Project")
            row = FindRow(Projects.Tables("Project"), "ProjID", projId)
            ' With loading set, binding the lookup and setting its value do not run
            ' CboProj_EditValueChanged. The selection is applied once below, after Finally has
            ' cleared the flag.
            loading = True
            CboProj.Properties.DataSource = Prj
            CboProj.Properties.DisplayMember = "Name"
            CboProj.Properties.ValueMember = "ProjID"
            CboProj.EditValue = If(row Is Nothing, Nothing, row("ProjID"))
        Catch ex As Exception
            ' On failure the message goes to the status line and row stays Nothing, so
            ' ClearProject runs below.
            lblStatus.Text = "Projects: " & ex.Message
        Finally
            loading = False
        End Try
        ' This runs outside the Try, so the project state is set whether or not the load failed.
        If row Is Nothing Then ClearProject() Else SelectProject(row)
    End Sub

    ''' <summary>
    ''' Reloads the project's centerlines (glbUtils.GetAlignments) and selects aid.
    ''' </summary>
    Public Sub ProcessAlignments(ByVal aid As Long)
        ' The lookup binds to Al and the row is searched in Alignments, both read after
        ' GetAlignments has run.
        glbU.GetAlignments()
        Dim row As DataRow = FindRow(Alignments.Tables("Alignment"), "AID", aid)
        loading = True
        cboAlign.Properties.DataSource = Al
        cboAlign.Properties.DisplayMember = "Name"
        cboAlign.Properties.ValueMember = "AID"
        cboAlign.EditValue = If(row Is Nothing, Nothing, row("AID"))
        loading = False
        ' SelectAlignment also runs when no row matches, which resets the centerline state and
        ' disables the centerline buttons.
        SelectAlignment(row)
    End Sub

    ''' <summary>
    ''' Makes GroupID the current group; reload (or an unknown id) re-reads the group list first.
    ''' </summary>
    Public Sub LoadGroup(ByVal GroupID As Long, Optional ByVal reload As Boolean = False)
        ' The list is re-read when asked, or when GroupID is not in the current list. If it is
        ' still missing, row is Nothing and the lookup is cleared.
        If reload OrElse FindRow(dtGroups, "GroupID", GroupID) Is Nothing Then PopGroup(-1)
        Dim row As DataRow = FindRow(dtGroups, "GroupID", GroupID)
        loading = True
        cboGroup.EditValue = If(row Is Nothing, Nothing, row("GroupID"))
        loading = False
        If row IsNot Nothing Then
            ' The group globals change only for a listed group. If ReadGroup throws, the previous
            ' group's scale, direction and border values stay in place and the message is shown.
            Skyline_Globals.GroupID = GroupID
            Try
                Group = New BSD_Group().ReadGroup(GroupID)
                ' GroupOverlap is stored as 1 for True and 0 for False.
                GroupScale = Group.GroupScale : GroupDir = Group.GroupDir : GroupOverlap = If(Group.GroupOverlap, 1, 0)
                GroupStaType = Group.GroupStaType : GroupPerp = Group.GroupPerp : BorderID = Group.BorderID : GroupLeftRight = Group.LeftRight
            Catch ex As Exception
                lblStatus.Text = "Group: " & ex.Message
            End Try
        End If
        ' The group forms read other centerlines (New Vertical Group each chosen one): the chosen one is read back.
        glbU.readAlign(CInt(alignID))
        ' Showing the switchboard here undoes the Hide that OpenForm did for forms opened with
        ' hideMe.
        Show()
    End Sub

    ''' <summary>
    ''' Refills the group list of the current centerline and selects the row at index (-1: none).
    ''' </summary>
    Public Sub PopGroup(ByVal index As Integer)
        ' The list is ordered by name, so the index below counts groups in name order.
        dtGroups = Query("SELECT GroupID, Gr_Name, Gr_Description FROM [Group] WHERE AID = " & alignID & " ORDER BY Gr_Name")
        loading = True
        cboGroup.Properties.DataSource = dtGroups
        cboGroup.Properties.DisplayMember = "Gr_Name"
        cboGroup.Properties.ValueMember = "GroupID"
        ' An index outside the list selects nothing; for example, index 3 with two groups leaves
        ' the lookup empty.
        cboGroup.EditValue = If(index >= 0 AndAlso index < dtGroups.Rows.Count, dtGroups.Rows(index)("GroupID"), Nothing)
        loading = False
    End Sub

    ''' <summary>
    ''' Shows the active rows of the chosen feature table for the current centerline.
    ''' </summary>
    Public Sub PopulateViewFeatureTable()
        ' No row is found when no table is chosen, or before a project has filled dtFeatureTables;
        ' the grid is then emptied.
        Dim row As DataRow = FindRow(dtFeatureTables, "Code", cboFeatureTable.EditValue)
        If row Is Nothing OrElse alignID <= 0 Then
            grdFeatures.DataSource = Nothing
        Else
            ' The table name comes from the Code column, and only rows whose Active value is
            ' non-zero are shown.
            grdFeatures.DataSource = Query("SELECT * FROM [" & CStr(row("Code")) & "] WHERE AID = " & alignID & " AND Active <> 0")
        End If
    End Sub

    ''' <summary>
    ''' Keeps the chosen wet type when it is still in the reloaded list of project and shared types
    ''' (ProjID 0 or null); otherwise the choice is cleared.
    ''' </summary>
    Public Sub PopWetTypesEnv()
        Dim keep As Object = cboWetType.EditValue
        Dim dt As DataTable = Query("SELECT Wet_TypeID, Description FROM [Wet_Type] WHERE ProjID = " & ProjectID & " OR ProjID = 0 OR ProjID IS NULL ORDER BY Description")
        cboWetType.Properties.DataSource = dt
        cboWetType.Properties.DisplayMember = "Description"
        cboWetType.Properties.ValueMember = "Wet_TypeID"
        Dim row As DataRow = FindRow(dt, "Wet_TypeID", keep)
        cboWetType.EditValue = If(row Is Nothing, Nothing, row("Wet_TypeID"))
    End Sub

    ''' <summary>
    ''' Uses the same project-or-shared filter, then reloads the centerline layer picker.
    ''' </summary>
    Public Sub loadLayerGrids()
        grdLayers.DataSource = Query("SELECT LayerName, LayerDesc, LayerType, LayerLType, LayerColor FROM [Layer] WHERE ProjID = " & ProjectID & " OR ProjID = 0 OR ProjID IS NULL ORDER BY LayerName")
        lyrCenterline.LoadLayers()
    End Sub
#End Region

#Region "Selection"
    ' Once: Mono raises Load again when the switchboard shows after a modal showing (Edit Materials) has closed.
    Private Sub SkylineMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RemoveHandler MyBase.Load, AddressOf SkylineMain_Load
        Dim login As New LoginForm
        login.MainForm = Me
        login.StartPosition = FormStartPosition.CenterScreen
        ' The unlock happens when the login closes, not in Load.
        AddHandler login.FormClosed, AddressOf LoginClosed
        login.Show(Me)
    End Sub

    ' The offline sign-in only sets _isLicensed, so the switchboard unlocks itself here.
    Private Sub LoginClosed(sender As Object, e As FormClosedEventArgs)
        ' The CboProj.Enabled check makes the unlock run once: if the project lookup is already
        ' enabled, nothing is repeated.
        If _isLicensed AndAlso Not CboProj.Enabled Then
            LicenseAction()
            CboProj.Enabled = True
            ' 0 fills the project list with no project chosen.
            LoadingUP1(0)
        End If
    End Sub

    Private Sub CboProj_EditValueChanged(sender As Object, e As EventArgs) Handles CboProj.EditValueChanged
        If loading Then Return
        Dim row As DataRow = FindRow(Projects.Tables("Project"), "ProjID", CboProj.EditValue)
        If row Is Nothing Then ClearProject() Else SelectProject(row)
    End Sub

    Private Sub cboAlign_EditValueChanged(sender As Object, e As EventArgs) Handles cboAlign.EditValueChanged
        If loading Then Return
        SelectAlignment(FindRow(Alignments.Tables("Alignment"), "AID", cboAlign.EditValue))
    End Sub

    Private Sub cboGroup_EditValueChanged(sender As Object, e As EventArgs) Handles cboGroup.EditValueChanged
        ' A cleared group lookup does not reset the current group.
        If loading OrElse cboGroup.EditValue Is Nothing OrElse IsDBNull(cboGroup.EditValue) Then Return
        LoadGroup(CLng(cboGroup.EditValue))
    End Sub

    Private Sub cboFeatureTable_EditValueChanged(sender As Object, e As EventArgs) Handles cboFeatureTable.EditValueChanged
        PopulateViewFeatureTable()
    End Sub

    ''' <summary>
    ''' The order matters here: the project globals and DwgDB are set first, then the shared
    ''' connection is closed, so that Query, LoadRows and later opens all use the new project
    ''' database.
    ''' </summary>
    Private Sub SelectProject(row As DataRow)
        ProjectID = CLng(row("ProjID"))
        ProjDesc = Txt(row("Description"))
        ProjUnits = CInt(Num(row("Units")))
        ' A null or non-numeric ProjType counts as 1; Units, in the same case, counts as 0.
        ProjType = CInt(Num(row("ProjType"), 1))
        ProjPath = Txt(row("Path"))
        ProjectionNo = CInt(Num(row("Projection_No")))
        ProjectionDesc = Txt(row("Projection_Desc"))
        ProjectionDatum = Txt(row("Projection_Datum"))
        ProjectionParam = Txt(row("Projection_Param"))
        ProjectionFileName = Txt(row("Projection_FileName"))
        DwgDB = ProjectDatabase(Txt(row("Name"))) : AlignDB = DwgDB
        ' Callers reopen globalDbs only when it is closed, so closing it here makes the next open
        ' use the new DwgDB.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        bHasProject = True
        Dim styles As DataTable = Query("SELECT TSYMID, Name FROM [TSYMTable] WHERE [Class] = 0 OR [Class] IS NULL ORDER BY Name")
        LoadRows()
        cbMetesBounds.Properties.DataSource = styles
        cbMetesBounds.Properties.DisplayMember = "Name"
        cbMetesBounds.Properties.ValueMember = "TSYMID"
        cboBorder.Properties.DataSource = Query("SELECT BID, BorderName FROM [Border] WHERE ProjID = " & ProjectID & " OR ProjID = 0 OR ProjID IS NULL ORDER BY BorderName")
        cboBorder.Properties.DisplayMember = "BorderName"
        cboBorder.Properties.ValueMember = "BID"
        dtFeatureTables = Query("SELECT Code, Category, EntityType FROM [Code] WHERE EntityType = 'FT_Line' OR EntityType = 'FT_Point' ORDER BY Code")
        cboFeatureTable.Properties.DataSource = dtFeatureTables
        cboFeatureTable.Properties.DisplayMember = "Code"
        cboFeatureTable.Properties.ValueMember = "Code"
        cbMatCategory.Properties.Items.Clear()
        For Each r As DataRow In Query("SELECT DISTINCT MatCategory FROM [MatDesc] WHERE MatCategory IS NOT NULL").Rows
            cbMatCategory.Properties.Items.Add(r(0))
        Next
        loadLayerGrids()
        PopWetTypesEnv()
        ' Level 1 is enabled before ProcessAlignments(0), which leaves level 2 disabled because no
        ' centerline is chosen.
        For Each b In levelButtons(1) : b.Enabled = True : Next
        ProcessAlignments(0)
        lblStatus.Text = "Project " & Txt(row("Name")) & If(ProjDesc = "", "", " - " & ProjDesc)
    End Sub

    ''' <summary>
    ''' Returns to the seed database, disables project and centerline buttons, and clears the
    ''' centerline and group state through SelectAlignment.
    ''' </summary>
    Private Sub ClearProject()
        ProjectID = 0 : ProjDesc = "" : ProjPath = "" : bHasProject = False
        DwgDB = SeedDB : AlignDB = DwgDB
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        cboAlign.Properties.DataSource = Nothing
        For Each b In levelButtons(1) : b.Enabled = False : Next
        SelectAlignment(Nothing)
    End Sub

    ' File projects live in <Path>\<Name><SeedExt> (NewProject copies the seed there); otherwise
    ' the project's rows sit in the seed database itself.
    Private Function ProjectDatabase(name As String) As String
        ' The path is built only for non-SQL Server connections with a project path, and is used
        ' only when the file exists. For example, ProjPath "Jobs", name "A" and SeedExt ".accdb"
        ' give "Jobs\A.accdb".
        If ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer AndAlso ProjPath <> "" Then
            Dim file As String = If(ProjPath.EndsWith("\"), ProjPath, ProjPath & "\") & name & SeedExt
            If IO.File.Exists(file) Then Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & file & ";Persist Security Info=False;"
        End If
        Return SeedDB
    End Function

    Private Sub SelectAlignment(row As DataRow)
        ' Every centerline change, including to none, drops the current group.
        Skyline_Globals.GroupID = 0
        If row Is Nothing Then
            ' Only these four values are reset; the other centerline globals keep their previous
            ' values.
            alignID = 0 : align = "None" : AlignDesc = "" : AlignHandle = ""
        Else
            alignID = CLng(row("AID"))
            align = Txt(row("Name"))
            AlignDesc = Txt(row("Description"))
            AlignBegSta = Num(row("Beg_Station"))
            AlignBegMP = Num(row("Beg_MP"))
            AlignHandle = Txt(row("Handle"))
            ' An empty EType is taken as AcDb2dPolyline.
            AlignEType = If(Txt(row("EType")) = "", "AcDb2dPolyline", Txt(row("EType")))
            AlignMatKey = CInt(Num(row("MatKey")))
            AlignHlength = Num(row("Length"))
            AlignSlength = Num(row("SlopeLength"))
            MastDWG = Txt(row("MastDWG"))
            glbU.readAlign(CInt(alignID))
        End If
        ' With alignID 0 this asks for surfaces with AID 0.
        Dim surfaces As DataTable = Query("SELECT SID, Name FROM [Surface] WHERE AID = " & alignID)
        For Each cb As LookUpEdit In {cboTopSurface, cboNGSurface}
            cb.Properties.DataSource = surfaces
            cb.Properties.DisplayMember = "Name"
            cb.Properties.ValueMember = "SID"
        Next
        ' The group list is re-read for the new alignID, with none selected.
        PopGroup(-1)
        PopulateViewFeatureTable()
        For Each b In levelButtons(2) : b.Enabled = alignID > 0 : Next
    End Sub
#End Region

#Region "Forms"
    ' Forms that call MainForm.show (or LoadGroup/ProcessAlignments) on close hide the switchboard.
    Private Sub OpenForm(frm As Form, hideMe As Boolean)
        frm.StartPosition = FormStartPosition.CenterScreen
        ' A hidden switchboard returns only when the opened form shows it again. Forms shown with
        ' Me as owner stay above the visible switchboard.
        If hideMe Then
            Hide()
            frm.Show()
        Else
            frm.Show(Me)
        End If
    End Sub

    Private Sub NewCenterline()
        ' Telecom licences open a separate centerline form.
        If licenseType = Skyline_Globals.licenseTypes.TELECOM Then
            OpenForm(New NewCenterlineTelecom With {.MainForm = Me}, True)
        Else
            OpenForm(New NewAlignment With {.MainForm = Me}, True)
        End If
    End Sub

    Private Sub OpenPITable()
        Dim frm As New PI_table_Form With {.ProjectID = ProjectID, .AlignID = alignID, .ConnectionString = DwgDB}
        ' The PI table opens as an MDI child of the switchboard, not through OpenForm.
        frm.MdiParent = Me
        frm.Show()
    End Sub

    ' The title block's attributes are those of the chosen border's block in the drawing; the table sources are the
    ' project tables that carry an entity Handle.
    Private Sub OpenAttributeMatching()
        ' The block searched for is named by the border's display text, the BorderName chosen in
        ' cboBorder.
        AcadUtil.GetAttributesFromExistingBlock(cboBorder.Text)
        Call New clsDataBaseDefaultsUpdate().ResetAttributes() ' the saved matches
        Globals.AttributeTags = New ObjectModel.ObservableCollection(Of Globals.taginfo)(Globals.DwgAttributes.Select(Function(a) New Globals.taginfo With {.tagname = a.Name, .isIncluded = a.IsUsed, .fieldsource = a.FieldSource}))
        Globals.ProjectConnectionString = DwgDB
        Using cn As New OleDbConnection(DwgDB)
            cn.Open()
            ' The search matches the column name Handle ignoring case. Each table is listed once,
            ' in alphabetical order.
            Globals.tableListwithhandle = cn.GetSchema("Columns").Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(CStr(r("COLUMN_NAME")), "Handle", StringComparison.OrdinalIgnoreCase)).Select(Function(r) CStr(r("TABLE_NAME"))).Distinct().OrderBy(Function(t) t).ToList()
        End Using
        OpenForm(New frmAttributeMatching, False)
    End Sub

    Private Sub OpenBearingTable()
        Dim frm As New frmBearingTableOptions
        frm.Parent = Me
        ' EditValue is the BID, because BID is the ValueMember, and is passed on as text.
        frm.bordername = CStr(cboBorder.EditValue) ' cmdsetbtloc reads the border by its BID
        OpenForm(frm, False)
    End Sub

    Private Sub OpenAddFeature()
        Dim row As DataRow = FindRow(dtFeatureTables, "Code", cboFeatureTable.EditValue)
        If row Is Nothing Then
            lblStatus.Text = "Choose a feature table."
            Return
        End If
        Dim frm As New AddPointFeature
        frm.Mainform = Me
        frm.strTableName = CStr(row("Code"))
        frm.strCategory = Txt(row("Category"))
        ' FT_Line becomes a line event; any other entity type becomes a point event.
        frm.strFTType = If(Txt(row("EntityType")) = "FT_Line", "FT LINE EVENT", "FT POINT EVENT")
        frm.Overlap = ceOverlap.Checked
        OpenForm(frm, False)
    End Sub

    Private Sub LoadConnections()
        Try
            ' If reading the saved connections fails, the lookup is left empty.
            Sd = New BindingSource(New BSD_ConStr().GetConnections(), "Seeds")
            cboConnections.Properties.DataSource = Sd
            cboConnections.Properties.DisplayMember = "Name"
            cboConnections.Properties.ValueMember = "Constr"
        Catch ex As Exception
            cboConnections.Properties.DataSource = Nothing
        End Try
    End Sub

    ' A chosen saved connection becomes the working database as the start (classMain.InitSkyline) takes the
    ' default one: SQL Server strings name a Database, Access strings a file (DBQ or Data Source).
    Private Sub cboConnections_EditValueChanged(sender As Object, e As EventArgs) Handles cboConnections.EditValueChanged
        ' The value is the ValueMember Constr, the full connection string.
        Dim conStr As String = Txt(cboConnections.EditValue)
        If conStr = "" Then Return
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        ' A connection string that names a database is treated as SQL Server; anything else is
        ' read as an Access file.
        If Bsd_Utilities.GetDataBaseName(conStr) <> "" Then
            ConnectionType = BSD_DataTypes.ConnectionType.SQLServer
            SeedExt = "SQL"
            Project = ""
        Else
            Dim cs As New Common.DbConnectionStringBuilder(True) With {.ConnectionString = conStr}
            ' DBQ is preferred over Data Source. For example, Data Source "X\db.accdb" gives
            ' DbaseDir "X\", DbaseFile "db.accdb" and SeedExt ".accdb".
            Dim file As String = CStr(If(cs.ContainsKey("DBQ"), cs("DBQ"), cs("Data Source")))
            ConnectionType = BSD_DataTypes.ConnectionType.MSAccess
            DbaseDir = IO.Path.GetDirectoryName(file) & "\"
            DbaseFile = IO.Path.GetFileName(file)
            SeedPath = DbaseDir : SeedFile = DbaseFile : SeedExt = IO.Path.GetExtension(file)
            Project = DbaseDir & DbaseFile
        End If
        ' The seed, centerline and drawing databases all point to the chosen connection until a
        ' project replaces DwgDB and AlignDB.
        AlignDB = conStr : DwgDB = conStr : SeedDB = conStr
        ' The version check runs against the new seed before the project list is reloaded from it.
        DbUpdates.CheckVersion(globalDbs, SeedDB, CheckedVersion, "dbo")
        If DbUpdates.PorFstatus = False Then MsgBox("the database is " & SeedDB, MsgBoxStyle.Information, "DbUpdates")
        LoadingUP1(0)
    End Sub

    Private Sub SaveConnection(asDefault As Boolean)
        Dim cs As New BSD_ConStr
        Dim conStr As String = cs.BuildSQLConStr(tbServer.Text, tbDatabase.Text, tbPassword.Text, tbUser.Text, ceWinAuth.Checked)
        ' asDefault picks which of the two save calls runs; both take the name typed in tbConName.
        Dim saved As Boolean = If(asDefault, cs.SaveDefaultConnectionToReg(conStr, tbConName.Text), cs.SaveConnectionToReg(conStr, tbConName.Text))
        lblStatus.Text = If(saved, "Connection saved.", "Connection not saved.")
        ' The list is reloaded so a newly saved connection can be chosen at once.
        LoadConnections()
    End Sub

    Private Sub SaveAccessConnection()
        ' A cancelled dialog returns "", so nothing is saved.
        Dim file As String = PickFile(False, "Access files|*.mdb;*.accdb|All files|*.*")
        If file = "" Then Return
        tbDatabase.Text = file
        Dim cs As New BSD_ConStr
        lblStatus.Text = If(cs.SaveConnectionToReg(cs.BuildAccessConStr(file), tbConName.Text), "Connection saved.", "Connection not saved.")
        LoadConnections()
    End Sub

    ' Border editor picks: the value goes to the control and to the chosen Border row.
    Private Sub bdrAtt_ButtonClicked(sender As Object, e As EventArgs) Handles bdrAtt.ButtonClicked
        ' The sender is cast because this handler serves bdrAtt and every attribute editor that
        ' AddBorderEditors creates.
        Dim att = CType(sender, BorderAtts_Ctrl)
        Dim ent As Entity = BSD_Acad_Utilities.GetEntity(att.SelectionPrompt)
        ' A pick that is not an attribute definition changes nothing and saves nothing.
        If TypeOf ent Is AttributeDefinition Then
            att.Text = CType(ent, AttributeDefinition).Tag
            SaveBorderField(att.Att_FieldName, att.Text)
        End If
    End Sub

    Private Sub bdrBand_ButtonClicked(sender As Object, e As EventArgs) Handles bdrBand.ButtonClicked
        Dim band = CType(sender, BorderBand_Ctrl)
        Dim p1 As Point3d = AcadUtil.GetPointFromUser(band.SelectionPrompt & " (bottom)")
        Dim p2 As Point3d = AcadUtil.GetPointFromUser(band.SelectionPrompt & " (top)")
        ' The two picks may come in either order; for example, Y values 5 and 2 give Band_Y 2 and
        ' Band_Height 3.
        band.Band_Y = Math.Min(p1.Y, p2.Y)
        band.Band_Height = Math.Abs(p2.Y - p1.Y)
        SaveBorderField(band.Band_FieldName_Y, band.Band_Y)
        SaveBorderField(band.Band_FieldName_Height, band.Band_Height)
    End Sub

    Private Sub bdrTable_ButtonClicked(sender As Object, e As EventArgs) Handles bdrTable.ButtonClicked
        Dim table = CType(sender, BorderTable_Ctrl)
        Dim p1 As Point3d = AcadUtil.GetPointFromUser(table.SelectionPrompt & " (insertion point)")
        Dim p2 As Point3d = AcadUtil.GetPointFromUser(table.SelectionPrompt & " (row height)")
        table.Table_X = p1.X
        table.Table_Y = p1.Y
        ' Only the Y difference of the second pick is used, as the row height; its X is ignored.
        table.Table_Height = Math.Abs(p2.Y - p1.Y)
        SaveBorderField(table.Table_FieldName_X, table.Table_X)
        SaveBorderField(table.Table_FieldName_Y, table.Table_Y)
        SaveBorderField(table.Table_FieldName_H, table.Table_Height)
    End Sub

    ' The other column groups the drawing code reads (BSD_Borders_cls): title-block tags, bands (Y, height), tables
    ' (X, Y, row height), and point pairs for the north arrow (X, Y) and the key plan (X, Y, length, height).
    Private ReadOnly bdrEditors As New List(Of Control)

    ''' <summary>
    ''' The first three entries are designer controls. Skip(3) adds only the created editors to
    ''' flowPlat. The list order is the order in which cboBorder fills them.
    ''' </summary>
    Private Sub AddBorderEditors()
        bdrEditors.AddRange({bdrAtt, bdrBand, bdrTable})
        For Each t In {"FromSta", "ToSta", "MPStart", "MPend", "Rev", "FileTag", "UpdateTag", "Title1", "Title2", "Drawn", "Checked", "AFE", "HScale", "VScale", "DRDate", "CHDate", "Proj",
                       "OWNTAG1", "OWNTAG2", "OWNTAG3", "OWNTAG4", "OWNTAG5", "OWNTAG6", "OWNTAG7", "OWNTAG8", "OWNTAG9"}
            ' The tag is also the Border column name that the editor reads and saves.
            Dim att As New BorderAtts_Ctrl With {.Name = "bdr" & t, .AttLabel = t, .Att_FieldName = t, .SelectionPrompt = "Select the " & t & " attribute"}
            AddHandler att.ButtonClicked, AddressOf bdrAtt_ButtonClicked
            bdrEditors.Add(att)
        Next
        ' Each entry splits into caption, Y column and height column; for example,
        ' "PI,PIBandY,PIBandHeight".
        For Each b In {"Station,YDistStaBnd,HeightStaBnd", "PI,PIBandY,PIBandHeight", "Material,YDistMatBnd,HeightMatBand", "Deflection,YDistDefBnd,HeightDefBnd",
                       "Weld,YDistWeldBnd,HeightWeldBnd", "Environmental,YEnv,HeightEnv", "Location,YLoc,HeightLoc", "Pipe,YPipe,HeightPipe", "Profile,YDistProfBnd,HeightProfBnd",
                       "Profile station,YDistProfStaBnd,HeightProfStaBnd", "Top of pipe,YDistProfTOPBnd,HeightProfTOPBnd", "Natural ground,YDistProfNGBnd,HeightProfNGBnd",
                       "Depth of cover,YDistProfDCBnd,HeightProfDCBnd"}.Select(Function(x) x.Split(","c))
            Dim band As New BorderBand_Ctrl With {.Name = "bdr" & b(1), .BandName = b(0) & " band", .Band_FieldName_Y = b(1), .Band_FieldName_Height = b(2), .SelectionPrompt = "Pick the band"}
            AddHandler band.ButtonClicked, AddressOf bdrBand_ButtonClicked
            bdrEditors.Add(band)
        Next
        ' Each entry splits into table name, X column, Y column and height column.
        For Each t In {"BD,BDTableXDis,BDTableYDis,BDTableHt", "BOM,BOMTableXDis,BOMTableYDis,BOMTableHt", "Ownership,OWNTableXDis,OWNTableYDis,OWNTableHt",
                       "Weld,WeldTableXDis,WeldTableYDis,WeldTableHt", "Legend,LegendX,LegendY,LegendH"}.Select(Function(x) x.Split(","c))
            Dim table As New BorderTable_Ctrl With {.Name = "bdr" & t(1), .Title = t(0) & " table", .TableName = t(0), .Table_FieldName_X = t(1), .Table_FieldName_Y = t(2), .Table_FieldName_H = t(3), .SelectionPrompt = "Pick the table"}
            AddHandler table.ButtonClicked, AddressOf bdrTable_ButtonClicked
            bdrEditors.Add(table)
        Next
        flowPlat.Controls.AddRange(bdrEditors.Skip(3).ToArray())
        AddPointPair("Pick North Arrow", {"NAXDis", "NAYDis"})
        AddPointPair("Pick Key Plan", {"XDistKeyPlan", "YDistKeyPlan", "LenKeyPlan", "HgtKeyPlan"})
    End Sub

    ' One point gives X and Y; two corners give X, Y, length and height.
    Private Sub AddPointPair(caption As String, fields() As String)
        ' Each editor's Tag holds its Border column, which cboBorder_EditValueChanged uses to fill
        ' it.
        Dim eds = fields.Select(Function(f) New SpinEdit With {.Name = "bdr" & f, .ToolTip = f, .Tag = f}).ToArray()
        bdrEditors.AddRange(eds)
        flowPlat.Controls.AddRange(eds)
        AddButton(flowPlat, caption, 1, Sub()
                                            Dim p1 As Point3d = AcadUtil.GetPointFromUser(caption)
                                            ' With two fields one pick is enough and p2 equals p1.
                                            ' With four, the two corners give X, Y, length and
                                            ' height. For example, corners (10,20) and (4,30) give
                                            ' 4, 20, 6 and 10.
                                            Dim p2 As Point3d = If(eds.Length > 2, AcadUtil.GetPointFromUser(caption & " (opposite corner)"), p1)
                                            Dim vals() As Double = {Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y)}
                                            For i = 0 To eds.Length - 1
                                                eds(i).Value = CDec(vals(i))
                                                SaveBorderField(fields(i), vals(i))
                                            Next
                                        End Sub)
    End Sub

    ' The chosen border's values in its editors.
    Private Sub cboBorder_EditValueChanged(sender As Object, e As EventArgs) Handles cboBorder.EditValueChanged
        ' Num turns no choice into 0, so the query usually returns no rows, and every editor is
        ' then filled from DBNull.
        Dim dt As DataTable = Query("SELECT * FROM [Border] WHERE BID = ?", Num(cboBorder.EditValue))
        ' When no row is found, each field reads as DBNull, which Txt turns into "" and Num into
        ' 0.
        Dim v = Function(f As String) If(dt.Rows.Count = 0, DBNull.Value, dt.Rows(0)(f))
        For Each c In bdrEditors
            If TypeOf c Is BorderAtts_Ctrl Then
                c.Text = Txt(v(CType(c, BorderAtts_Ctrl).Att_FieldName))
            ElseIf TypeOf c Is BorderBand_Ctrl Then
                Dim band = CType(c, BorderBand_Ctrl)
                band.Band_Y = Num(v(band.Band_FieldName_Y)) : band.Band_Height = Num(v(band.Band_FieldName_Height))
            ElseIf TypeOf c Is BorderTable_Ctrl Then
                Dim table = CType(c, BorderTable_Ctrl)
                table.Table_X = Num(v(table.Table_FieldName_X)) : table.Table_Y = Num(v(table.Table_FieldName_Y)) : table.Table_Height = Num(v(table.Table_FieldName_H))
            Else
                ' Any other editor is a point-pair SpinEdit whose column name is in Tag.
                CType(c, SpinEdit).Value = CDec(Num(v(CStr(c.Tag))))
            End If
        Next
    End Sub

    Private Sub SaveBorderField(field As String, value As Object)
        ' With no border chosen the control still shows the picked value, but nothing is written.
        If cboBorder.EditValue Is Nothing OrElse IsDBNull(cboBorder.EditValue) Then Return
        ' The column name is placed in brackets; the value and the BID go in as positional
        ' parameters, in that order.
        Execute("UPDATE [Border] SET [" & field & "] = ? WHERE BID = ?", value, cboBorder.EditValue)
    End Sub

    ' A border of the project, named after its title-block template drawing: the border code finds the template as
    ' Path & BorderName & ".dwg" and inserts it as the block BorderName. The group and sheet code read the draw area;
    ' the insertion point, station band and key plan start at 0 (the pickers above set the bands) on layer BORDER.
    Private Sub AddBorder()
        Dim file As String = PickFile(False, "Drawings|*.dwg")
        If file = "" Then Return
        ' The seven placeholders take BorderName, Path, ProjID and the four draw area values, in
        ' order. For example, "Borders\B1.dwg" gives BorderName "B1" and Path "Borders\" with its
        ' trailing separator.
        Execute("INSERT INTO [Border] (BorderName, Path, ProjID, LenDrawArea, HgtDrawArea, XDistDrawArea, YDistDrawArea, Layer, InsertX, InsertY, " &
                "HeightStaBnd, YDistStaBnd, XDistKeyPlan, YDistKeyPlan, LenKeyPlan, HgtKeyPlan) VALUES (?, ?, ?, ?, ?, ?, ?, 'BORDER', 0, 0, 0, 0, 0, 0, 0, 0)",
                IO.Path.GetFileNameWithoutExtension(file), IO.Path.GetDirectoryName(file) & IO.Path.DirectorySeparatorChar, ProjectID,
                seDrawLen.Value, seDrawHgt.Value, seDrawX.Value, seDrawY.Value)
        ' The highest BID is taken as the new border, so it is selected after the list reloads.
        LoadBorders(Query("SELECT MAX(BID) FROM [Border]").Rows(0)(0))
    End Sub

    Private Sub DeleteBorder()
        If cboBorder.EditValue Is Nothing OrElse IsDBNull(cboBorder.EditValue) Then Return
        Execute("DELETE FROM [Border] WHERE BID = ?", cboBorder.EditValue)
        ' After a delete the list reloads with no border chosen.
        LoadBorders(Nothing)
    End Sub

    Private Sub LoadBorders(bid As Object)
        ' Uses the same filter as SelectProject: project borders plus shared ones with ProjID 0 or
        ' null.
        cboBorder.Properties.DataSource = Query("SELECT BID, BorderName FROM [Border] WHERE ProjID = ? OR ProjID = 0 OR ProjID IS NULL ORDER BY BorderName", ProjectID)
        cboBorder.EditValue = bid
    End Sub
#End Region

#Region "Materials and text styles"
    ' The materials page (MatDesc) and the text styles page (TSYMTable): a grid over the project's rows, an editor for
    ' each column the program reads, and Add, Change and Delete. An editor for "A,B" writes both columns: the text
    ' style's Fontacad, Heightacad and Widthacad are read before Font, Height and Width.
    Private pgMaterials As DevExpress.XtraBars.Navigation.NavigationPage
    ''' <summary>
    ''' Holds the grid and category reloads. LoadRows runs them in the order they were added.
    ''' </summary>
    Private ReadOnly rowLoads As New List(Of Action)

    Private Sub AddRowPages()
        pgMaterials = New DevExpress.XtraBars.Navigation.NavigationPage With {.Caption = "Materials", .Name = "pgMaterials"}
        navProject.Pages.Add(pgMaterials)
        Dim grdMaterials As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill, .Name = "grdMaterials", .MainView = New DevExpress.XtraGrid.Views.Grid.GridView}
        pgMaterials.Controls.Add(grdMaterials)
        Dim category As New LookUpEdit
        category.Properties.NullText = "MatCategory"
        category.Properties.DisplayMember = "MatCategory"
        category.Properties.ValueMember = "MatCategory"
        ' The category list is reloaded with each project, together with the grids.
        rowLoads.Add(Sub() category.Properties.DataSource = Query("SELECT MatCategory FROM [MatCategory] ORDER BY MatCategory"))
        AddRowEditor(pgMaterials, grdMaterials, "Material", "MatDesc", "MatKey", {"MatDesc", "MatCategory", "MatNum", "MatType", "MatUOM", "MatCost"},
                     {New TextEdit, category, New TextEdit, New TextEdit, New TextEdit, New SpinEdit}, Nothing)

        Dim just As New ComboBoxEdit, style As New ComboBoxEdit
        just.Properties.Items.AddRange(New Object() {"Left", "Center", "Right", "TopLeft", "TopCenter", "TopRight", "MiddleLeft", "MiddleCenter", "MiddleRight", "BottomLeft", "BottomCenter", "BottomRight"})
        style.Properties.Items.AddRange(New Object() {"DESC", "STATION", "STATION   DESC", "STATION / DESC", "DESC   STATION", "DESC / STATION", "MILEPOST", "KILOMETER"})
        ' After each save the metes and bounds style list is re-read with the same query that
        ' SelectProject uses.
        AddRowEditor(navTextStyles, grdTextStyles, "Text Style", "TSYMTable", "TSYMID", {"Name", "Font,Fontacad", "Height,Heightacad", "Width,Widthacad", "Angle", "Oblique", "Color", "Layer", "Justification", "Style", "Class"},
                     {New TextEdit, New TextEdit, New SpinEdit, New SpinEdit, New SpinEdit, New SpinEdit, New TextEdit, New TextEdit, just, style, New SpinEdit},
                     Sub() cbMetesBounds.Properties.DataSource = Query("SELECT TSYMID, Name FROM [TSYMTable] WHERE [Class] = 0 OR [Class] IS NULL ORDER BY Name"))
    End Sub

    ' Under the grid: editors(i) for columns(i), and the three buttons; a row focused in the grid fills the editors.
    Private Sub AddRowEditor(page As Control, grid As DevExpress.XtraGrid.GridControl, what As String, table As String, key As String, columns() As String, editors() As BaseEdit, saved As Action)
        Dim view = CType(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 120}
        page.Controls.Add(flow)
        ' The first column of each entry names the editor and its grid column; for example,
        ' "Font,Fontacad" gives "Font".
        Dim firsts() As String = columns.Select(Function(c) c.Split(","c)(0)).ToArray()
        For i = 0 To editors.Length - 1
            editors(i).Name = "ed" & firsts(i)
            editors(i).ToolTip = firsts(i)
            editors(i).Size = New System.Drawing.Size(130, 20)
            flow.Controls.Add(editors(i))
        Next
        ' All columns flattened: the 11 text-style entries give 14 columns.
        Dim cols() As String = columns.SelectMany(Function(c) c.Split(","c)).ToArray()
        ' Each editor's value is repeated once for each of its columns, so the list lines up with
        ' cols; empty text becomes DBNull. For example, a Height of 2.5 fills Height and
        ' Heightacad.
        Dim values = Function() editors.SelectMany(Function(ed, i) columns(i).Split(","c).Select(Function(c) If(Txt(ed.EditValue) = "", DBNull.Value, ed.EditValue))).ToList()
        Dim keyValue = Function() If(view.GetFocusedDataRow() Is Nothing, DBNull.Value, view.GetFocusedDataRow()(key))
        ' The grid shows the key and the first columns only, using the same project-or-shared
        ' filter.
        Dim reload As Action = Sub() grid.DataSource = Query("SELECT [" & key & "], [" & String.Join("], [", firsts) & "] FROM [" & table & "] WHERE ProjID = ? OR ProjID = 0 OR ProjID IS NULL ORDER BY [" & firsts(0) & "]", ProjectID)
        rowLoads.Add(reload)
        ' A newly focused row fills each editor from its first column, and no row clears them.
        AddHandler view.FocusedRowChanged, Sub()
                                               Dim r As DataRow = view.GetFocusedDataRow()
                                               For i = 0 To editors.Length - 1
                                                   editors(i).EditValue = If(r Is Nothing, Nothing, r(firsts(i)))
                                               Next
                                           End Sub
        ' A failed statement shows its message and skips the reload and the callback.
        Dim save = Sub(done As String, sql As String, args As List(Of Object))
                       Try
                           Execute(sql, args.ToArray())
                           reload()
                           If saved IsNot Nothing Then saved()
                           lblStatus.Text = what & " " & done & "."
                       Catch ex As Exception
                           lblStatus.Text = what & ": " & ex.Message
                       End Try
                   End Sub
        ' ProjID is appended as the last column and the last parameter.
        AddButton(flow, "Add " & what, 1, Sub() save("added", "INSERT INTO [" & table & "] ([" & String.Join("], [", cols) & "], [ProjID]) VALUES (" & String.Join(", ", cols.Select(Function(c) "?")) & ", ?)", values().Concat(New Object() {ProjectID}).ToList()))
        ' The parameters are the column values followed by the focused row's key.
        AddButton(flow, "Change " & what, 1, Sub() save("changed", "UPDATE [" & table & "] SET [" & String.Join("] = ?, [", cols) & "] = ? WHERE [" & key & "] = ?", values().Concat(New Object() {keyValue()}).ToList()))
        AddButton(flow, "Delete " & what, 1, Sub() save("deleted", "DELETE FROM [" & table & "] WHERE [" & key & "] = ?", New List(Of Object) From {keyValue()}))
    End Sub

    Private Sub LoadRows()
        For Each reload In rowLoads : reload() : Next
    End Sub

    ' New Centerline's "Edit Materials" shows the switchboard modally with bNewAlignment set: it opens on the materials page.
    Private Sub SkylineMain_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Acts only when the switchboard becomes visible with the flag set, and clears the flag so
        ' this happens once.
        If Not Visible OrElse Not bNewAlignment Then Return
        bNewAlignment = False
        navMain.SelectedPage = pgSetup
        navProject.SelectedPage = pgMaterials
    End Sub
#End Region

#Region "Drawing jobs"
    Private ReadOnly Property LabelScale As Double
        Get
            Return CDbl(seScale.Value)
        End Get
    End Property

    Private Function DeleteStationLabels() As Object
        Dim n As Integer = 0
        ' Labels are deleted under each of the four application names, and the total count goes to
        ' the status line.
        For Each app As String In {"ALIGNDB_STA022202", "ALIGNDB_STAMIN022202", "ALIGNDB_STAMP022202", "ALIGNDB_STAEQ102615"}
            n += glbU.DeleteStationLabels(app)
        Next
        Return n
    End Function

    Private Function RedrawCenterline() As Object
        ' plinepts is refreshed from alignPTs before the redraw.
        plinepts = bsd_util.ConvertAll(alignPTs)
        ' The new entity's handle is shown in the status line.
        Return New BSD_Alignment_Utilities().RedrawAlignment(alignPTs, alignBulg, lyrCenterline.Text).Handle
    End Function

    Private Function ParseImportTable() As Object
        ' The shared connection is opened here if it is closed, before the import parse runs.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        Return New TORRAVIO_Imports().Parse_Import_Table(Me)
    End Function

    Private Function SurveyFile(save As Boolean, job As Action(Of Object)) As Object
        Dim file As String = PickFile(save, "Survey files|*.txt;*.fxl;*.xml|All files|*.*")
        ' "cancelled" is shown in the status line and the job is not run.
        If file = "" Then Return "cancelled"
        job(file)
        Return file
    End Function

    Private Function XrefModels() As Object
        Using dlg As New OpenFileDialog With {.Multiselect = True, .Filter = "Drawings|*.dwg"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return "cancelled"
            Dim files As New Collection
            For Each f As String In dlg.FileNames : files.Add(f) : Next
            ' ThisDrawing is set from the active document before the xref call reads its FullName.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            glbU.xrefmodel(files, ThisDrawing.FullName, False, ThisDrawing)
            Return files.Count
        End Using
    End Function

    Private Function XrefModelFile() As Object
        Dim file As String = PickFile(False, "Drawings|*.dwg")
        If file = "" Then Return "cancelled"
        Return glbD.xrefmodelfile(file, IO.Path.GetFileNameWithoutExtension(file), Point3d.Origin, False)
    End Function

    Private Function DepthOfCover() As Object
        ' Both surfaces must be chosen; otherwise the message goes to the status line.
        If cboTopSurface.EditValue Is Nothing OrElse cboNGSurface.EditValue Is Nothing Then Return "choose both surfaces"
        glbU.calcDOC(CLng(cboTopSurface.EditValue), CLng(cboNGSurface.EditValue))
        Return Nothing
    End Function

    Private Function AddCode() As Object
        Dim code As String = tbCode.Text.Trim
        If code = "" Then Return "enter a code"
        ' A code that already exists is not added again; after adding, the code is checked once
        ' more.
        If glbU.VerifyCode(code) Then Return "code exists"
        glbU.AddCode(code, cbEntityType.Text)
        If Not glbU.VerifyCode(code) Then Return "code not added"
        ' A feature code keeps its rows in a table of its own name (the Add Feature Row form).
        If cbEntityType.Text.StartsWith("FT_") Then
            Call New TORRAVIO_BuildTable().DoBuildSubCodeTable(code, False, Nothing, cbEntityType.Text.ToUpper)
            ' The row is added to dtFeatureTables so the feature lookup lists the new code without
            ' a reload; Category stays null.
            dtFeatureTables.Rows.Add(code, Nothing, cbEntityType.Text)
        End If
        Return "code added"
    End Function
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Every button starts disabled and is registered under its level, so the licence, project and
    ''' centerline steps can switch it.
    ''' </summary>
    Private Function AddButton(panel As Control, caption As String, level As Integer, click As Action) As SimpleButton
        Dim b As New SimpleButton With {.Text = caption, .Size = New System.Drawing.Size(180, 24), .Enabled = False}
        AddHandler b.Click, Sub() click()
        panel.Controls.Add(b)
        levelButtons(level).Add(b)
        Return b
    End Function

    ' A drawing job runs with the current project, centerline and group; its outcome goes to the status line.
    Private Sub AddJob(caption As String, job As Func(Of Object))
        ' Every job is a level 2 button. Errors are caught and shown in the status line, and a
        ' Nothing result reads "done".
        AddButton(flowJobs, caption, 2, Sub()
                                             Try
                                                 Dim r As Object = job()
                                                 lblStatus.Text = caption & ": " & If(r Is Nothing, "done", r.ToString)
                                             Catch ex As Exception
                                                 lblStatus.Text = caption & ": " & ex.Message
                                             End Try
                                         End Sub)
    End Sub

    Private Function PickFile(save As Boolean, filter As String) As String
        ' save picks a save dialog; otherwise an open dialog is used. A cancelled dialog returns
        ' "".
        Using dlg As FileDialog = If(save, CType(New SaveFileDialog, FileDialog), New OpenFileDialog)
            dlg.Filter = filter
            Return If(dlg.ShowDialog(Me) = DialogResult.OK, dlg.FileName, "")
        End Using
    End Function

    ''' <summary>
    ''' Each call fills from DwgDB with positional "?" parameters. Errors go to the status line and
    ''' an empty table is returned, so callers never get Nothing.
    ''' </summary>
    Private Function Query(sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Try
            Using da As New OleDbDataAdapter(sql, DwgDB)
                For Each v In values : da.SelectCommand.Parameters.AddWithValue("?", v) : Next
                da.Fill(dt)
            End Using
        Catch ex As Exception
            lblStatus.Text = ex.Message
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Errors are not caught here: the save lambda in AddRowEditor catches them, and other callers
    ''' let them propagate.
    ''' </summary>
    Private Sub Execute(sql As String, ParamArray values() As Object)
        Using cn As New OleDbConnection(DwgDB), cmd As New OleDbCommand(sql, cn)
            For Each v In values : cmd.Parameters.AddWithValue("?", v) : Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function FindRow(dt As DataTable, column As String, value As Object) As DataRow
        ' Nothing is found for a missing table or column, or for a Nothing or DBNull value.
        If dt Is Nothing OrElse value Is Nothing OrElse IsDBNull(value) OrElse Not dt.Columns.Contains(column) Then Return Nothing
        For Each r As DataRow In dt.Rows
            ' Values are compared as text, so an Integer 5 matches a Long 5 or "5"; DBNull cells
            ' are skipped.
            If Not IsDBNull(r(column)) AndAlso CStr(r(column)) = CStr(value) Then Return r
        Next
        Return Nothing
    End Function

    Private Shared Function Txt(v As Object) As String
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    Private Shared Function Num(v As Object, Optional dflt As Double = 0) As Double
        ' Null, DBNull and non-numeric values give dflt; for example, "abc" gives 0 and "2" gives
        ' 2.
        Return If(v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v), dflt, CDbl(v))
    End Function
#End Region
End Class
