Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors

' The switchboard: the start shows it with the login; behind the licence gate (the test plays the
' check-out) it picks a project and a centerline, and the forms it opens call back into it.
<Collection("Skyline globals")>
Public Class SwitchboardTests
    Implements IDisposable

    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    ''' <summary>
    ''' Resolved once. Every reflective read and write of the program's global module goes through
    ''' this assembly, so the tests can reach members that are not public.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_sm_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Path of the seed file that Exec and Scalar open directly with SQLite. It is filled once in
    ''' the constructor from what DataTests.MakeSeed returns.
    ''' </summary>
    Private ReadOnly _file As String
    ''' <summary>
    ''' Access-style connection string for the same Skyline.mdb in _dir. It is handed to the
    ''' program's AlignDB, SeedDB and DwgDB globals, and later tests compare globals against it.
    ''' </summary>
    Private ReadOnly _cs As String

    ''' <summary>
    ''' Reads or writes a member of Skyline.Skyline_Globals by name. A field is tried first and a
    ''' property second, so callers need not know which one a global is.
    ''' </summary>
    Private Shared Property G(name As String) As Object
        Get
            ' Passing True makes GetType throw when the module type is absent, rather than
            ' returning Nothing and failing later with a less clear error.
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' A name that is neither a field nor a property makes GetProperty return Nothing, and
            ' the GetValue call then throws a NullReferenceException. A misspelt global therefore
            ' fails the test at once.
            Return If(f IsNot Nothing, f.GetValue(Nothing), m.GetProperty(name).GetValue(Nothing))
        End Get
        Set(value As Object)
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' This is the same field-then-property order as the getter. The value is stored as
            ' given, so callers convert it themselves, e.g. CShort(0) for licenseType or 2L for
            ' GroupID, to match the member's type.
            If f IsNot Nothing Then f.SetValue(Nothing, value) Else m.GetProperty(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' Builds a seeded database in the test's folder and points the program's globals at it. It
    ''' runs before every test, so each test starts from the same rows.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' MakeSeed creates the seed at the given path. Its return value becomes _file, so the rows
        ' below go into exactly the file the connection string names.
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' Seeds one of each record the switchboard lists: project 1 and alignment 1 (CL-1, handle
        ' A1), with two points at stations 0 and 100. It also adds group G-1 at scale 50 with no
        ' border, border B-1 with a 30 by 10 draw area, projection 32617 and text style Standard
        ' (TSYMID 1). Last come the wet type Marsh, the FT_VALVE feature code, and its table with
        ' two rows: station 10 active (-1) and station 20 inactive (0).
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (AID, Type, Station, x, Y, z, Bulge) VALUES (1, 0, 0, 0, 0, 0, 0), (1, 0, 100, 100, 0, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)",
             "INSERT INTO [Border] (BID, BorderName, Path, ProjID, LenDrawArea, HgtDrawArea) VALUES (1, 'B-1', 'b1.dwg', 1, 30, 10)",
             "INSERT INTO [Projections] (ProjNum, ProjName, Datum, FileName, ProjID, Param) VALUES (32617, 'UTM 17N', 'WGS84', 'utm.prj', 1, '+proj=utm +zone=17 +datum=WGS84 +units=m +no_defs')",
             "INSERT INTO [TSYMTable] (TSYMID, Name, Class) VALUES (1, 'Standard', 0)",
             "INSERT INTO [Wet_Type] (Description, ProjID) VALUES ('Marsh', 1)",
             "INSERT INTO [Code] (Code, Category, EntityType, ProjID) VALUES ('FT_VALVE', 'Valves', 'FT_Point', 1)",
             "CREATE TABLE [FT_VALVE] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [AID] LONG, [Station] DOUBLE, [Active] YESNO DEFAULT 0)",
             "INSERT INTO [FT_VALVE] (AID, Station, Active) VALUES (1, 10, -1), (1, 20, 0)")
        ' Closes the program's shared ADODB connection if an earlier test left it open, so the
        ' program's next use opens it again on this test's freshly seeded file.
        CloseDb()
        ' The globals are static and shared by every test in the "Skyline globals" collection,
        ' whose tests xUnit does not run in parallel. Each test therefore sets them again here.
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        ' AlignDB, SeedDB and DwgDB all start on the one seed. Later asserts check whether DwgDB
        ' moved to a project's own database or stayed equal to _cs.
        G("AlignDB") = _cs
        G("SeedDB") = _cs
        G("DwgDB") = _cs
        ' Licence type 0 here. One test later sets 4 and calls LicenseAction again to bring up the
        ' telecom centerline button.
        G("licenseType") = CShort(0)
    End Sub

    ''' <summary>
    ''' Undoes what a test leaves behind: open forms, the shared connection, the database and path
    ''' globals, and the temp folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies OpenForms first, because disposing a form removes it from that collection
        ' while the loop is walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        ' The connection is closed before the folder is deleted, because an open connection would
        ' keep the database file in use.
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        ' ProjectID goes back to -1, while alignID and GroupID go back to 0. Note that
        ' CheckOut_UnlocksProjects_PickLoadsProjectAndCenterline reads a ProjectID of 0 right
        ' after the gate, so loading sets it again.
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L
        G("SeedPath") = "" : G("SeedFile") = "" : G("DbaseDir") = "" : G("DbaseFile") = ""
        ' Deletion failures, such as a file still held open, are swallowed, so cleanup never fails
        ' a test that has already passed its asserts.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs each SQL statement in order on one SQLite connection to the seed. Each statement gets
    ''' its own command. Several statements insert many rows at once with multi-row VALUES lists.
    ''' </summary>
    Private Sub Exec(ParamArray sqls() As String)
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            ' Statements run one by one with no transaction. An exception from one statement stops
            ' the rest, but rows already written stay written.
            For Each statement As String In sqls
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = statement
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The cast requires globalDbs to hold an ADODB.Connection. Close is called only when the state
    ''' is not closed, so calling this twice in a row, as the constructor and Dispose may, is
    ''' harmless.
    ''' </summary>
    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>
    ''' Searches the owner's whole control tree by name. Single throws if the name is missing or
    ''' appears more than once, so a renamed or duplicated control fails the test at the lookup.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Finds a switchboard button by its exact caption anywhere in the form's tree. Single requires
    ''' exactly one button with that caption, hidden pages included.
    ''' </summary>
    Private Shared Function Button(sm As Skyline.SkylineMain, caption As String) As SimpleButton
        Return All(sm).OfType(Of SimpleButton)().Single(Function(b) b.Text = caption)
    End Function

    ''' <summary>
    ''' Depth-first walk that yields each control before its children. Outer containers therefore
    ''' come before the containers nested in them, which is the order Click needs for pages.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            ' Recursion reaches every level. The sequence is lazy, so each caller re-walks the
            ' tree and sees controls created since the last walk.
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    ' As a user does: turns each navigation pane to the page that holds the button, then clicks it.
    Private Shared Sub Click(b As Control)
        ' Every navigation page that contains the button, at any depth, is made the selected page
        ' of its frame, outer pages first. ToList takes the pages before any selection changes the
        ' tree.
        For Each page In All(b.FindForm()).OfType(Of DevExpress.XtraBars.Navigation.NavigationPageBase)().Where(Function(p) p.Contains(b)).ToList()
            ' A page's Parent is taken to be its NavigationFrame. Selecting the page makes the
            ' button reachable as it would be on screen before it is pressed.
            CType(page.Parent, DevExpress.XtraBars.Navigation.NavigationFrame).SelectedPage = page
        Next
        ' The control must implement IButtonControl or the cast throws. PerformClick then raises
        ' Click just as a user's click would.
        CType(b, IButtonControl).PerformClick()
    End Sub

    ' What ValidateLicense does after a successful check-out; the licence stand-in always refuses.
    Private Shared Function BehindTheGate() As Skyline.SkylineMain
        ' Showing the switchboard opens the LoginForm. The assert checks that the login knows this
        ' switchboard as its MainForm.
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        Dim login = Opened(Of Skyline.LoginForm)()
        Assert.Same(sm, login.MainForm)
        ' Closing the login leaves the project lookup still disabled, which proves the switchboard
        ' stays locked until a licence action runs.
        login.Close()
        Assert.False(sm.CboProj.Enabled)
        ' LicenseAction sets up the buttons for the current licenseType (0 from the constructor).
        ' Enabling the lookup and LoadingUP1(0) then finish the unlock, which fills Prj with the
        ' seeded projects.
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        Return sm
    End Function

    ' Picks the seeded project and centerline as a user does, through the two lookups.
    Private Shared Sub PickProjectAndCenterline(sm As Skyline.SkylineMain)
        ' Setting the first project's ProjID on the lookup fires the same change handling as a
        ' user's pick. That handling loads the project's alignments into the Alignments data set
        ' read on the next line, so the order of these two lines matters.
        sm.CboProj.EditValue = CType(G("Projects"), DataSet).Tables("Project").Rows(0)("ProjID")
        ' The seed holds one alignment, so row 0 is AID 1. Setting it loads the centerline's
        ' handle, stations and groups.
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = CType(G("Alignments"), DataSet).Tables("Alignment").Rows(0)("AID")
    End Sub

    <Fact>
    Public Sub Start_ShowsSwitchboardAndLogin()
        ' InitSkyline reads its start-up connection type, folder and file from these settings, so
        ' they are saved before the call.
        SaveSetting("AlignmentDB", "Startup", "ConType", CInt(Skyline.BSD_DataTypes.ConnectionType.MSAccess).ToString())
        SaveSetting("AlignmentDB", "Startup", "DbaseDir", _dir & "/")
        SaveSetting("AlignmentDB", "Startup", "DbaseFile", "Skyline.mdb")
        ' DwgDB and SeedDB are cleared so the asserts reflect what the start itself sets, not the
        ' constructor's values.
        G("DwgDB") = "" : G("SeedDB") = ""
        ' "Call" lets the statement begin with New. The classMain instance is used only to run
        ' InitSkyline.
        Call New Skyline.classMain().InitSkyline()

        Dim sm = Opened(Of Skyline.SkylineMain)()
        Assert.NotNull(sm)
        Assert.True(sm.Visible)
        ' The start shows the switchboard together with a login that calls back into it.
        Assert.Same(sm, Opened(Of Skyline.LoginForm)().MainForm)
        ' Until a licence is checked out, neither projects nor New Project are available.
        Assert.False(sm.CboProj.Enabled)
        Assert.False(Button(sm, "New Project").Enabled)
    End Sub
    ' The cloud start signs in to the cloud database with the account its settings hold.
    <Fact>
    Public Sub Start_CloudConnection_UsesTheAccountInTheSettings()
        ' The seed is copied under the name the cloud settings give (linecloud), into the folder
        ' named by SKYLINE_SQL_DIR, so the cloud start finds a database with the seeded rows.
        File.Copy(_file, Path.Combine(_dir, "linecloud.db"))
        Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", _dir)
        SaveSetting("AlignmentDB", "Startup", "ConType", CInt(Skyline.BSD_DataTypes.ConnectionType.SQLServer).ToString())
        ' The key name "couldconnection" is used exactly as the program reads it. The value "True"
        ' selects the cloud start.
        SaveSetting("AlignmentDB", "Startup", "couldconnection", "True")
        SaveSetting("AlignmentDB", "Startup", "clouddbname", "linecloud")
        SaveSetting("AlignmentDB", "Startup", "clouduser", "fieldcrew")
        SaveSetting("AlignmentDB", "Startup", "cloudpassword", "pw1")
        G("DwgDB") = "" : G("SeedDB") = ""
        ' Settings and the environment variable are restored in Finally, so a failing start does
        ' not leave later tests starting in cloud mode.
        Try
            Call New Skyline.classMain().InitSkyline()
        Finally
            SaveSetting("AlignmentDB", "Startup", "couldconnection", "False")
            SaveSetting("AlignmentDB", "Startup", "ConType", CInt(Skyline.BSD_DataTypes.ConnectionType.MSAccess).ToString())
            Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", Nothing)
        End Try
        ' The account from clouduser and cloudpassword must appear in SeedDB as User ID and
        ' Password.
        Assert.Contains(";User ID=fieldcrew;Password=pw1;", CStr(G("SeedDB")))
        Assert.Equal("15.1.0", G("CheckedVersion"))
        Assert.NotNull(Opened(Of Skyline.SkylineMain)())
    End Sub

    <Fact>
    Public Sub CheckOut_UnlocksProjects_PickLoadsProjectAndCenterline()
        ' After the gate, New Project is enabled but Manage Imported Data is not, because no
        ' project has been chosen yet.
        Dim sm = BehindTheGate()
        Assert.True(Button(sm, "New Project").Enabled)
        Assert.False(Button(sm, "Manage Imported Data").Enabled)
        ' Prj lists the single seeded project, while ProjectID stays 0 until a pick.
        Assert.Equal(1, CType(G("Prj"), BindingSource).Count)
        Assert.Equal(0L, CLng(G("ProjectID")))

        PickProjectAndCenterline(sm)
        ' The pick copies the project's ID and description into globals. DwgDB is still equal to
        ' _cs, so the seeded project works on the seed itself.
        Assert.Equal(1L, CLng(G("ProjectID")))
        Assert.Equal("first line", G("ProjDesc"))
        Assert.Equal(_cs, G("DwgDB"))
        Assert.Equal(1, CType(G("Al"), BindingSource).Count)
        Assert.Equal(1L, CLng(G("alignID")))
        Assert.Equal("A1", G("AlignHandle"))
        ' alignSTAs comes from the alignment's points. Index 1 is the second seeded point, at
        ' station 100.
        Assert.Equal(100.0, CType(G("alignSTAs"), Double())(1))
        ' The group lookup lists G-1, the one group seeded for AID 1.
        Assert.Equal(1, CType(Ctl(Of LookUpEdit)(sm, "cboGroup").Properties.DataSource, DataTable).Rows.Count)
        Assert.True(Button(sm, "Draw Centerline 2D").Enabled)

        ' NewProject closed without saving hands back 0: the list is reloaded with nothing chosen.
        Click(Button(sm, "New Project"))
        Dim np = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "NewProject")
        Assert.Same(sm, np.GetType().GetField("Mainform").GetValue(np))
        np.Close()
        ' Closing without saving hands back project 0. The switchboard reloads its list, chooses
        ' nothing, and disables the project-dependent button again.
        Assert.Equal(0L, CLng(G("ProjectID")))
        Assert.Null(sm.CboProj.EditValue)
        Assert.False(Button(sm, "Manage Imported Data").Enabled)
    End Sub

    <Fact>
    Public Sub CenterlineAndGroupForms_HideSwitchboardAndCallBack()
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)

        ' Each form opened here hides the switchboard while it is open and shows it again when
        ' closed. The asserts check visibility on both sides of every close.
        Click(Button(sm, "New Centerline"))
        Assert.False(sm.Visible)
        Dim na = Opened(Of Skyline.NewAlignment)()
        Assert.Same(sm, na.MainForm)
        na.Close()
        Assert.True(sm.Visible)

        ' For these two captions the test has no typed handle, so it closes the newest open form,
        ' which is the one the click just opened.
        For Each caption In {"Edit Centerline", "Code Report"}
            Click(Button(sm, caption))
            Assert.False(sm.Visible)
            Application.OpenForms.Cast(Of Form)().Last().Close()
            Assert.True(sm.Visible)
        Next

        ' A group form closes with GroupID set to the group it wrote: the switchboard reloads and selects it.
        Click(Button(sm, "New Group"))
        Dim ng = Opened(Of Skyline.NewGroup)()
        ' The group row and GroupID are set before the close, so the switchboard's reload on close
        ' finds group 2 and selects it. It then loads it as the current BSD_Group.
        Exec("INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (2, 1, 'G-2', 'second', '100', 0, 0, 0, 0)")
        G("GroupID") = 2L
        ng.Close()
        Assert.True(sm.Visible)
        ' The group lookup's EditValue reads back as "2" through CStr, whatever numeric type the
        ' lookup holds.
        Assert.Equal("2", CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))
        Assert.Equal("G-2", CType(G("Group"), Skyline.BSD_Group).GroupName)
        ' Any message box raised while Plat Group's form opens or closes is closed and recorded.
        ' The empty-list assert then proves none appeared.
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Plat Group"))
            Assert.False(sm.Visible)
            ' Group 3 uses border 1 and is written while the plat form is open. Its close then
            ' selects it, just as NewGroup's close did.
            Exec("INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (3, 1, 'P-1', 'plat', '100', 1, 0, 0, 0)")
            G("GroupID") = 3L
            Opened(Of Skyline.frmPlatSheetSets)().Close()
            Assert.Empty(closer.Messages)
        End Using
        Assert.True(sm.Visible)
        Assert.Equal("3", CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))

        ' The Civil P&P (TELECOM) licence opens the telecom centerline form instead.
        G("licenseType") = CShort(4)
        sm.LicenseAction()
        Click(Button(sm, "New Centerline (Telecom)"))
        Dim tel = Opened(Of Skyline.NewCenterlineTelecom)()
        Assert.Same(sm, tel.MainForm)
        tel.Close()
        Assert.True(sm.Visible)
    End Sub

    <Fact>
    Public Sub SettingsForms_GetWhatTheyReadAndCallBack()
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)

        ' The PI table opens as an MDI child of the switchboard and receives the picked alignment
        ' (1) and the working connection string.
        Click(Button(sm, "PI Table"))
        Dim pi = Opened(Of Skyline.PI_table_Form)()
        Assert.Same(sm, pi.MdiParent)
        Assert.Equal(1L, pi.AlignID)
        Assert.Equal(_cs, pi.ConnectionString)

        Click(Button(sm, "Bearing Table Settings"))
        Dim bt = Opened(Of Skyline.frmBearingTableOptions)()
        ' The bearing table options are hosted inside the switchboard. Its item-style lookup
        ' shares the very same data source object as the switchboard's cbMetesBounds.
        Assert.Same(sm, bt.Parent)
        Assert.Same(sm.cbMetesBounds.Properties.DataSource, Ctl(Of LookUpEdit)(bt, "cboitemstyle").Properties.DataSource)

        Click(Button(sm, "Wet Types"))
        ' The row is added while the wet types form is open. Closing the form makes the
        ' switchboard reload its wet type lookup, giving the seeded Marsh plus Bog.
        Exec("INSERT INTO [Wet_Type] (Description, ProjID) VALUES ('Bog', 1)")
        Opened(Of Skyline.BSD_EnvironmentalTypeListForm)().Close()
        Assert.Equal(2, CType(Ctl(Of LookUpEdit)(sm, "cboWetType").Properties.DataSource, DataTable).Rows.Count)

        ' Adding a feature row and adding drawing layers hand back to the feature and layer grids.
        Using closer As New MessageBoxCloser()
            ' Choosing FT_VALVE loads its rows into the feature grid. Two rows are seeded but one
            ' is counted, which matches the single row with Active -1.
            Ctl(Of LookUpEdit)(sm, "cboFeatureTable").EditValue = "FT_VALVE"
            Assert.Equal(1, CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sm, "grdFeatures").DataSource, DataTable).Rows.Count)
            Click(Button(sm, "Add Feature Row"))
            Dim ap = Opened(Of Skyline.AddPointFeature)()
            Assert.Equal("FT_VALVE", ap.strTableName)
            ' The form receives the table name and the feature type string for an FT_Point code.
            Assert.Equal("FT POINT EVENT", ap.strFTType)
            ' The new row is active, so when the form closes the reloaded grid counts 2.
            Exec("INSERT INTO [FT_VALVE] (AID, Station, Active) VALUES (1, 50, -1)")
            ap.Close()
            Assert.Equal(2, CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sm, "grdFeatures").DataSource, DataTable).Rows.Count)

            Click(Button(sm, "Layers from DWG"))
            ' The layer row is written before OK. The form closes on OK, and the switchboard's
            ' layer grid is reloaded and includes the new name.
            Exec("INSERT INTO [Layer] (LayerName, LayerType, ProjID) VALUES ('XING-GAS', 0, 1)")
            Click(Ctl(Of Control)(Opened(Of Skyline.frmLayersFromDWG)(), "btnOK"))
            Assert.Null(Opened(Of Skyline.frmLayersFromDWG)())
            Assert.Contains("XING-GAS", CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sm, "grdLayers").DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("LayerName"))))
            Assert.Empty(closer.Messages)
        End Using

        ' Layer_Ctrl's "new layer" turns the switchboard to its layers page.
        sm.navMain.SelectedPageIndex = 0
        ' The button sits inside the lyrCenterline control. Clicking it turns navMain to page 1
        ' and navProject to page 2, and sets the global bCreateLayer.
        Click(Ctl(Of Control)(Ctl(Of Control)(sm, "lyrCenterline"), "CmdNewlayer"))
        Assert.Equal(1, sm.navMain.SelectedPageIndex)
        Assert.Equal(2, sm.navProject.SelectedPageIndex)
        Assert.True(CBool(G("bCreateLayer")))
    End Sub
    ' The PI table's Text Style button turns to the Text Styles page, which adds, changes and deletes TSYMTable rows;
    ' the PI table's style list offers them.
    <Fact>
    Public Sub TextStyles_AddChangeDeleteAndPickInPITable()
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        Click(Button(sm, "PI Table"))
        Dim pi = Opened(Of Skyline.PI_table_Form)()
        ' The PI table's Text Styles button drives the switchboard's navProject frame to the text
        ' styles page.
        Click(Ctl(Of Control)(pi, "btnTextStyles"))
        Assert.Same(sm.navTextStyles, sm.navProject.SelectedPage)
        Ctl(Of TextEdit)(sm, "edName").EditValue = "Labels"
        Ctl(Of SpinEdit)(sm, "edHeight").EditValue = 0.2D
        Ctl(Of ComboBoxEdit)(sm, "edStyle").EditValue = "STATION"
        ' Name, height and style are typed first, because Add Text Style reads them from the edit
        ' controls.
        Click(Button(sm, "Add Text Style"))
        ' The button is clicked again after the add, so the PI table's style list is read once the
        ' new row exists.
        Click(Ctl(Of Control)(pi, "btnTextStyles"))
        Dim styles = Ctl(Of LookUpEdit)(pi, "cboTextStyles")
        ' Single requires exactly one row named Labels at height 0.2. A duplicate add would fail
        ' here.
        Dim id = CType(styles.Properties.DataSource, DataTable).Select("Name = 'Labels' AND Height = 0.2").Single()("TSYMID")
        styles.EditValue = id
        Assert.Equal("Labels", styles.Text)
        ' The added row keeps the chosen style STATION and belongs to project 1.
        Assert.Equal({"STATION", "1"}, {CStr(Scalar("SELECT Style FROM TSYMTable WHERE TSYMID = " & CStr(id))), CStr(Scalar("SELECT ProjID FROM TSYMTable WHERE TSYMID = " & CStr(id)))})

        Dim view = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sm, "grdTextStyles").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Focusing the grid row loads that style back into the edits. That is why edHeight reads
        ' 0.2 before it is changed.
        view.FocusedRowHandle = view.LocateByValue("Name", "Labels")
        Assert.Equal(0.2D, Ctl(Of SpinEdit)(sm, "edHeight").Value)
        Ctl(Of SpinEdit)(sm, "edHeight").EditValue = 0.3D
        Click(Button(sm, "Change Text Style"))
        ' Change writes the new height to the row's Heightacad column.
        Assert.Equal(0.3, CDbl(Scalar("SELECT Heightacad FROM TSYMTable WHERE TSYMID = " & CStr(id))))
        ' The metes-and-bounds style list is reloaded with Standard and Labels. After the delete
        ' below only Standard is left, in the list and in the table.
        Assert.Equal(2, CType(sm.cbMetesBounds.Properties.DataSource, DataTable).Rows.Count)
        view.FocusedRowHandle = view.LocateByValue("Name", "Labels")
        Click(Button(sm, "Delete Text Style"))
        Assert.Equal({"Standard"}, CType(sm.cbMetesBounds.Properties.DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))).ToArray())
        Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM TSYMTable")))
    End Sub
    ' NewProject OK with the saved default type and projection (its "Set as default" buttons are hidden):
    ' a project row in the seed, the seed copied into the project's folder, and the switchboard selects
    ' the new project, whose database is that copy.
    <Fact>
    Public Sub NewProject_CreatesProjectAndSwitchboardSelectsIt()
        ' The seed path and file are set so NewProject can copy the seed into the new project's
        ' folder. The path uses the same "/\" joiner as the connection string.
        G("SeedPath") = _dir & "/\" : G("SeedFile") = "Skyline.mdb" : G("SeedExt") = ".mdb"
        G("DbaseDir") = G("SeedPath") : G("DbaseFile") = "Skyline.mdb"
        ' Each kv string closes one SQL literal and opens the next, so one insert pattern writes
        ' both Setting and Value. For example it writes DefaultProjectType = 1 and DefaultProjNo =
        ' 32617.
        For Each kv In {"DefaultProjectType', '1", "DefaultProjNo', '32617"}
            Exec("INSERT INTO [Defaults] (Category, Setting, Value, Name, [User]) VALUES ('AlignDBDefaults', '" & kv & "', 'ALIGNDB', 'ALIGNDB')")
        Next
        Dim sm = BehindTheGate()
        Click(Button(sm, "New Project"))
        Dim np = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "NewProject")
        ' With those defaults the form opens with metric units checked. Its datum comes from the
        ' seeded projection 32617, WGS84.
        Assert.True(Ctl(Of CheckEdit)(np, "obMetric").Checked)
        Assert.Equal("WGS84", CStr(Ctl(Of LookUpEdit)(np, "LuDatum").EditValue))
        Dim name = Ctl(Of TextEdit)(np, "tbName")
        name.Text = "Line 2"
        ' OnLeave is protected, so it is invoked through reflection. This raises Leave without
        ' moving focus, and the form's leave handling copies the name into the description.
        name.GetType().GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(name, {EventArgs.Empty})
        Assert.Equal("Line 2", Ctl(Of TextEdit)(np, "tbDesc").Text)
        Click(Ctl(Of Control)(np, "cmdOK"))

        ' OK hides the form. The switchboard reloads Projects, selects the new row and makes its
        ' ID the current project.
        Assert.False(np.Visible)
        Dim row = CType(G("Projects"), DataSet).Tables("Project").Select("Name = 'Line 2'").Single()
        Assert.Equal(CLng(row("ProjID")), CLng(G("ProjectID")))
        Assert.Equal(row("ProjID"), sm.CboProj.EditValue)
        ' The saved units are 1 and the projection fields come from the 32617 default.
        Assert.Equal(1L, CLng(row("Units")))
        Assert.Equal(32617L, CLng(row("Projection_No")))
        Assert.Equal("WGS84", CStr(row("Projection_Datum")))
        ' The project gets a folder named after it, holding its own copy of the seed and a Survey
        ' folder. DwgDB now names that copy.
        Assert.True(File.Exists(Path.Combine(_dir, "Line 2", "Line 2.mdb")))
        Assert.True(Directory.Exists(Path.Combine(_dir, "Line 2", "Survey")))
        Assert.Contains("Line 2.mdb", CStr(G("DwgDB")))
        Assert.True(Button(sm, "Manage Imported Data").Enabled)
    End Sub
    ' Draws a polyline through x,y pairs in the current space, as a user does; returns its handle.
    Private Shared Function AddPolyline(closed As Boolean, ParamArray xy() As Double) As String
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim pl As New Autodesk.AutoCAD.DatabaseServices.Polyline()
            ' The index i \ 2 turns the pair position into the vertex number. For example, the
            ' pair at xy(4), xy(5) becomes vertex 2.
            For i = 0 To xy.Length - 1 Step 2
                pl.AddVertexAt(i \ 2, New Autodesk.AutoCAD.Geometry.Point2d(xy(i), xy(i + 1)), 0, 0, 0)
            Next
            pl.Closed = closed
            ' The entity is appended to the current space and then registered with the
            ' transaction. The commit makes it part of the drawing before the handle is read.
            CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord).AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
            Return pl.Handle.ToString()
        End Using
    End Function
    ' From the start: a New Project "Line 15" whose own database takes the materials, the text style "Labels", the picked
    ' centerline (0,0) (100,0) (250,0) (400,150), the border PLANBORDER 30x10 at (1,3) and a group of 4 sheets at scale 5.
    Private Function NewProjectWithGroup(ByRef prj As String) As Skyline.SkylineMain
        G("SeedPath") = _dir & "/\" : G("SeedFile") = "Skyline.mdb" : G("SeedExt") = ".mdb"
        G("DbaseDir") = G("SeedPath") : G("DbaseFile") = "Skyline.mdb"
        ' A fresh host session, with console echo off, gives each caller an empty drawing and
        ' command history.
        AcadHost.HostSession.EchoToConsole = False : AcadHost.HostSession.NewSession()
        Dim sm = BehindTheGate()
        Click(Button(sm, "New Project"))
        Dim np = Application.OpenForms.Cast(Of Form)().Last(Function(x) x.GetType().Name = "NewProject")
        Dim name = Ctl(Of TextEdit)(np, "tbName")
        name.Text = "Line 15"
        name.GetType().GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(name, {EventArgs.Empty})
        Click(Ctl(Of Control)(np, "cmdOK"))
        prj = Path.Combine(_dir, "Line 15", "Line 15.mdb")
        ' Two materials in category PIPE are added. The NewAlignment form then offers them, and
        ' the first one becomes the centerline's material.
        For Each m In {"12in steel", "16in steel"}
            Ctl(Of TextEdit)(sm, "edMatDesc").EditValue = m : Ctl(Of LookUpEdit)(sm, "edMatCategory").EditValue = "PIPE"
            Click(Button(sm, "Add Material"))
        Next
        Ctl(Of TextEdit)(sm, "edName").EditValue = "Labels" : Ctl(Of SpinEdit)(sm, "edHeight").EditValue = 0.2D
        Click(Button(sm, "Add Text Style"))

        Click(Button(sm, "New Centerline"))
        Dim na = Opened(Of Skyline.NewAlignment)()
        Ctl(Of TextEdit)(na, "tbName").EditValue = "CL-15" : Ctl(Of SpinEdit)(na, "Tbbstation1").EditValue = 0D
        Dim mats = Ctl(Of LookUpEdit)(na, "LUMatdesc")
        ' The materials lookup is bound through a BindingSource. Its first row's matkey is taken
        ' as the value.
        mats.EditValue = CType(mats.Properties.DataSource, BindingSource).Cast(Of DataRowView)().First()("matkey")
        ' AddPolyline runs first, because it is an argument. Its handle is then queued before
        ' CmdSelect asks for an entity, so the pick takes this polyline.
        AcadHost.HostSession.QueueAnswers(AddPolyline(False, 0, 0, 100, 0, 250, 0, 400, 150))
        Click(Ctl(Of Control)(na, "CmdSelect"))
        Dim template = Path.Combine(_dir, "PLANBORDER.dwg")
        ' An empty file is enough for the border template here. Its name, PLANBORDER, becomes the
        ' border's name.
        File.WriteAllText(template, "")
        ' A 30 by 10 draw area at 1:5 covers 150 units of centerline per sheet. The centerline is
        ' 100 + 150 + 150√2 ≈ 462.1 long, so the group gets 4 sheets.
        Ctl(Of SpinEdit)(sm, "seDrawLen").Value = 30 : Ctl(Of SpinEdit)(sm, "seDrawHgt").Value = 10
        Ctl(Of SpinEdit)(sm, "seDrawX").Value = 1 : Ctl(Of SpinEdit)(sm, "seDrawY").Value = 3
        ' The file dialog that Add Border opens is answered with the template's path.
        Using New FileDialogAnswer(template)
            Click(Button(sm, "Add Border"))
        End Using
        Click(Button(sm, "New Group"))
        Dim ng = Opened(Of Skyline.NewGroup)()
        ' The group is given the border just added, as shown in the switchboard's border lookup.
        Ctl(Of LookUpEdit)(ng, "DdBorder").EditValue = Ctl(Of LookUpEdit)(sm, "cboBorder").EditValue
        Ctl(Of TextEdit)(ng, "tbScale").Text = "5"
        Click(Ctl(Of Control)(ng, "cmdOK"))
        Return sm
    End Function

    ' From the start: Sheets lists and draws the new project's 4 sheets, each labelled in its own viewport, and Update
    ' redraws the chosen bands of the chosen sheets in place; Plat Group works there too.
    <Fact>
    Public Sub NewProject_FromTheStart_SheetsDrawEachSheetAndPlatGroupWorks()
        Dim prj As String = Nothing
        Dim sm = NewProjectWithGroup(prj)
        Click(Button(sm, "Sheets"))
        Dim f = Opened(Of Skyline.frmSymbols)()
        ' The Sheets form lists the group's 4 sheets.
        Assert.Equal(4, f.Sheets.Rows.Count)
        ' Only check boxes with a String Tag are treated as draw options. All of them are cleared
        ' except border, plan view, stationing, PI band and key plan.
        For Each ce In Ctl(Of Control)(f, "DrawTab").Controls.OfType(Of CheckEdit)().Where(Function(c) TypeOf c.Tag Is String)
            ce.Checked = {"CbBorderDraw", "CbPlanViewDraw", "CBStationingDraw", "CbPIBandDraw", "CbKeyPlanDraw"}.Contains(ce.Name)
        Next
        Ctl(Of CheckEdit)(f, "cbInsertPITablepi").Checked = True
        For Each n In {"LookUpEdit2", "LookUpEdit1", "CbTextStylePI"}
            Dim lu = Ctl(Of LookUpEdit)(f, n)
            ' The test picks the Labels style, added for this project, in the form's three text
            ' style lookups.
            lu.EditValue = CType(lu.Properties.DataSource, DataTable).Select("Name = 'Labels'").Single()("TSYMID")
        Next
        AcadHost.HostSession.ClearHistory()
        Click(Ctl(Of Control)(f, "CmdExecute"))
        Assert.Empty(f.RunErrors)
        Dim h = AcadHost.HostSession.History
        ' One PLANBORDER insert per sheet.
        Assert.Equal(4, h.Where(Function(l) l.StartsWith("INSERT") AndAlso l.Contains("PLANBORDER")).Count())
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ps = CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim vps = ps.Cast(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)().Select(Function(id) tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)).OfType(Of Autodesk.AutoCAD.DatabaseServices.Viewport)().Where(Function(v) v.Width = 30)
            ' Each 30-wide viewport looks at the midpoint of its sheet's start and end points.
            ' Sheet 2 runs from (150,0) to station 300, which is (285.36,35.36), and the midpoint
            ' rounds to (217.7,17.7). Sheet 4 runs from (391.42,141.42) to the end at (400,150),
            ' giving (395.7,145.7).
            Assert.Equal({"75,0", "217.7,17.7", "338.4,88.4", "395.7,145.7"}, vps.Select(Function(v) Math.Round(v.ViewTarget.X, 1) & "," & Math.Round(v.ViewTarget.Y, 1)).ToArray())
        End Using
        ' Takes the x after " at (" in a history line, parsed with the invariant culture so the
        ' decimal point reads the same on any machine.
        Dim at = Function(l As String) Double.Parse(l.Substring(l.IndexOf(" at (") + 5).Split(","c)(0), Globalization.CultureInfo.InvariantCulture)
        For Each label In {"'2+50<", "'2+50 PI"}
            ' Station 2+50, the PI at (250,0), lies on sheet 2. Its station label and PI label
            ' must both fall inside x 35 to 65.
            Assert.Contains(h, Function(l) l.StartsWith("TEXT") AndAlso l.Contains(label) AndAlso at(l) > 35 AndAlso at(l) < 65)
        Next
        ' Update (Stationing, PI) replaces each chosen sheet's labels and PI table where Draw put them; the others stay.
        Dim texts = Function()
                        Using tr = doc.TransactionManager.StartTransaction()
                            Dim ps = CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                            Return ps.Cast(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)().Select(Function(id) tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)).OfType(Of Autodesk.AutoCAD.DatabaseServices.DBText)().Select(Function(t) t.TextString & " at " & Math.Round(t.AlignmentPoint.X, 1)).OrderBy(Function(t) t).ToList()
                        End Using
                    End Function
        Dim drawn = texts()
        Ctl(Of DevExpress.XtraTab.XtraTabControl)(f, "XtraTabControl2").SelectedTabPage = Ctl(Of DevExpress.XtraTab.XtraTabPage)(f, "UpdateTab")
        For Each ce In Ctl(Of Control)(f, "UpdateTab").Controls.OfType(Of CheckEdit)().Where(Function(c) TypeOf c.Tag Is String)
            ' On the Update tab only the stationing and PI band updates are chosen.
            ce.Checked = ce.Name = "CbStation" OrElse ce.Name = "CbPIband"
        Next
        ' The first pass updates all four sheets, the second only sheet 2. Contains matches the
        ' single-digit sheet numbers. After each pass the texts must equal those from the first
        ' draw, so updates replace labels and add no duplicates.
        For Each chosen In {"1234", "2"}
            For Each r As DataRow In f.Sheets.Rows : r("Draw") = chosen.Contains(CStr(r("SheetNo"))) : Next
            Click(Ctl(Of Control)(f, "CmdExecute"))
            Assert.Empty(f.RunErrors)
            Assert.Equal(drawn, texts())
        Next

        ' A closed 150 by 100 parcel crosses the centerline between x 100 and 250.
        Dim parcel = AddPolyline(True, 100, -50, 250, -50, 250, 50, 100, 50)
        ' The parcel is tied to stations 100 to 250 of the current alignment. Its Event_Crossing
        ' row links parcel 7 to the drawn handle.
        Scalar("INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, EQStation1, EQStation2) VALUES (7, " & CStr(G("alignID")) & ", 100, 250, 100, 250)", prj)
        Scalar("INSERT INTO [Event_Crossing] (REFTABLE, RefTable_ID, Handle, AID) VALUES ('Property', 7, '" & parcel & "', " & CStr(G("alignID")) & ")", prj)
        Click(Button(sm, "Plat Group"))
        Ctl(Of CheckEdit)(Opened(Of Skyline.frmPlatSheetSets)(), "chkAutoScale").Checked = True
        Using New MessageBoxCloser()
            Click(Ctl(Of Control)(Opened(Of Skyline.frmPlatSheetSets)(), "cmdOK"))
        End Using
        ' Plat Group with auto scale writes a Plat row carrying the parcel's handle.
        Assert.Equal(parcel, CStr(Scalar("SELECT Handle FROM [Plat]", prj)))
    End Sub

    ' The User Defined band's graph view, added on the Graph View form: Sheets draws it with its grid in its band on each
    ' sheet and keeps each sheet's datum, which the Datums form lists and changes; a Bar view draws bars.
    <Fact>
    Public Sub NewProject_UserBandGraphViewDrawnWithItsDatum()
        Dim prj As String = Nothing
        Dim sm = NewProjectWithGroup(prj)
        For Each q In {"INSERT INTO [MatCategory] (MatCategory, MatCODE, MatEvent) VALUES ('Depth readings', 'EV_DEPTH', 2)",
                       "CREATE TABLE [EV_DEPTH] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [AID] LONG, [Station] DOUBLE, [Depth] DOUBLE)",
                       "INSERT INTO [EV_DEPTH] (AID, Station, Depth) SELECT AID, s, d FROM Alignment, (SELECT 20 s, 3 d UNION SELECT 60, 5 UNION SELECT 110, 4 UNION SELECT 180, 6 UNION SELECT 260, 2)",
                       "INSERT INTO [Attribute] (Code, [Column], Attribute) VALUES ('EV_DEPTH', 1, 'Station'), ('EV_DEPTH', 2, 'Depth')",
                       "INSERT INTO [UserDefBand] (BID, BName, YDist, Height, Used) SELECT BID, 'GRAPHS', 0.5, 2, -1 FROM Border"}
            Scalar(q, prj)
        Next
        Click(Button(sm, "Sheets"))
        Dim f = Opened(Of Skyline.frmSymbols)()
        For Each ce In Ctl(Of Control)(f, "DrawTab").Controls.OfType(Of CheckEdit)().Where(Function(c) TypeOf c.Tag Is String)
            ce.Checked = ce.Name = "CbUserBandsDraw" OrElse ce.Name = "CbLeftToRight"
        Next
        ' The User Defined page is read as a property, public or not. It is selected before its
        ' Graph View button is pressed, as a user would turn to it.
        Dim pg = Member(Of DevExpress.XtraTab.XtraTabPage)(f, "pageUserDefined")
        CType(pg.Parent, DevExpress.XtraTab.XtraTabControl).SelectedTabPage = pg
        Click(Ctl(Of Control)(f, "cmdGraphView"))
        Dim gv = Opened(Of Skyline.frmGraphView)()
        Ctl(Of TextEdit)(gv, "tbName").Text = "Depth" : Ctl(Of CheckEdit)(gv, "optLine").Checked = True
        Ctl(Of LookUpEdit)(gv, "cboFeature").EditValue = "EV_DEPTH"
        Ctl(Of LookUpEdit)(gv, "cboStation").EditValue = "Station" : Ctl(Of LookUpEdit)(gv, "cboData").EditValue = "Depth"
        Ctl(Of TextEdit)(gv, "tbMin").Text = "0" : Ctl(Of TextEdit)(gv, "tbMax").Text = "10" : Ctl(Of CheckEdit)(gv, "cbDrawGrid").Checked = True
        ' Adds a line graph of Depth over Station, with a range of 0 to 10 and a grid.
        Click(Ctl(Of Control)(gv, "cmdAdd"))
        ' Puts EV_DEPTH in the GRAPHS band at priority 1, linked to the only graph view in
        ' GVTable.
        Scalar("INSERT INTO [BAND] (BName, CAT, Priority, GVID) SELECT 'GRAPHS', 'EV_DEPTH', 1, GVID FROM GVTable", prj)
        ' Each run: the lines and polylines it drew, as "layer: x y z ..." with the graph view's polylines on OBJECT.
        Dim run = Function()
                      ' Counts the paper space entities before the run, so that after Execute
                      ' Skip(n) keeps only what this run drew.
                      Dim ps = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument).PaperSpace, IEnumerable).Cast(Of Object)(), n = ps.Count()
                      Using closer As New MessageBoxCloser()
                          Click(Ctl(Of Control)(f, "CmdExecute"))
                          ' A run passes only when it raised no message box and recorded no run
                          ' error.
                          Assert.Empty(closer.Messages.Concat(f.RunErrors))
                      End Using
                      ' Each new line or polyline becomes "layer: coordinates", with coordinates
                      ' rounded to 2 places. A line gives its start and end points; a polyline
                      ' gives its coordinate list.
                      Return ps.Skip(n).Where(Function(e) TypeOf e Is Autodesk.AutoCAD.Interop.Common.AcadLine OrElse TypeOf e Is Autodesk.AutoCAD.Interop.Common.AcadPolyline).Select(Function(e) CStr(e.Layer & ": " & String.Join(" ",
                          If(TypeOf e Is Autodesk.AutoCAD.Interop.Common.AcadLine, CType(e.StartPoint, Double()).Concat(CType(e.EndPoint, Double())), CType(e.Coordinates, Double())).Select(Function(v) Math.Round(v, 2))))).ToList()
                  End Function
        Dim graph = Function(r As List(Of String)) r.Where(Function(l) l.StartsWith("OBJECT")).ToArray()
        ' Sheet 1 (stations 0 to 150 from x 1 at 1:5) and sheet 2 (150 to 300 from x 35), in the band y 0.5 to 2.5 with its grid.
        Dim drawn = run()
        ' At 1:5, station s on sheet 1 lies at x = 1 + s/5, and y = 0.5 + depth/10 × 2. Station 20
        ' with depth 3 gives (5,1.1). Sheet 1 ends at station 150, where the depth interpolated
        ' between 110 and 180 is 4 + 40/70 × 2 ≈ 5.14, so y ≈ 1.53 at x 31. Sheet 2 continues from
        ' station 150 at x 35; station 180 is at 35 + 30/5 = 41.
        Assert.Equal({"OBJECT: 5 1.1 0 13 1.5 0 23 1.3 0 31 1.53 0", "OBJECT: 35 1.53 0 41 1.7 0 57 0.9 0"}, graph(drawn))
        ' The grid's top line runs along y 2.5 across sheet 1's 30-unit width, from x 1 to 31.
        Assert.Contains("GRID1: 1 2.5 0 31 2.5 0", drawn)
        ' Drawing stores a datum of 0 for the graph view on each of the 4 sheets.
        Assert.Equal(4L, CLng(Scalar("SELECT count(*) FROM Datum WHERE Datum = 0 AND RefTable_ID = (SELECT GVID FROM GVTable)", prj)))

        Ctl(Of CheckEdit)(gv, "cbUserDatum").Checked = True
        Click(Ctl(Of Control)(gv, "cmdDatums"))
        Dim d = Opened(Of Skyline.frmDatums)()
        Assert.Equal({"Depth"}, Ctl(Of ListBoxControl)(d, "lbgv").Items.Cast(Of Object)().Select(Function(o) CStr(o)))
        ' Index 0 is sheet 1. Its datum becomes 2, which lowers only sheet 1's points by 2/10 × 2
        ' = 0.4: 1.1 becomes 0.7, and 1.53 becomes 1.13. Sheet 2 keeps datum 0.
        Ctl(Of ComboBoxEdit)(d, "cbSheets").SelectedIndex = 0
        Ctl(Of ListBoxControl)(d, "lbgv").SelectedIndex = 0
        Ctl(Of TextEdit)(d, "tbDatum").Text = "2"
        Click(Ctl(Of Control)(d, "cmdsave"))
        Assert.Equal({"OBJECT: 5 0.7 0 13 1.1 0 23 0.9 0 31 1.13 0", "OBJECT: 35 1.53 0 41 1.7 0 57 0.9 0"}, graph(run()))

        ' GVType 1 draws each reading as a bar from its graph height down to the band's base at y
        ' 0.5, at the same x values as the line's vertices.
        Scalar("UPDATE [GVTable] SET GVType = 1", prj)
        Dim bars = graph(run())
        Assert.Equal({"5 0.7 0 5 0.5 0", "13 1.1 0 13 0.5 0", "23 0.9 0 23 0.5 0", "31 1.13 0 31 0.5 0", "35 1.53 0 35 0.5 0", "41 1.7 0 41 0.5 0", "57 0.9 0 57 0.5 0"}.Select(Function(b) "OBJECT: " & b), bars)
        ' A reading above the view's range 0 to 10 is left out, and leaves no empty point at station 0 in its place.
        Scalar("INSERT INTO [EV_DEPTH] (AID, Station, Depth) SELECT AID, 90, 12 FROM Alignment", prj)
        Assert.Equal(bars, graph(run()))

        ' A clock view with no label angle stored, ticked every 200: sheet 2 (150 to 300), shorter than that, gets its tick at 2+00.
        Scalar("UPDATE [GVTable] SET GVType = 2, StationAngle = NULL, GridHorSpcMN = 200", prj)
        Assert.Contains("GRID1: 45 0.5 0 45 2.5 0", run())
        ' The line view's grid takes the same missing angle.
        Scalar("UPDATE [GVTable] SET GVType = 0", prj)
        ' The result is not used. The check is run's own assert that no message box or run error
        ' appeared with the angle missing.
        run()
    End Sub

    ' A bar view capped at its band (1 high at 1:10, so 10 units): a reading of 30 over it is raised by the band's height and
    ' drawn red; the next, 5, stands at its own height in its layer's colour. Each bar runs down to the band's base at 0.
    <Fact>
    Public Sub BarViewCappedAtItsBand_OnlyBarsOverTheBandAreRaisedAndRed()
        ' Draws one bar graph directly through glbDraw, without forms, on an empty drawing.
        AcadHost.HostSession.NewSession()
        G("GroupScale") = 10.0 : G("glbShtMinEl") = 0.0 : G("shtProfStPt") = New Double() {0, 0, 0}
        ' The readings are laid out by column: station 0 with reading 30, and station 50 with
        ' reading 5.
        G("shtProfPts") = New Double(,) {{0, 50}, {30, 5}}
        Dim gv(29, 0) As Object
        gv(10, 0) = 0.01 : gv(13, 0) = 0.08 : gv(14, 0) = "10" : gv(18, 0) = "BARTEXT" : gv(19, 0) = 0.1 : gv(21, 0) = 1.0 : gv(22, 0) = 0.0
        Dim drw As New Skyline.glbDraw
        ' Draws the bars on layer BARS with the title Depth, using the view settings in gv.
        drw.DrawGVBar("BARS", 0, 0, gv, 0, 1, 0, maxdatm:=True, titletext:="Depth")
        Dim doc = CType(G("ThisDrawing"), Autodesk.AutoCAD.Interop.AcadDocument)
        Dim bars = CType(doc.PaperSpace, IEnumerable).OfType(Of Autodesk.AutoCAD.Interop.Common.AcadPolyline)().Where(Function(p) p.Layer = "BARS").ToList()
        ' Coordinates(1) and (4) are the y of a bar's first and second vertex. The 30 reading is
        ' over the 10-unit band and is raised by it to 40; the 5 stands at 5. Both bars end at 0.
        Assert.Equal({"40 0", "5 0"}, bars.Select(Function(b) CType(b.Coordinates, Double())(1) & " " & CType(b.Coordinates, Double())(4)))
        ' Only the bar over the band is coloured red. The other keeps its layer's colour.
        Assert.Equal({"acRed", "acByLayer"}, bars.Select(Function(b) b.color.ToString()))
    End Sub

    ' The border page: the seeded border deleted, one added with its template drawing and draw area; New Group then
    ' cuts the centerline by that draw area, and Sheets draws each sheet's border and plan view with it.
    <Fact>
    Public Sub BorderPage_AddedBorderCarriesNewGroupAndSheets()
        ' Border and group come out of the border page here. Deleting the seeded border leaves the
        ' lookup empty before a new one is added.
        Dim template = Path.Combine(_dir, "PLANBORDER.dwg")
        File.WriteAllText(template, "")
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        Dim border = Ctl(Of LookUpEdit)(sm, "cboBorder")
        border.EditValue = 1L
        Click(Button(sm, "Delete Border"))
        Assert.Equal(0, CType(border.Properties.DataSource, DataTable).Rows.Count)
        ' A 10 by 4 draw area at 1:5 covers 50 units, so the 100-unit seeded centerline gives the
        ' new group 2 sheets.
        Ctl(Of SpinEdit)(sm, "seDrawLen").Value = 10 : Ctl(Of SpinEdit)(sm, "seDrawHgt").Value = 4
        Ctl(Of SpinEdit)(sm, "seDrawX").Value = 1 : Ctl(Of SpinEdit)(sm, "seDrawY").Value = 3
        Using New FileDialogAnswer(template)
            Click(Button(sm, "Add Border"))
        End Using
        ' The new border takes its name from the template file.
        Assert.Equal("PLANBORDER", border.Text)

        Using closer As New MessageBoxCloser()
            Click(Button(sm, "New Group"))
            Dim ng = Opened(Of Skyline.NewGroup)()
            Ctl(Of TextEdit)(ng, "tbScale").Text = "5"
            Click(Ctl(Of Control)(ng, "cmdOK"))
            Assert.Empty(closer.Messages)
        End Using
        Assert.Equal(2L, CLng(Scalar("SELECT count(*) FROM [Sheet] WHERE GroupID = " & CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))))
        Click(Button(sm, "Sheets"))
        Dim f = Opened(Of Skyline.frmSymbols)()
        For Each ce In Ctl(Of Control)(f, "DrawTab").Controls.OfType(Of CheckEdit)().Where(Function(c) TypeOf c.Tag Is String)
            ce.Checked = ce.Name = "CbBorderDraw" OrElse ce.Name = "CbPlanViewDraw"
        Next
        AcadHost.HostSession.ClearHistory()
        Click(Ctl(Of Control)(f, "CmdExecute"))
        Assert.Empty(f.RunErrors)
        Dim h = AcadHost.HostSession.History
        ' Sheets draws one PLANBORDER insert and one 10x4 viewport for each of the 2 sheets.
        Assert.Equal(2, h.Where(Function(l) l.StartsWith("INSERT") AndAlso l.Contains("PLANBORDER")).Count())
        Assert.Equal(2, h.Where(Function(l) l.StartsWith("VIEWPORT") AndAlso l.Contains("10x4")).Count())
        Click(Ctl(Of Control)(f, "CmdBorderEdit"))
        ' The form's border-edit button turns the switchboard to its plat page.
        Assert.Equal("pgPlat", sm.navProject.SelectedPage.Name)
    End Sub

    ' The border page's station band: picked for one border, each border shows its own band again when chosen, and
    ' Sheets draws the station labels at the picked band's height.
    <Fact>
    Public Sub BorderPage_StationBandPickedPerBorderPlacesStationLabels()
        ' Border 1 keeps a station band at y 1 with height 0.25, and border 2 starts with none.
        ' The group moves to border 2 with one sheet from 0 to 100. A FENCE point at station 50 is
        ' set to be labelled, and every text style gets the same font, size, angle and layer.
        Exec("UPDATE [Border] SET YDistStaBnd = 1, HeightStaBnd = 0.25 WHERE BID = 1",
             "INSERT INTO [Border] (BID, BorderName, Path, ProjID, InsertX, InsertY, LenDrawArea, HgtDrawArea, XDistDrawArea, YDistDrawArea, HeightStaBnd, YDistStaBnd, " &
             "XDistKeyPlan, YDistKeyPlan, LenKeyPlan, HgtKeyPlan) VALUES (2, 'B-2', '', 1, 0, 0, 10, 4, 1, 3, 0, 0, 0, 0, 0, 0)",
             "UPDATE [Group] SET BorderID = 2",
             "INSERT INTO [Sheet] (SheetNo, GroupID, AID, Beg_Sta, End_Sta, Beg_StaEQ, End_StaEQ, DWGName, dwgno, VOffset, Modified) VALUES (1, 1, 1, 0, 100, 0, 100, 'SHT-1', '1', 0, 0)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, slopestation, StaDisplay, desc, Code, x, Y, z, offset, Bulge) VALUES (1, 1, 50, 50, 50, 1, 'FENCE', 'FN', 50, 0, 0, 0, 0)",
             "UPDATE [TSYMTable] SET Height = 0.08, Heightacad = 0.08, Angle = 90, Font = 'romans.shx', Fontacad = 'romans.shx', Width = 1, Widthacad = 1, Layer = 'STATIONTEXT'")
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        Dim border = Ctl(Of LookUpEdit)(sm, "cboBorder")
        Dim band = Ctl(Of Skyline.BorderBand_Ctrl)(sm, "bdrYDistStaBnd")
        border.EditValue = 2L
        ' The two picked points set border 2's band from y 2 to 2.5, that is Y 2 and height 0.5.
        AcadHost.HostSession.QueueAnswers("0,2", "0,2.5")
        Click(Ctl(Of SimpleButton)(band, "cmdSelect"))
        border.EditValue = 1L
        ' Switching the border reloads its own band values, so border 1 still shows 1 and 0.25 and
        ' border 2 shows its picked 2 and 0.5.
        Assert.Equal({1.0, 0.25}, {band.Band_Y, band.Band_Height})
        border.EditValue = 2L
        Assert.Equal({2.0, 0.5}, {band.Band_Y, band.Band_Height})

        Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue = 1L
        Click(Button(sm, "Sheets"))
        Dim f = Opened(Of Skyline.frmSymbols)()
        For Each ce In Ctl(Of Control)(f, "DrawTab").Controls.OfType(Of CheckEdit)().Where(Function(c) TypeOf c.Tag Is String)
            ce.Checked = ce.Name = "CbPlanViewDraw" OrElse ce.Name = "CBStationingDraw"
        Next
        ' Text style 1, Standard, is used for the station labels.
        Ctl(Of LookUpEdit)(f, "LookUpEdit2").EditValue = 1L
        AcadHost.HostSession.ClearHistory()
        Click(Ctl(Of Control)(f, "CmdExecute"))
        Assert.Empty(f.RunErrors)
        ' Exactly one station text for the fence point, placed at y 2, the band picked for border
        ' 2.
        Assert.Single(AcadHost.HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'0+50FENCE'") AndAlso l.Contains(",2,0) h="))
    End Sub

    ' Closes each message box shown while it runs (Mono's MessageBoxForm) and keeps the texts it found.
    Private NotInheritable Class MessageBoxCloser
        Implements IDisposable
        Public ReadOnly Messages As New List(Of String)
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Public Sub New()
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        Private Sub Tick(sender As Object, e As EventArgs)
            ' Any open form whose type name contains "MessageBox" is recorded and closed. ToList
            ' copies the set before the closes change OpenForms.
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                ' The box's private string fields are joined with "|". Tests compare only the
                ' first piece, Split("|")(0), as the message text.
                Messages.Add(String.Join("|", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                f.Close()
            Next
        End Sub
        ''' <summary>
        ''' Disposing stops the polling. Boxes shown after the Using block ends are no longer
        ''' closed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ' Answers the next file dialog (Mono's FileDialogForm) with a file name, as a user types it and presses Save.
    Private NotInheritable Class FileDialogAnswer
        Implements IDisposable
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Public Sub New(file As String)
            ' The timer polls for a form with a "File name:" label. It stops on the first one
            ' found, so a single instance answers exactly one dialog.
            AddHandler _timer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) All(x).Any(Function(c) c.Text = "File name:")).ToList()
                                            _timer.Stop()
                                            Dim label = All(f).First(Function(c) c.Text = "File name:")
                                            ' The combo box nearest the label vertically is taken
                                            ' as the file name box, and the path is typed into it.
                                            All(f).OfType(Of ComboBox)().OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First().Text = file
                                            ' The first Save or Open button is pressed, accepting
                                            ' the typed name.
                                            All(f).OfType(Of System.Windows.Forms.Button)().First(Function(c) c.Text = "Save" OrElse c.Text = "Open").PerformClick()
                                        Next
                                    End Sub
            _timer.Start()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Runs one statement and returns the first column of the first row, or Nothing. It opens the
    ''' seed by default, or a project database when file is given. Non-queries use it too.
    ''' </summary>
    Private Function Scalar(sql As String, Optional file As String = Nothing) As Object
        Using cn As New SqliteConnection("Data Source=" & If(file, _file)), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' Project Defaults: save the user's settings under a name, restore them after a change, delete the name.
    <Fact>
    Public Sub ProjectDefaults_SaveRestoreAndDeleteANamedSet()
        ' Defaults rows are stored per user, so the seeded rows carry the current Windows user
        ' name.
        Dim user = Environment.UserName
        Exec("INSERT INTO [Defaults] (Category, Setting, Value, Name, [User]) VALUES ('SheetExtract', 'Border', 'B-1', 'ALIGNDB', '" & user & "')",
             "INSERT INTO [Defaults] (Category, Setting, Value, Name, [User]) VALUES ('AlignDBDefaults', 'DefaultProjNo', '32617', 'ALIGNDB', '" & user & "')")
        Dim sm = BehindTheGate()
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Project Defaults"))
            Dim pd = Opened(Of Skyline.BSD_Defaults)()
            Dim name = Ctl(Of TextEdit)(pd, "tbName")
            name.Text = "Set A"
            ' Saving under "Set A" stores the name as SET A. It copies only the SheetExtract row,
            ' so one row carries that name. The AlignDBDefaults row is left out, as a later test
            ' shows.
            Click(Ctl(Of Control)(pd, "cmdSave"))
            Assert.Equal("B-1", CStr(Scalar("SELECT Value FROM Defaults WHERE Name = 'SET A' AND Category = 'SheetExtract' AND Setting = 'Border'")))
            Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM Defaults WHERE Name = 'SET A'")))

            Exec("UPDATE [Defaults] SET Value = 'B-2' WHERE Name = 'ALIGNDB' AND Setting = 'Border'")
            name.Text = "Set A"
            ' Restore copies the named set back over the user's ALIGNDB rows, undoing the B-2
            ' change.
            Click(Ctl(Of Control)(pd, "cmdRestore"))
            Assert.Equal("B-1", CStr(Scalar("SELECT Value FROM Defaults WHERE Name = 'ALIGNDB' AND Setting = 'Border' AND [User] = '" & user & "'")))

            name.Text = "Set A"
            Click(Ctl(Of Control)(pd, "cmdDelete"))
            Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM Defaults WHERE Name = 'SET A'")))
            ' After the delete only the two seeded ALIGNDB rows remain, and the name grid lists
            ' only ALIGNDB.
            Assert.Equal(2L, CLng(Scalar("SELECT count(*) FROM Defaults")))
            Dim names = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(pd, "GridControlName").DataSource, DataTable)
            Assert.Equal({"ALIGNDB"}, names.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
            Assert.Equal({"Done!", "Settings Restored!", "1 records have been deleted!"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
    End Sub
    ''' <summary>
    ''' Reads a property by name, public or not, from a form whose controls are not reached by Ctl.
    ''' </summary>
    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Return CType(o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)
    End Function

    ' Selects only the grid row whose ImportID is id.
    Private Shared Sub SelectImport(view As DevExpress.XtraGrid.Views.Grid.GridView, id As Integer)
        ' Selection is cleared first, so exactly one row is selected. Single throws unless exactly
        ' one visible row has that ImportID.
        view.ClearSelection()
        view.SelectRow(Enumerable.Range(0, view.RowCount).Single(Function(h) CInt(view.GetRowCellValue(h, "ImportID")) = id))
    End Sub

    ' Manage Imported Data: the Import/SC_ tables with the project's row counts, one table (its code holding a
    ' space) shown, the Active toggle and the deletes written through to the table and to IMPORT.
    <Fact>
    Public Sub ManageImportedData_ListsShowsTogglesAndDeletes()
        ' The code "Oak Tree" has a table whose name holds a space. IMPORT rows 1 to 3 belong to
        ' project 1 and row 4 to project 2, and REFTABLE points each row at its code table, at
        ' IMPORT-NOCODE, or at nothing.
        Exec("CREATE TABLE [SC_OAK TREE] ([ImportID] LONG, [ProjID] LONG, [PT] TEXT(255), [Active] YESNO DEFAULT 0)",
             "INSERT INTO [Code] (Code, ProjID, EntityType) VALUES ('Oak Tree', 1, 'Point')",
             "INSERT INTO [IMPORT] (IMPORTID, ProjID, PT, REFTABLE, Active, FileName) VALUES (1, 1, 'P1', 'SC_OAK TREE', -1, 'survey.txt'), (2, 1, 'P2', 'SC_OAK TREE', -1, 'survey.txt'), (3, 1, 'P3', 'IMPORT-NOCODE', -1, 'more.txt'), (4, 2, 'Q1', '', -1, 'survey.txt')",
             "INSERT INTO [SC_OAK TREE] (ImportID, ProjID, PT, Active) VALUES (1, 1, 'P1', -1), (2, 1, 'P2', -1)",
             "INSERT INTO [IMPORT-NOCODE] (IMPORTID, ProjID, PT) VALUES (3, 1, 'P3')")
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Manage Imported Data"))
            Dim md = Opened(Of Skyline.BSD_ManageImportedData)()
            Dim list = Member(Of ListBoxControl)(md, "lsttables")
            ' Each entry is the table name, five spaces and the project's row count. IMPORT counts
            ' 3, because Q1 belongs to project 2.
            Assert.Equal({"IMPORT     3", "IMPORT-NOCODE     1", "SC_OAK TREE     2"}, list.Items.Cast(Of Object)().Select(Function(i) i.ToString()).OrderBy(Function(x) x).ToArray())
            list.SelectedIndex = list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().StartsWith("SC_OAK TREE"))
            Dim view = Member(Of DevExpress.XtraGrid.Views.Grid.GridView)(md, "GridImportV")
            Assert.Equal(2, view.RowCount)

            Using New FileDialogAnswer(Path.Combine(_dir, "tree.xls"))
                ' The export is answered through the file dialog. The written xls file holds the
                ' grid's rows, P2 among them.
                Member(Of DevExpress.XtraBars.BarButtonItem)(md, "BtnExportXls").PerformClick()
            End Using
            Dim xls = File.ReadAllText(Path.Combine(_dir, "tree.xls"))
            Assert.Contains(">P2<", xls)
            Using New FileDialogAnswer(Path.Combine(_dir, "import.json"))
                Member(Of DevExpress.XtraBars.BarButtonItem)(md, "BarButtonItem2").PerformClick()
            End Using
            ' The JSON export holds project 1's IMPORT rows, from both code tables' sources, but
            ' not project 2's Q1.
            Dim json = File.ReadAllText(Path.Combine(_dir, "import.json"))
            Assert.Contains("""PT"":""P1""", json)
            Assert.Contains("""PT"":""P3""", json)
            Assert.DoesNotContain("Q1", json)
            ' The path's folder does not exist, so the export fails. The message box text names
            ' the missing folder.
            Using New FileDialogAnswer(Path.Combine(_dir, "gone", "import.json"))
                Member(Of DevExpress.XtraBars.BarButtonItem)(md, "BarButtonItem2").PerformClick()
            End Using
            Assert.Contains("gone", closer.Messages.Last())
            SelectImport(view, 1)
            ' Toggling row 1 turns it from -1 to 0 in both the code table and IMPORT, and leaves
            ' row 2 as it was.
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnSetActive").PerformClick()
            Assert.Equal(0L, CLng(Scalar("SELECT Active FROM [SC_OAK TREE] WHERE ImportID = 1")))
            Assert.Equal(0L, CLng(Scalar("SELECT Active FROM IMPORT WHERE IMPORTID = 1")))
            Assert.Equal(-1L, CLng(Scalar("SELECT Active FROM [SC_OAK TREE] WHERE ImportID = 2")))

            SelectImport(view, 2)
            ' Deleting row 2 removes its SC_ row and clears its REFTABLE in IMPORT, and the grid
            ' drops to one row.
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnDeleteSelection").PerformClick()
            Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM [SC_OAK TREE]")))
            Assert.Equal("", CStr(Scalar("SELECT REFTABLE FROM IMPORT WHERE IMPORTID = 2")))
            Assert.Equal(1, view.RowCount)

            ' Delete All hides the form and empties both code tables. One IMPORT row stays,
            ' matching the single row seeded for project 2.
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "BtnDeleteAll").PerformClick()
            Assert.False(md.Visible)
            Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM [SC_OAK TREE]")))
            Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM [IMPORT-NOCODE]")))
            Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM IMPORT")))
        End Using
    End Sub
    ' The switchboard's connection buttons (BSD_ConStr): a SQL Server connection in the next numbered slot,
    ' the default connection, an Access file picked in the dialog; no name saves nothing.
    <Fact>
    Public Sub ConnectionButtons_SaveToRegistryAndRelist()
        SaveSetting("AlignmentDB", "Startup", "DbaseDir", _dir & "/")
        SaveSetting("AlignmentDB", "Startup", "DbaseFile", "Skyline.mdb")
        ' Every saved Dbcon value is removed first, so the numbered slots start at 1 in this test.
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Skyline.BSD_ConStr.ConnectionKey, True)
            For Each v In key.GetValueNames().Where(Function(n) n.StartsWith("Dbcon"))
                key.DeleteValue(v)
            Next
        End Using
        Dim sm = BehindTheGate()
        Dim status = Ctl(Of Control)(sm, "lblStatus")
        Ctl(Of TextEdit)(sm, "tbConName").Text = "Field"
        Ctl(Of TextEdit)(sm, "tbServer").Text = "srv1"
        Ctl(Of TextEdit)(sm, "tbDatabase").Text = "line"
        Ctl(Of CheckEdit)(sm, "ceWinAuth").Checked = True
        Click(Button(sm, "Save SQL Connection"))
        Assert.Equal("Connection saved.", status.Text)
        ' With Windows authentication the SQL Server string uses Trusted_Connection. It goes into
        ' slot 1, named Field.
        Assert.Equal("driver={SQL Server};Server=srv1;Database=line;Trusted_Connection=True;", GetSetting("AlignmentDB", "Startup", "Dbcon1"))
        Assert.Equal("Field", GetSetting("AlignmentDB", "Startup", "Dbcon1_Name"))

        Ctl(Of TextEdit)(sm, "tbConName").Text = "Office"
        ' The default connection keeps its own name under Dbcon_Name rather than in a numbered
        ' slot.
        Click(Button(sm, "Save Default Connection"))
        Assert.Equal("Office", GetSetting("AlignmentDB", "Startup", "Dbcon_Name"))

        Ctl(Of TextEdit)(sm, "tbConName").Text = "Local"
        ' The Access file is taken from the dialog. Its driver string goes into the next free
        ' slot, 2.
        Using New FileDialogAnswer(_file)
            Click(Button(sm, "Save Access Connection"))
        End Using
        Assert.Equal("Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & _file, GetSetting("AlignmentDB", "Startup", "Dbcon2"))
        Dim listed = CType(Ctl(Of LookUpEdit)(sm, "cboConnections").Properties.DataSource, BindingSource).List.Cast(Of DataRowView)()
        ' The list shows the default connection first, then Skyline, then the numbered slots in
        ' order.
        Assert.Equal({"Office", "Skyline", "Field", "Local"}, listed.Select(Function(r) CStr(r("Name"))).ToArray())

        Ctl(Of TextEdit)(sm, "tbConName").Text = ""
        Using closer As New MessageBoxCloser()
            ' With no name nothing is saved. A message box and the status line say so, and slot 3
            ' stays empty, so GetSetting returns its "" default.
            Click(Button(sm, "Save SQL Connection"))
            Assert.Equal({"Cannot save connection"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
        Assert.Equal("Connection not saved.", status.Text)
        Assert.Equal("", GetSetting("AlignmentDB", "Startup", "Dbcon3_Name"))
    End Sub
    ' Choosing a saved Access connection (ODBC form) makes it the working database as the start takes the
    ' default one: checked, and its projects listed.
    <Fact>
    Public Sub SavedConnection_ChosenBecomesWorkingDatabase()
        Dim other = Path.Combine(_dir, "Other.mdb")
        File.Copy(_file, other)
        Exec("UPDATE [Project] SET Name = 'Line 0'")
        SaveSetting("AlignmentDB", "Startup", "DbaseDir", _dir & "/")
        SaveSetting("AlignmentDB", "Startup", "DbaseFile", "Skyline.mdb")
        SaveSetting("AlignmentDB", "Startup", "Dbcon1", "Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & other)
        SaveSetting("AlignmentDB", "Startup", "Dbcon1_Name", "Other")
        Dim sm = BehindTheGate()
        Assert.Equal("Line 0", CType(G("Prj"), BindingSource).Cast(Of DataRowView)().Single()("Name"))

        ' Choosing the saved string makes it both SeedDB and DwgDB, records its file name, and
        ' lists that file's projects.
        Ctl(Of LookUpEdit)(sm, "cboConnections").EditValue = GetSetting("AlignmentDB", "Startup", "Dbcon1")
        Assert.Equal(GetSetting("AlignmentDB", "Startup", "Dbcon1"), G("SeedDB"))
        Assert.Equal(G("SeedDB"), G("DwgDB"))
        Assert.Equal("Other.mdb", G("SeedFile"))
        Assert.Equal("15.1.0", G("CheckedVersion"))
        Assert.Equal("Line 1", CType(G("Prj"), BindingSource).Cast(Of DataRowView)().Single()("Name"))
    End Sub
    ' Add Code of an FT_Point code builds its feature table: Add Feature Row adds two rows that the grid shows.
    <Fact>
    Public Sub AddCode_FeaturePointCode_TakesFeatureRows()
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        ' Adding an FT_Point code builds its feature table. The status line confirms the add, and
        ' the new table can then be chosen in the feature lookup.
        Ctl(Of TextEdit)(sm, "tbCode").Text = "FT_HYDRANT"
        Ctl(Of ComboBoxEdit)(sm, "cbEntityType").EditValue = "FT_Point"
        Click(Button(sm, "Add Code"))
        Assert.Equal("Add Code: code added", Ctl(Of Control)(sm, "lblStatus").Text)
        Ctl(Of LookUpEdit)(sm, "cboFeatureTable").EditValue = "FT_HYDRANT"
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Add Feature Row"))
            Dim ap = Opened(Of Skyline.AddPointFeature)()
            ' Each station is typed and added in turn. Every add reports the table it wrote to.
            For Each sta In {"10", "20"}
                Ctl(Of TextEdit)(ap, "tbBegSta").Text = sta
                Click(Ctl(Of Control)(ap, "btnAdd"))
            Next
            ap.Close()
            Assert.Equal({"Added new record into FT_HYDRANT", "Added new record into FT_HYDRANT"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
        Assert.Equal(2, CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sm, "grdFeatures").DataSource, DataTable).Rows.Count)
    End Sub
    ' In the IMPORT view a row's REFTABLE decides what goes with it: its SC_ row, its IMPORT-NOCODE row, or
    ' nothing else; with no row chosen nothing is deleted.
    <Fact>
    Public Sub ManageImportedData_ImportViewDeletesFollowRefTable()
        ' IMPORT rows 1, 2 and 5 point at SC_TREE, row 3 at IMPORT-NOCODE, and row 4 at nothing.
        ' All belong to project 1, so the IMPORT view shows 5 rows.
        Exec("CREATE TABLE [SC_TREE] ([ImportID] LONG, [ProjID] LONG, [PT] TEXT(255), [Active] YESNO DEFAULT 0)",
             "INSERT INTO [IMPORT] (IMPORTID, ProjID, PT, REFTABLE, Active) VALUES (1, 1, 'P1', 'SC_TREE', -1), (2, 1, 'P2', 'SC_TREE', -1), (3, 1, 'P3', 'IMPORT-NOCODE', -1), (4, 1, 'P4', '', -1), (5, 1, 'P5', 'SC_TREE', -1)",
             "INSERT INTO [SC_TREE] (ImportID, ProjID, PT, Active) VALUES (1, 1, 'P1', -1), (2, 1, 'P2', -1), (5, 1, 'P5', -1)",
             "INSERT INTO [IMPORT-NOCODE] (IMPORTID, ProjID, PT) VALUES (3, 1, 'P3')")
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Manage Imported Data"))
            Dim md = Opened(Of Skyline.BSD_ManageImportedData)()
            Dim list = Member(Of ListBoxControl)(md, "lsttables")
            list.SelectedIndex = list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().StartsWith("IMPORT "))
            Dim view = Member(Of DevExpress.XtraGrid.Views.Grid.GridView)(md, "GridImportV")
            Assert.Equal(5, view.RowCount)

            ' With no row selected, Delete removes nothing and reports "No Item Selected!".
            view.ClearSelection()
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnDeleteSelection").PerformClick()
            Assert.Equal(5L, CLng(Scalar("SELECT count(*) FROM IMPORT")))

            ' A row with no REFTABLE toggles its IMPORT row alone, and the grid stays on IMPORT.
            SelectImport(view, 4)
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnSetActive").PerformClick()
            Assert.Equal(0L, CLng(Scalar("SELECT Active FROM IMPORT WHERE IMPORTID = 4")))

            SelectImport(view, 5)
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnSetActive").PerformClick()
            Assert.Equal(0L, CLng(Scalar("SELECT Active FROM SC_TREE WHERE ImportID = 5")))
            Assert.Equal(0L, CLng(Scalar("SELECT Active FROM IMPORT WHERE IMPORTID = 5")))
            ' The toggle keeps the grid on IMPORT, as the list says.
            Assert.Equal(5, view.RowCount)

            ' Refresh clears the pick and the grid with it, so a right-click or Delete then has no rows.
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnRefresh").PerformClick()
            Dim rows = Member(Of DevExpress.XtraGrid.GridControl)(md, "GridImport").Controls(0)
            ' The mouse and key handlers are protected, so they are invoked through reflection on
            ' the grid's first child control. After Refresh no rows are picked, so Delete removes
            ' nothing.
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(rows, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(rows, {New KeyEventArgs(Keys.Delete)})
            Assert.Equal(5L, CLng(Scalar("SELECT count(*) FROM IMPORT")))
            ' IMPORT is chosen again to refill the grid before picking rows 1, 3 and 4.
            list.SelectedIndex = list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().StartsWith("IMPORT "))
            view.ClearSelection()
            For Each id In {1, 3, 4}
                view.SelectRow(Enumerable.Range(0, view.RowCount).Single(Function(h) CInt(view.GetRowCellValue(h, "ImportID")) = id))
            Next
            Member(Of DevExpress.XtraBars.BarButtonItem)(md, "btnDeleteSelection").PerformClick()
            ' Deleting 1, 3 and 4 leaves IMPORT rows 2 and 5. Row 1's SC_TREE row goes and row 3's
            ' IMPORT-NOCODE row goes, while row 4 has nothing else to delete.
            Assert.Equal("2,5", CStr(Scalar("SELECT group_concat(IMPORTID) FROM (SELECT IMPORTID FROM IMPORT ORDER BY IMPORTID)")))
            Assert.Equal("2,5", CStr(Scalar("SELECT group_concat(ImportID) FROM (SELECT ImportID FROM SC_TREE ORDER BY ImportID)")))
            Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM [IMPORT-NOCODE]")))
            ' The five messages come from the empty delete, the two toggles, the Delete key after
            ' Refresh, and the final delete, in that order.
            Assert.Equal({"No Item Selected!", "Change Active status done. Please rescan sub code to reflect the changes. IMPORT!", "Change Active status done. Please rescan sub code to reflect the changes. IMPORT!", "No Item Selected!", "Delete records done in IMPORT!"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
    End Sub
    ' NewProject's OK: a name already in the seed or a missing description keeps it off; a seed held open
    ' elsewhere, or a projection number that is not a whole number, stops the save with nothing written.
    <Fact>
    Public Sub NewProject_RefusesTakenNameAndLockedSeed()
        G("SeedPath") = _dir & "/\" : G("SeedFile") = "Skyline.mdb" : G("SeedExt") = ".mdb"
        G("DbaseDir") = G("SeedPath") : G("DbaseFile") = "Skyline.mdb"
        Dim sm = BehindTheGate()
        Click(Button(sm, "New Project"))
        Dim np = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "NewProject")
        Dim ok = Ctl(Of Control)(np, "cmdOK")
        Ctl(Of TextEdit)(np, "tbDesc").Text = "a line"
        Ctl(Of TextEdit)(np, "tbName").Text = "Line 1"
        Assert.False(ok.Enabled)
        Ctl(Of TextEdit)(np, "tbName").Text = "Line 3"
        Assert.True(ok.Enabled)
        Ctl(Of TextEdit)(np, "tbDesc").Text = ""
        Assert.False(ok.Enabled)
        Ctl(Of TextEdit)(np, "tbDesc").Text = "a line"

        ' FileShare.None holds the seed exclusively, so the project database cannot be created and
        ' one message explains why.
        Using lock As New FileStream(_file, FileMode.Open, FileAccess.ReadWrite, FileShare.None), closer As New MessageBoxCloser()
            Click(ok)
            Assert.Equal({"Unable to Open Seed Exclusively! Cannot Create Project Database!"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
        ' A projection number that is not a whole number stops the save. The message names the
        ' text UTM.
        Ctl(Of TextEdit)(np, "tbProjNo").Text = "UTM"
        Using closer As New MessageBoxCloser()
            Click(ok)
            Assert.Contains("UTM", closer.Messages.Single())
        End Using
        Assert.True(np.Visible)
        Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM Project WHERE Name = 'Line 3'")))
    End Sub
    ' Project Defaults refuses a save with no name and a restore or delete of a name that isn't there.
    <Fact>
    Public Sub ProjectDefaults_NoNameOrUnknownNameChangesNothing()
        Exec("INSERT INTO [Defaults] (Category, Setting, Value, Name, [User]) VALUES ('SheetExtract', 'Border', 'B-1', 'ALIGNDB', '" & Environment.UserName & "')")
        Dim sm = BehindTheGate()
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Project Defaults"))
            Dim pd = Opened(Of Skyline.BSD_Defaults)()
            Dim name = Ctl(Of TextEdit)(pd, "tbName")
            ' An empty name is refused, and so are a restore and a delete of a name with no rows.
            ' The single seeded row is untouched.
            name.Text = ""
            Click(Ctl(Of Control)(pd, "cmdSave"))
            name.Text = "Nope"
            Click(Ctl(Of Control)(pd, "cmdRestore"))
            name.Text = "Nope"
            Click(Ctl(Of Control)(pd, "cmdDelete"))
            Dim texts = closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray()
            Assert.Equal(3, texts.Length)
            Assert.Equal("Error:  No Name Specified!", texts(0))
            Assert.All(texts.Skip(1), Sub(t) Assert.StartsWith("Error: The name 'Nope' doesn't exist", t))
        End Using
        Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM Defaults")))
    End Sub
    ' Project Defaults: a save when the user's only category is the skipped AlignDBDefaults tells so and saves nothing.
    <Fact>
    Public Sub ProjectDefaults_SaveWithOnlyAlignDBDefaultsSavesNothing()
        ' Only an AlignDBDefaults row exists for this user. Save skips that category, finds
        ' nothing to copy, and writes no row.
        Exec("INSERT INTO [Defaults] (Category, Setting, Value, Name, [User]) VALUES ('AlignDBDefaults', 'DefaultProjNo', '32617', 'ALIGNDB', '" & Environment.UserName & "')")
        Dim sm = BehindTheGate()
        Using closer As New MessageBoxCloser()
            Click(Button(sm, "Project Defaults"))
            Dim pd = Opened(Of Skyline.BSD_Defaults)()
            Ctl(Of TextEdit)(pd, "tbName").Text = "Set B"
            Click(Ctl(Of Control)(pd, "cmdSave"))
            Assert.Equal({"Error:  No settings found for the current user!"}, closer.Messages.Select(Function(m) m.Split("|"c)(0)).ToArray())
        End Using
        Assert.Equal(1L, CLng(Scalar("SELECT count(*) FROM Defaults")))
    End Sub
End Class
