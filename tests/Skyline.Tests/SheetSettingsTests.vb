Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors
Imports AcadHost

' The sheet-settings sub-forms (frmSymbols' buttons) and the data-entry forms (the switchboard's buttons) behind the
' licence gate: a project, a centerline with points, a group with two sheets.
<Collection("Skyline globals")>
Public Class SheetSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' The Skyline assembly, found through a type it contains; G looks up Skyline_Globals in it by
    ''' name.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.frmSymbols).Assembly
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own folder and database
    ''' file, and Dispose can delete the whole folder.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_sheetsettings_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String
    Private ReadOnly _cs As String

    ''' <summary>
    ''' Reads or writes a public shared member of Skyline_Globals by name, trying a field first and
    ''' then a property. GetType throws if the module is absent. A name matching neither makes
    ''' GetProperty return Nothing, so the access fails with a NullReferenceException instead of
    ''' doing nothing.
    ''' </summary>
    Private Shared Property G(name As String) As Object
        Get
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            Return If(f IsNot Nothing, f.GetValue(Nothing), m.GetProperty(name).GetValue(Nothing))
        End Get
        Set(value As Object)
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            If f IsNot Nothing Then f.SetValue(Nothing, value) Else m.GetProperty(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' Every test starts from this state: project 1, centerline 1 with four points, group 1 with
    ''' two sheets, one text style and one wet type. The globals point at that file and are set as
    ''' licensed.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' The path MakeSeed returns is the file that Exec and Rows open through SQLite.
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        ' The application's own connection string names the same Skyline.mdb in _dir, while the
        ' test side reaches the file directly through SQLite.
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' Seed data the assertions count on. PID 1–3 are centerline points (Type 0) with
        ' deflections 0, 5 and 12, and PID 4 is Type 1 with 7. Every StaDisplay is 1. Sheets SHT-1
        ' and SHT-2 cover stations 0–100 and 100–200 of group 1.
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (PID, AID, Type, Station, StaDisplay, desc, x, Y, z, DefAngle, offset, Bulge) VALUES " &
             "(1, 1, 0, 0, 1, 'BEGIN', 0, 0, 0, 0, 0, 0), (2, 1, 0, 100, 1, 'PI 1', 100, 0, 0, 5, 0, 0), (3, 1, 0, 200, 1, 'PI 2', 200, 50, 0, 12, 0, 0), (4, 1, 1, 250, 1, 'FENCE', 250, 50, 0, 7, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)",
             "INSERT INTO [Sheet] (SID, SheetNo, GroupID, AID, Beg_Sta, End_Sta, DWGName, dwgno) VALUES (1, 1, 1, 1, 0, 100, 'SHT-1', '1'), (2, 2, 1, 1, 100, 200, 'SHT-2', '2')",
             "INSERT INTO [TSYMTable] (TSYMID, Name, ProjID, Class, Height, Heightacad, Angle) VALUES (1, 'Standard', 1, 0, 0.1, 0, 0)",
             "INSERT INTO [Wet_Type] (Description, ProjID) VALUES ('Marsh', 1)")
        ' Closes the shared global ADODB connection if it is open, so the forms begin with it
        ' closed.
        CloseDb()
        ' Every database global points at the one seeded file. The IDs match the seeded project,
        ' alignment and group, so forms that filter by them see the seeded rows.
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = _cs : G("SeedDB") = _cs : G("DwgDB") = _cs
        G("licenseType") = CShort(0) : G("_isLicensed") = True
        G("ProjectID") = 1L : G("alignID") = 1L : G("GroupID") = 1L
        HostSession.EchoToConsole = False
        HostSession.NewSession()
    End Sub

    ''' <summary>
    ''' Undoes the constructor: it disposes every form the test left open and closes the global
    ''' connection. It resets the globals to empty paths, project -1, zero ids and unlicensed, so
    ''' the next test in the collection starts from the same point.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList snapshots OpenForms first, because disposing a form removes it from the
        ' collection being enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L : G("_isLicensed") = False
        ' Deleting the folder can fail while a handle on the file is still open; the error is
        ' swallowed so cleanup does not fail the test.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs each statement in the order given on one new SQLite connection, each as its own command
    ''' and with no transaction. If one throws, the statements before it stay applied and the rest
    ''' are not run.
    ''' </summary>
    Private Sub Exec(ParamArray sqls() As String)
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            For Each q In sqls
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = q
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reads the whole result into memory, one Object array per row sized to the column count; a
    ''' query with no rows gives an empty list. Values come back as the SQLite provider types them,
    ''' which is why callers convert with CStr, CDbl or CLng.
    ''' </summary>
    Private Function Rows(sql As String) As List(Of Object())
        Dim l As New List(Of Object())
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim v(r.FieldCount - 1) As Object
                        r.GetValues(v)
                        l.Add(v)
                    End While
                End Using
            End Using
        End Using
        Return l
    End Function

    ''' <summary>
    ''' Returns the first column of the first row. On an empty result the (0) index throws, so it is
    ''' used only for queries that return a row, such as COUNT(*), or for rows the test has just
    ''' written.
    ''' </summary>
    Private Function Scalar(sql As String) As Object
        Return Rows(sql)(0)(0)
    End Function

    ''' <summary>
    ''' Closing an ADODB connection that is already closed raises an error, hence the state check.
    ''' Tests compare State with 0, the value of adStateClosed, to show that a form closed the
    ''' connection after use.
    ''' </summary>
    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    ' Closes each message box shown while it runs with the given answer, and keeps its strings.
    Private NotInheritable Class Answering
        Implements IDisposable
        ''' <summary>
        ''' One entry per box closed, in the order they closed. Each entry is all of the box's
        ''' private string fields joined with "|", so Assert.Contains can match the message text
        ''' without knowing which field holds it.
        ''' </summary>
        Public ReadOnly Messages As New List(Of String)
        Public Answer As DialogResult
        ''' <summary>
        ''' A Windows Forms timer fires on the UI thread and keeps firing inside a modal dialog's
        ''' message loop. That is what lets Tick close a box that the clicked button is still
        ''' waiting on.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Public Sub New(Optional answer As DialogResult = DialogResult.OK)
            Me.Answer = answer
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        ''' <summary>
        ''' Matches forms whose type name contains "MessageBox". The DialogResult set before Close
        ''' is the answer the code that showed the box receives, e.g. Yes to replace a duplicate
        ''' station.
        ''' </summary>
        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
                Messages.Add(String.Join("|", texts))
                f.DialogResult = Answer
                f.Close()
            Next
        End Sub
        ''' <summary>
        ''' Only stops the timer: a box shown after the Using block ends is not answered and holds
        ''' the test up.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' LastOrDefault gives the form of that type opened most recently, or Nothing if none is open,
    ''' so a click that opened nothing fails at the caller's next member access.
    ''' </summary>
    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>
    ''' Searches the whole control tree. Single throws when the name is missing or appears more than
    ''' once, so the name must be unique under owner.
    ''' </summary>
    Private Shared Function C(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ' A designer member (grid views, menu items) that is not in the control tree.
    Private Shared Function M(Of T)(owner As Object, name As String) As T
        ' Tries a property first, then a field, public or not. If neither exists, GetField returns
        ' Nothing and the call throws.
        Dim p = owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' Clicks a button found in the control tree, or through its designer member when the tree has
    ''' no single match, then pumps messages. PerformClick runs the handler synchronously, so any
    ''' box the handler shows modally must be answered by an Answering block already running.
    ''' </summary>
    Private Shared Sub Click(owner As Control, name As String)
        ' Band pages stay off frmSymbols' tab strip until their band is on: their buttons are reached by field.
        Dim found = owner.Controls.Find(name, True)
        ' The cast to IButtonControl throws if the member found is not a button.
        CType(If(found.Length = 1, found(0), M(Of Control)(owner, name)), IButtonControl).PerformClick()
        Application.DoEvents()
    End Sub

    ' Focus leaving an editor, as a user tabs away.
    Private Shared Sub Leave(c As Control)
        ' OnLeave is protected, so reflection raises the Leave event directly. This works even
        ' when the form is not the active one and no real focus change would happen.
        GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    ' The band's Draw switch puts its settings page on the tab strip; the user then picks that tab.
    Private Shared Sub ShowBand(f As Skyline.frmSymbols, switchName As String, pageName As String)
        ' The switch is set before its page is selected, because the page's Parent is cast to the
        ' tab control on the next lines.
        C(Of CheckEdit)(f, switchName).Checked = True
        Dim pg = M(Of DevExpress.XtraTab.XtraTabPage)(f, pageName)
        CType(pg.Parent, DevExpress.XtraTab.XtraTabControl).SelectedTabPage = pg
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads a stored setting back under "AlignmentDB", section and key, so tests can check what a
    ''' form saved.
    ''' </summary>
    Private Shared Function Setting(section As String, key As String) As Object
        Return New Skyline.BSD_Settings().GetSettings("AlignmentDB", section, key, "<none>")
    End Function

    ''' <summary>
    ''' Shows frmSymbols modelessly and pumps messages, so its controls are built and loaded before
    ''' the test touches them.
    ''' </summary>
    Private Shared Function OpenSheets() As Skyline.frmSymbols
        Dim f As New Skyline.frmSymbols
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' What ValidateLicense does after a successful check-out, then the user picks the project and centerline.
    Private Shared Function Switchboard() As Skyline.SkylineMain
        ' The login form must be open once the switchboard is shown, or Opened returns Nothing and
        ' the Close call throws; the steps after it run in a licensed start-up's order.
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        Opened(Of Skyline.LoginForm)().Close()
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        ' The first project and then the first alignment are picked from the DataSets the
        ' switchboard keeps in the globals, in the order a user picks them.
        sm.CboProj.EditValue = CType(G("Projects"), DataSet).Tables("Project").Rows(0)("ProjID")
        C(Of LookUpEdit)(sm, "cboAlign").EditValue = CType(G("Alignments"), DataSet).Tables("Alignment").Rows(0)("AID")
        Application.DoEvents()
        Return sm
    End Function

    ' The user turns to the switchboard's page that holds the button, then clicks it.
    Private Shared Sub SwitchboardButton(sm As Skyline.SkylineMain, caption As String)
        ' The caption must match exactly one SimpleButton anywhere in the switchboard.
        Dim b = All(sm).OfType(Of SimpleButton)().Single(Function(sb) sb.Text = caption)
        ' Collects the enclosing tab pages and navigation pages from the button outward, inserting
        ' each at the front so the list runs outermost first. Selecting in that order makes each
        ' container current before the page inside it is chosen.
        Dim pages As New List(Of Control)
        Dim x As Control = b
        Do While x.Parent IsNot Nothing
            If TypeOf x Is DevExpress.XtraBars.Navigation.NavigationPageBase OrElse TypeOf x Is TabPage Then pages.Insert(0, x)
            x = x.Parent
        Loop
        For Each pg In pages
            ' A standard TabPage is chosen through SelectedTab; a navigation page through a
            ' late-bound SelectedPage on its parent, which takes the page object.
            If TypeOf pg Is TabPage Then CType(pg.Parent, TabControl).SelectedTab = CType(pg, TabPage) Else CallByName(pg.Parent, "SelectedPage", CallType.Let, pg)
            Application.DoEvents()
        Next
        b.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Depth-first walk of every descendant; each control is yielded before its own descendants.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    <Fact>
    Public Sub BOMOrder_MoveUpExcludeAndSave()
        ' Four materials; TEE's BOMOrder of -1 marks it excluded. The stored "PIPE!" is listed in
        ' the grid as "PIPE".
        Exec("INSERT INTO [MatDesc] (MatKey, MatDesc, MatCategory, BOMOrder) VALUES (1, 'PIPE!', 'Pipe', 1), (2, 'VALVE', 'Valve', 2), (3, 'ELBOW', 'Fitting', 3), (4, 'TEE', 'Fitting', -1)")
        Dim sheets = OpenSheets()
        ShowBand(sheets, "CbEventFeaturesDraw", "pageEventFeatures")
        Click(sheets, "btnSetBOMOrder")
        Dim f = Opened(Of Skyline.frmBOMOrder)()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "gvMatDesc")
        ' The excluded TEE (-1) sorts first, the rest in their order.
        Assert.Equal({"TEE", "PIPE", "VALVE", "ELBOW"}, Enumerable.Range(0, gv.DataRowCount).Select(Function(i) CStr(gv.GetDataRow(i)("Description"))))
        Assert.True(CBool(gv.GetDataRow(0)("Exclude")))
        ' Row 3 is ELBOW. Moving it up puts it above VALVE and focus follows to row 2, giving TEE,
        ' PIPE, ELBOW, VALVE.
        gv.FocusedRowHandle = 3
        Click(f, "btnMoveUp")
        Assert.Equal(2, gv.FocusedRowHandle)
        ' Swaps the exclusions: TEE is now counted and PIPE excluded. Saving then numbers the
        ' counted rows 1, 2, 3 in grid order and writes -1 for the excluded one.
        gv.GetDataRow(0)("Exclude") = False
        gv.GetDataRow(1)("Exclude") = True
        Using box As New Answering()
            Click(f, "btnUpdateClose")
            Assert.Contains("Update succefully!", box.Messages.Single())
        End Using
        ' TEE 1, PIPE excluded, ELBOW 2, VALVE 3.
        Assert.Equal({-1L, 3L, 2L, 1L}, Rows("SELECT BOMOrder FROM MatDesc ORDER BY MatKey").Select(Function(r) CLng(r(0))))
        ' 0 is adStateClosed: the form leaves the shared connection closed after saving.
        Assert.Equal(0, CType(G("globalDbs"), ADODB.Connection).State)
    End Sub

    <Fact>
    Public Sub BOMOrder_MoveDownOnAnEmptyListDoesNothing()
        ' The seed has no MatDesc rows, so the grid is empty. Moving down with no rows must not
        ' throw or add a row.
        Dim sheets = OpenSheets()
        ShowBand(sheets, "CbEventFeaturesDraw", "pageEventFeatures")
        Click(sheets, "btnSetBOMOrder")
        Dim f = Opened(Of Skyline.frmBOMOrder)()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "gvMatDesc")
        Assert.Equal(0, gv.DataRowCount)
        Click(f, "btnMoveDown")
        Assert.Equal(0, gv.DataRowCount)
    End Sub

    ' A depth-of-cover feature table with its attributes, as a graph view reads it.
    Private Sub SeedDepthFeature()
        ' Two categories are seeded, and the one with MATEvent 2 names FT_DOC. Its depths of 3.5,
        ' 48.2 and 30 give the 3.5000 to 48.2000 range that Calc shows.
        Exec("INSERT INTO [MatCategory] (MatCategory, MATEvent, MATCode) VALUES ('Depth of Cover', 2, 'FT_DOC'), ('Pipe', 1, 'PIPE')",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display, Required) VALUES ('FT_DOC', 1, 'Station', 'NUMBER', 0, 0), ('FT_DOC', 2, 'Depth', 'NUMBER', 1, 0), ('FT_DOC', 3, 'Crew', 'TEXT', 0, 0)",
             "CREATE TABLE [FT_DOC] (FTID INTEGER PRIMARY KEY AUTOINCREMENT, AID LONG, Station DOUBLE, Depth DOUBLE, Crew TEXT COLLATE NOCASE)",
             "INSERT INTO [FT_DOC] (AID, Station, Depth, Crew) VALUES (1, 10, 3.5, 'A'), (1, 20, 48.2, 'B'), (1, 30, 30, 'A')")
    End Sub

    ''' <summary>
    ''' Graph views open from the user-defined band's page of frmSymbols, so that band is switched
    ''' on first.
    ''' </summary>
    Private Shared Function OpenGraphView() As Skyline.frmGraphView
        Dim sheets = OpenSheets()
        ShowBand(sheets, "CbUserBandsDraw", "pageUserDefined")
        Click(sheets, "cmdGraphView")
        Return Opened(Of Skyline.frmGraphView)()
    End Function

    <Fact>
    Public Sub GraphView_AddUpdateCalculateDeleteAndSaveOnClose()
        SeedDepthFeature()
        Dim f = OpenGraphView()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "lstGView")
        ' Of the two seeded categories, the feature list offers a single entry.
        Assert.Equal(1, CType(C(Of LookUpEdit)(f, "cboFeature").Properties.DataSource, DataTable).Rows.Count)

        C(Of TextEdit)(f, "tbName").Text = "DOC"
        C(Of CheckEdit)(f, "optLine").Checked = True
        C(Of LookUpEdit)(f, "cboFeature").EditValue = "FT_DOC"
        C(Of LookUpEdit)(f, "cboStation").EditValue = "Station"
        C(Of LookUpEdit)(f, "cboData").EditValue = "Depth"
        C(Of TextEdit)(f, "tbMin").Text = "0"
        C(Of TextEdit)(f, "tbMax").Text = "40"
        ' The Y axis box takes the number of divisions the spacing splits the range into.
        C(Of ComboBoxEdit)(f, "cboYAxis").Text = "10"
        ' No graph view in the list yet: Update has no row to write and says why.
        Using box As New Answering()
            Click(f, "cmdUpdate")
            Assert.Contains("Either BOF or EOF is True", box.Messages.Single())
        End Using
        ' The failed Update wrote nothing. Add then creates the row from the typed fields, with
        ' range max 40 and 10 Y-axis divisions.
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM GVTable")))
        Click(f, "cmdAdd")
        Assert.Equal({"DOC", "FT_DOC", "Station", "Depth", "40", "10"}, Rows("SELECT Name, Feature, StationCol, DataCol, RangeMax, YAxis FROM GVTable").Single().Select(Function(v) CStr(v)))
        Assert.Equal(1, gv.DataRowCount)

        ' The focused grid row is the one Update rewrites.
        gv.FocusedRowHandle = 0
        C(Of TextEdit)(f, "tbName").Text = "DOC 2"
        Click(f, "cmdUpdate")
        Assert.Equal("DOC 2", Scalar("SELECT Name FROM GVTable"))

        ' The data range of the chosen column.
        C(Of LookUpEdit)(f, "cboData").EditValue = "Depth"
        Click(f, "cmdCalc")
        ' Calc takes the minimum and maximum of the chosen Depth column, 3.5 and 48.2, and shows
        ' them with four decimals.
        Assert.Equal("48.2000", C(Of TextEdit)(f, "tbActualMax").Text)
        Assert.Equal("3.5000", C(Of TextEdit)(f, "tbActualMin").Text)
        ' User datums come from frmDatums: the box locks and the button opens.
        C(Of CheckEdit)(f, "cbUserDatum").Checked = True
        Assert.False(C(Of TextEdit)(f, "tbUserDatum").Enabled)
        Using box As New Answering()
            ' The warning appears, and the datum form still opens once it is answered.
            Click(f, "cmdDatums")
            Assert.Contains("You have to Execute sheets first!", box.Messages.Single())
        End Using
        Assert.NotNull(Opened(Of Skyline.frmDatums)())

        ' Delete asks for confirmation exactly once, and OK lets it remove the row.
        Using box As New Answering(DialogResult.OK)
            Click(f, "cmdDelete")
            Assert.Single(box.Messages)
        End Using
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM GVTable")))

        ' Closing saves the form's fields to the GraphExtract settings: tbMax still holds 40 and
        ' the user-datum box stays checked.
        Click(f, "cmdClose")
        Assert.Equal("40", Setting("GraphExtract", "RangeMax"))
        Assert.Equal(True, Setting("GraphExtract", "cbUserDatum"))
    End Sub

    <Fact>
    Public Sub Datums_SaveWithNoGraphViewChosen_ChangesNothing()
        ' Graph view 7 has datum 10 on sheet 1. Nothing is selected in the graph-view list, so
        ' saving 15 must leave that datum at 10.
        Exec("INSERT INTO [GVTable] (GVID, Name) VALUES (7, 'DOC')", "INSERT INTO [Datum] (SID, REFTABLE, RefTable_ID, Datum) VALUES (1, 'GVTable', 7, 10)")
        Dim f As New Skyline.frmDatums
        f.Show()
        Application.DoEvents()
        Assert.Equal(-1, C(Of ListBoxControl)(f, "lbgv").SelectedIndex)
        C(Of TextEdit)(f, "tbDatum").Text = "15"
        Click(f, "cmdsave")
        Assert.Equal(10.0, CDbl(Scalar("SELECT Datum FROM Datum")))
    End Sub

    <Fact>
    Public Sub Datums_SetForOneSheetOrAllSheets()
        ' One complete graph view, id 7, with datum 10 on sheet 1 and 12 on sheet 2. The datum
        ' form is reached through the graph view form, as a user would reach it.
        Exec("INSERT INTO [GVTable] (GVID, Name, GVType, Feature, StationCol, DataCol, RangeMin, RangeMax, ObjSize, ObjLayer, ObjType, MLSize, VScale, DrawGrid, MNGridLnsNo, StationFont, " &
             "StationLayer, StationSize, StationAngle, GridVertSpcMJ, GridHorSpcMN, GridLayerMJ, GridLayerMN, showstations, TogUserDatum, inverty, UserDatum, YAxis) VALUES " &
             "(7, 'DOC', 0, 'FT_DOC', 'Station', 'Depth', '0', '40', '0.01', 'OBJECT', 'CROSS', '0.08', '200', -1, '1', 'romans', 'TEXT', '0.09', '0', '10', '10', 'GRID1', 'GRID2', -1, -1, 0, '5', 'Left')",
             "INSERT INTO [Datum] (SID, REFTABLE, RefTable_ID, Datum) VALUES (1, 'GVTable', 7, 10), (2, 'GVTable', 7, 12)")
        Dim gvForm = OpenGraphView()
        C(Of CheckEdit)(gvForm, "cbUserDatum").Checked = True
        Click(gvForm, "cmdDatums")
        Dim f = Opened(Of Skyline.frmDatums)()
        Dim sheets = C(Of ComboBoxEdit)(f, "cbSheets")
        Dim lbgv = C(Of ListBoxControl)(f, "lbgv")
        ' The sheet names are the DWGName of the group's two sheets, followed by an All entry.
        Assert.Equal({"SHT-1", "SHT-2", "All"}, sheets.Properties.Items.Cast(Of Object).Select(Function(o) CStr(o)))

        sheets.SelectedIndex = 0
        lbgv.SelectedIndex = 0
        ' SHT-1 with graph view 7 shows its own datum, 10, and saving 15 changes only SID 1.
        Assert.Equal("10", C(Of TextEdit)(f, "tbcurrentdatum").Text)
        C(Of TextEdit)(f, "tbDatum").Text = "15"
        Click(f, "cmdsave")
        Assert.Equal({15.0, 12.0}, Rows("SELECT Datum FROM Datum ORDER BY SID").Select(Function(r) CDbl(r(0))))

        sheets.SelectedIndex = 2
        lbgv.SelectedIndex = 0
        ' All sheets with different datums (15 and 12) shows "Varies per Sht."; saving then writes
        ' 20 to every sheet.
        Assert.Equal("Varies per Sht.", C(Of TextEdit)(f, "tbcurrentdatum").Text)
        C(Of TextEdit)(f, "tbDatum").Text = "20"
        Click(f, "cmdsave")
        Assert.Equal({20.0, 20.0}, Rows("SELECT Datum FROM Datum ORDER BY SID").Select(Function(r) CDbl(r(0))))
    End Sub

    <Fact>
    Public Sub StationFilters_TurnLabelsOffAndFilterByDeflection()
        Dim sheets = OpenSheets()
        ShowBand(sheets, "CBStationingDraw", "pageStationing")
        Click(sheets, "CmdStationFilters")
        ' Opening the filters hides frmSymbols until Done is clicked.
        Assert.False(sheets.Visible)
        Dim f = Opened(Of Skyline.FormFilters)()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "GridView1")
        ' All four seeded points are listed.
        Assert.Equal(4, gv.DataRowCount)

        gv.ClearSelection()
        ' Row 1 is PID 2 (PI 1). Display Off sets only its StaDisplay to 0, and the global
        ' connection ends up closed again.
        gv.SelectRow(1)
        M(Of ToolStripMenuItem)(f, "DiplayOffToolStripMenuItem").PerformClick()
        Assert.Equal({1.0, 0.0, 1.0, 1.0}, Rows("SELECT StaDisplay FROM Point ORDER BY PID").Select(Function(r) CDbl(r(0))))
        Assert.Equal(0, CType(G("globalDbs"), ADODB.Connection).State)

        ' Only centerline points (Type 0) turning more than 2 and less than 10 degrees.
        C(Of SpinEdit)(f, "TeDef1").EditValue = 10D
        C(Of SpinEdit)(f, "TeDef2").EditValue = 2D
        Click(f, "cmdDeffilter")
        Assert.Equal(1, gv.DataRowCount)
        Assert.Equal("PI 1", CStr(gv.GetDataRow(0)("Desc")))
        ' The same button toggles the filter off and brings back all four rows.
        Click(f, "cmdDeffilter")
        Assert.Equal(4, gv.DataRowCount)

        Click(f, "cmdDone")
        Assert.True(sheets.Visible)
    End Sub

    <Fact>
    Public Sub PITable_SavesLayoutAndRefreshesTextStyles()
        Dim sheets = OpenSheets()
        ShowBand(sheets, "CbPIBandDraw", "pagePI")
        Click(sheets, "CmdInsertTablepi")
        Dim f = Opened(Of Skyline.PI_table_Form)()
        ' A fresh title each run, so a value already stored under PITable1 cannot make the setting
        ' assertions pass.
        Dim title = "Station " & Guid.NewGuid().ToString("N").Substring(0, 6)
        C(Of ComboBoxEdit)(f, "cbColumn1").Text = title
        C(Of SpinEdit)(f, "seColumn").Text = "4"
        C(Of LookUpEdit)(f, "cboTextStyles").EditValue = 1
        Click(f, "cmdOk")
        ' OK stores the title, the column count and the text style id under PITable1 and hides the
        ' form.
        Assert.False(f.Visible)
        Assert.Equal(title, Setting("PITable1", "Title1"))
        Assert.Equal("4", CStr(Setting("PITable1", "NumCols")))
        Assert.Equal("1", CStr(Setting("PITable1", "TextStyleID")))

        ' Reopened, it shows the saved layout; a style added meanwhile appears on refresh and the choice stays.
        Click(sheets, "CmdInsertTablepi")
        f = Opened(Of Skyline.PI_table_Form)()
        Assert.Equal(title, C(Of ComboBoxEdit)(f, "cbColumn1").Text)
        ' F4 is visible because the saved column count is 4.
        Assert.True(C(Of Control)(f, "F4").Visible)
        Dim styles = C(Of LookUpEdit)(f, "cboTextStyles")
        Assert.Equal(1, CInt(styles.EditValue))
        ' The new style has ProjID 0, not the project's 1, yet it appears after the refresh,
        ' listed before Standard. Its listed Height is 0.25, its Heightacad, while Standard, whose
        ' Heightacad is 0, lists its Height of 0.1.
        Exec("INSERT INTO [TSYMTable] (TSYMID, Name, ProjID, Class, Height, Heightacad, Angle) VALUES (2, 'Big', 0, 0, 0.2, 0.25, 0)")
        Click(f, "btnRefreshTextStyles")
        Dim dt = CType(styles.Properties.DataSource, DataTable)
        Assert.Equal({"Big", "Standard"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
        Assert.Equal({0.25, 0.1}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Height"))))
        Assert.Equal(1, CInt(styles.EditValue))
        ' Closing frmSymbols leaves the saved title in place.
        sheets.Close()
        Assert.Equal(title, Setting("PITable1", "Title1"))
    End Sub

    ' A point feature table: Size (a required number) and Kind (an optional menu) are the attributes its form asks for.
    Private Sub SeedValveTable()
        ' Size and Kind are columns 7 and 8 of the attribute list. Required -1 makes Size
        ' required, which the form marks with a trailing "*".
        Exec("INSERT INTO [Code] (Code, EntityType, Category) VALUES ('FT_VALVE', 'FT_Point', 'Valve')",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display, Required) VALUES ('FT_VALVE', 7, 'Size', 'NUMBER', 1, -1), ('FT_VALVE', 8, 'Kind', 'MENU', 2, 0)",
             "INSERT INTO [MenuItems] (Code, Attribute, Value) VALUES ('FT_VALVE', 'Kind', 'Gate'), ('FT_VALVE', 'Kind', 'Ball')",
             "CREATE TABLE [FT_VALVE] (FTID INTEGER PRIMARY KEY AUTOINCREMENT, AID LONG, FileName TEXT, Code TEXT, [User] TEXT, LastModifiedDate TEXT, Source LONG, " &
             "Station DOUBLE, Measure DOUBLE, MID LONG, Active YESNO DEFAULT -1, Size TEXT, Kind TEXT)")
    End Sub

    Private Shared Function OpenAddFeature(sm As Skyline.SkylineMain) As Skyline.AddPointFeature
        C(Of LookUpEdit)(sm, "cboFeatureTable").EditValue = "FT_VALVE"
        SwitchboardButton(sm, "Add Feature Row")
        Return Opened(Of Skyline.AddPointFeature)()
    End Function

    <Fact>
    Public Sub AddFeature_AddsRowMaterialAndTrigger_ReplacesADuplicate_RefreshesSwitchboard()
        SeedValveTable()
        Dim sm = Switchboard()
        Dim f = OpenAddFeature(sm)
        Assert.Same(sm, f.Mainform)
        ' Required inputs get a trailing "*": Station, and Size because of its Required flag.
        Assert.Equal("Station*", C(Of Control)(f, "lblBegSta").Text)
        Assert.Equal("Size*", C(Of Control)(f, "lblAttribute0").Text)
        Dim kind = C(Of ComboBoxEdit)(f, "cboAttribute1")
        Assert.Equal({"Gate", "Ball"}, kind.Properties.Items.Cast(Of Object).Select(Function(o) CStr(o)))

        C(Of TextEdit)(f, "tbBegSta").Text = "150"
        ' The station box gets a Leave, as when a user tabs away; the row later stores Measure 150
        ' alongside Station 150.
        Leave(C(Of TextEdit)(f, "tbBegSta"))
        C(Of TextEdit)(f, "tbAttribute0").Text = "6"
        kind.SelectedIndex = 0
        Using box As New Answering()
            Click(f, "btnAdd")
            Assert.Contains("Added new record into FT_VALVE", box.Messages.Single())
        End Using
        ' The expected row holds the first FTID, the station and measure, both attribute values
        ' and MID 1 for the new material. It also holds Active True, Source 4 and the table code.
        ' MatDesc joins the attribute values into "6Gate" under the code's Valve category,
        ' Material spans 150 to 150 for that MatKey, and TriggerEvents records FT_VALVE with
        ' "1-1".
        Dim ft = Rows("SELECT FTID, Station, Measure, Size, Kind, MID, Active, Source, Code FROM FT_VALVE").Single()
        Assert.Equal({"1", "150", "150", "6", "Gate", "1", "True", "4", "FT_VALVE"}, ft.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
        Assert.Equal({"6Gate", "Valve"}, Rows("SELECT MatDesc, MatCategory FROM MatDesc").Single().Select(Function(v) CStr(v)))
        Assert.Equal({1.0, 150.0, 150.0, 1.0}, Rows("SELECT AID, BegSta, EndSta, MatKey FROM Material").Single().Select(Function(v) CDbl(v)))
        Assert.Equal({"FT_VALVE", "1-1"}, Rows("SELECT EventName, IDRange FROM TriggerEvents").Single().Select(Function(v) CStr(v)))

        ' The same station again: the user agrees to deactivate the old row, and the new one takes over its material.
        C(Of TextEdit)(f, "tbAttribute0").Text = "8"
        Using box As New Answering(DialogResult.Yes)
            Click(f, "btnAdd")
            Assert.Contains("Station values aleady exists", box.Messages(0))
        End Using
        Assert.Equal({"1|False|1", "2|True|1"}, Rows("SELECT FTID, Active, MID FROM FT_VALVE ORDER BY FTID").Select(Function(r) String.Join("|", r)))
        Assert.Equal(2L, CLng(Scalar("SELECT MatKey FROM Material")))

        ' After the form closes, the switchboard's feature grid lists only the active row, FTID 2.
        f.Close()
        Dim grid = CType(C(Of DevExpress.XtraGrid.GridControl)(sm, "grdFeatures").DataSource, DataTable)
        Assert.Equal(2L, CLng(grid.Rows.Cast(Of DataRow).Single()("FTID")))
    End Sub

    <Fact>
    Public Sub AddFeature_UnreadableMenuListShowsItsErrorAndTheRestOfTheFormLoads()
        ' A project database without a MenuItems table: the menu attribute's list cannot be read.
        SeedValveTable()
        ' With MenuItems gone, the Kind list cannot be read. The error box names the table, and
        ' the form still builds the menu attribute's control.
        Exec("DROP TABLE [MenuItems]")
        Dim sm = Switchboard()
        Using box As New Answering()
            Dim f = OpenAddFeature(sm)
            Assert.Contains("MenuItems", box.Messages.Single())
            Assert.True(C(Of Control)(f, "cboAttribute1").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WetTypes_AddUpdateDeletePickAndClose()
        Dim sm = Switchboard()
        SwitchboardButton(sm, "Wet Types")
        Dim f = Opened(Of Skyline.BSD_EnvironmentalTypeListForm)()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "grdEnvTypeListsV")
        ' The name box starts on the first row, Marsh.
        Dim name = C(Of TextEdit)(f, "tbTypeNameEnvType")
        Assert.Equal("Marsh", name.Text)

        name.Text = "Bog"
        Click(f, "CmdAddEnvType")
        ' Wet_TypeID 2 is Bog, the row focused next and renamed Fen.
        Assert.Equal({"Marsh", "Bog"}, Rows("SELECT Description FROM Wet_Type ORDER BY Wet_TypeID").Select(Function(r) CStr(r(0))))
        Assert.Equal(2, gv.DataRowCount)

        gv.FocusedRowHandle = 1
        name.Text = "Fen"
        Click(f, "CmdUpdateEnvType")
        Assert.Equal("Fen", Scalar("SELECT Description FROM Wet_Type WHERE Wet_TypeID = 2"))

        gv.FocusedRowHandle = 0
        ' Row 0 is Marsh; deleting it leaves only Fen.
        Click(f, "CmdDeleteEnvType")
        Assert.Equal({"Fen"}, Rows("SELECT Description FROM Wet_Type").Select(Function(r) CStr(r(0))))

        gv.FocusedRowHandle = 0
        ' Set & Close hides the form, and the switchboard's wet type list is reloaded.
        Click(f, "CmdSetCloseEnvType")
        Assert.False(f.Visible)
        Dim types = CType(C(Of LookUpEdit)(sm, "cboWetType").Properties.DataSource, DataTable)
        Assert.Equal({"Fen"}, types.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Description"))))
    End Sub

    <Fact>
    Public Sub WetTypes_AnAddedTypeBelongsToTheProject()
        Dim sm = Switchboard()
        SwitchboardButton(sm, "Wet Types")
        Dim f = Opened(Of Skyline.BSD_EnvironmentalTypeListForm)()
        C(Of TextEdit)(f, "tbTypeNameEnvType").Text = "Bog"
        Click(f, "CmdAddEnvType")
        ' The new row takes ProjID 1, the project set in the globals.
        Assert.Equal(1L, CLng(Scalar("SELECT ProjID FROM Wet_Type WHERE Description = 'Bog'")))
    End Sub

    <Fact>
    Public Sub LegalDescription_AddThenUpdate()
        ' Parcel 2 has no description: choosing it empties the memo and disables Update until a
        ' description is added.
        Exec("INSERT INTO [Property] (PARCEL_ID, ProjID, ParcelNo, LegalDescription) VALUES (1, 1, 'P-1', 'Lot 1'), (2, 1, 'P-2', NULL)")
        Dim sm = Switchboard()
        SwitchboardButton(sm, "Legal Description")
        Dim f = Opened(Of Skyline.frmAddLegalDescription)()
        Dim parcel = C(Of LookUpEdit)(f, "cboProperties")
        Dim memo = C(Of MemoEdit)(f, "MemoLegalDesc")
        parcel.EditValue = 1L
        Assert.Equal("Lot 1", memo.Text)
        parcel.EditValue = 2L
        Assert.Equal("", memo.Text)
        Assert.False(C(Of SimpleButton)(f, "cmdUpdateLegalDesc").Enabled)

        memo.Text = "Lot 4"
        Using box As New Answering()
            Click(f, "cmdAddLegalDesc")
            Assert.Contains("Add Legal Description successfully!", box.Messages.Single())
        End Using
        Assert.Equal("Lot 4", Scalar("SELECT LegalDescription FROM Property WHERE PARCEL_ID = 2"))
        memo.Text = "Lot 4, Block 2"
        Using box As New Answering()
            Click(f, "cmdUpdateLegalDesc")
            Assert.Contains("Update Legal Description successfully!", box.Messages.Single())
        End Using
        ' Parcel 1's text is untouched by either save.
        Assert.Equal({"Lot 1", "Lot 4, Block 2"}, Rows("SELECT LegalDescription FROM Property ORDER BY PARCEL_ID").Select(Function(r) CStr(r(0))))
    End Sub

    ' Layers of the drawing, each with a line on it (only layers in use are offered).
    Private Shared Sub DrawOnLayers(ParamArray layers() As (Name As String, Desc As String, Aci As Short))
        ' Adds each layer to the active drawing's layer table with its ACI colour and draws one
        ' 10-unit line on it in the current space. Everything happens in one transaction committed
        ' at the end.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(doc.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.LayerTable)
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            For Each l In layers
                Dim ltr As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord With {.Name = l.Name, .Description = l.Desc,
                    .Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, l.Aci)}
                lt.Add(ltr)
                tr.AddNewlyCreatedDBObject(ltr, True)
                Dim ln As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0), New Autodesk.AutoCAD.Geometry.Point3d(10, 0, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = l.Name
                ms.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
            Next
            tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub LayersFromDWG_InsertsCheckedLayersAsXingLayers_OKReloadsSwitchboard()
        ' The project already has EXISTING. The drawing's "existing" layer is not offered either,
        ' so the comparison with project layers ignores case.
        Exec("INSERT INTO [Layer] (LayerName, LayerType, ProjID, LayerDesc, LayerLType) VALUES ('EXISTING', 0, 1, 'already there', 'Xing')")
        DrawOnLayers(("ROAD", "County road", 1S), ("FENCE", "", 3S), ("existing", "", 2S))
        Dim sm = Switchboard()
        SwitchboardButton(sm, "Layers from DWG")
        Dim f = Opened(Of Skyline.frmLayersFromDWG)()
        Dim lst = C(Of CheckedListBoxControl)(f, "lstXingLayers")
        Assert.Equal(SelectionMode.MultiSimple, lst.SelectionMode)
        ' Layer 0 and the layers the project already has are not offered.
        Dim offered = Enumerable.Range(0, lst.ItemCount).Select(Function(i) CStr(lst.GetItemValue(i))).ToList()
        ' Layer 0 is left out even though it is in the drawing.
        Assert.Equal({"FENCE", "ROAD"}, offered.OrderBy(Function(x) x))

        lst.SetItemChecked(offered.IndexOf("ROAD"), True)
        ' Description option 0 stores the drawing layer's description in upper case, so "County
        ' road" becomes "COUNTY ROAD". LayerColor 1 is ROAD's ACI colour.
        C(Of RadioGroup)(f, "radioDesc").SelectedIndex = 0
        Click(f, "btnAdd")
        Assert.Equal({"COUNTY ROAD", "0", "Xing", "1", "1"}, Rows("SELECT LayerDesc, LayerType, LayerLType, LayerColor, ProjID FROM Layer WHERE LayerName = 'ROAD'").Single().Select(Function(v) CStr(v)))
        ' Once added, ROAD leaves the list.
        Assert.Equal({"FENCE"}, Enumerable.Range(0, lst.ItemCount).Select(Function(i) CStr(lst.GetItemValue(i))))

        ' OK hides the form, and the switchboard's layer grid now includes ROAD.
        Click(f, "btnOK")
        Assert.False(f.Visible)
        Dim grid = CType(C(Of DevExpress.XtraGrid.GridControl)(sm, "grdLayers").DataSource, DataTable)
        Assert.Contains("ROAD", grid.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("LayerName"))))
    End Sub

    <Fact>
    Public Sub LayerLookup_ListsTheProjectsTypeThreeLayers_PickSetsTheText_NewLayerTurnsTheSwitchboard()
        ' Of four layers, only type-3 layers of project 1 or with no project belong in the
        ' centerline lookup, so CL_OTHER (project 2) and ROAD (type 0) are left out.
        Exec("INSERT INTO [Layer] (LayerName, LayerType, ProjID, LayerDesc, LayerLType) VALUES ('CL_MAIN', 3, 1, 'centerline', 'Continuous'), ('CL_OTHER', 3, 2, 'other project', 'Continuous'), " &
             "('CL_SHARED', 3, NULL, 'shared', 'Dashed'), ('ROAD', 0, 1, 'crossing', 'Xing')")
        Dim sm = Switchboard()
        Dim ctl = C(Of Skyline.Layer_Ctrl)(sm, "lyrCenterline")
        Dim lookup = C(Of LookUpEdit)(ctl, "CbLayer")
        Dim names = CType(CType(lookup.Properties.DataSource, BindingSource).DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("LayerName")))
        Assert.Equal({"CL_MAIN", "CL_SHARED"}, names.OrderBy(Function(n) n))

        Dim changed = 0
        ' Counts LayerChanged so the test can see that picking a value raises it.
        AddHandler ctl.LayerChanged, Sub() changed += 1
        lookup.EditValue = "CL_SHARED"
        Assert.Equal("CL_SHARED", ctl.Text)
        Assert.True(changed > 0)

        ' Starting from navMain page 0, New Layer moves navMain to page 1 and navProject to page
        ' 2.
        sm.navMain.SelectedPageIndex = 0
        Click(ctl, "CmdNewlayer")
        Assert.Equal(1, sm.navMain.SelectedPageIndex)
        Assert.Equal(2, sm.navProject.SelectedPageIndex)
    End Sub

    <Fact>
    Public Sub BandRows_SaveOwnershipEnvironmentalAndWeldSettingsOnLeave()
        Dim sheets = OpenSheets()
        ' A random mark per run, so settings left by earlier runs cannot satisfy the assertions.
        Dim mark = Guid.NewGuid().ToString("N").Substring(0, 6)
        ShowBand(sheets, "CbOwnerShipDraw", "pageOwnership")
        Dim owner = M(Of Control)(sheets, "OwnershipDataRow_Ctrl2")
        ' Row control 2 of the ownership band writes its prefix as PropertyBand Prefix2 on Leave.
        C(Of TextEdit)(owner, "TbPrefix").Text = "O" & mark
        Leave(C(Of TextEdit)(owner, "TbPrefix"))
        Assert.Equal("O" & mark, Setting("PropertyBand", "Prefix2"))

        ShowBand(sheets, "CbEnvironmentalDraw", "pageEnvironmental")
        Dim env = M(Of Control)(sheets, "EnvirDataRow_Ctrl1")
        ' The environmental lines are the Wetlands columns, less its ids.
        Assert.Contains("Name", C(Of ComboBoxEdit)(env, "CbDescription").Properties.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        C(Of TextEdit)(env, "TbSuffix").Text = "E" & mark
        ' Here Leave is raised on the row control itself, not on the text box. The suffix lands in
        ' EnvBand Suffix1 and not in PropertyBand.
        Leave(env)
        Assert.Equal("E" & mark, Setting("EnvBand", "Suffix1"))
        Assert.NotEqual("E" & mark, Setting("PropertyBand", "Suffix1"))

        ShowBand(sheets, "CbWeldBandsDraw", "pageWeld")
        ' Weld row 2 saves its prefix and text style id as Prefix2 and WeldTextStyle2, and row 1's
        ' Prefix1 is left alone.
        Dim weld = M(Of Control)(sheets, "WeldDataRow_Ctrl2")
        C(Of TextEdit)(weld, "TbPrefix").Text = "W" & mark
        Leave(C(Of TextEdit)(weld, "TbPrefix"))
        C(Of LookUpEdit)(weld, "CbtextStyle").EditValue = 1L
        Leave(C(Of LookUpEdit)(weld, "CbtextStyle"))
        Assert.Equal("W" & mark, Setting("WeldBand", "Prefix2"))
        Assert.Equal("1", CStr(Setting("WeldBand", "WeldTextStyle2")))
        Assert.NotEqual("W" & mark, Setting("WeldBand", "Prefix1"))
    End Sub

    <Fact>
    Public Sub AddFeature_LineEventNeedsBothStationsAndEveryRequiredAttribute()
        ' Eight optional text attributes but the last, a required wall thickness.
        Dim atts = Enumerable.Range(0, 8).Select(Function(i) If(i = 7, "('FT_PIPE', 16, 'WT', 'NUMBER', 1, -1)", "('FT_PIPE', " & (9 + i) & ", 'A" & i & "', 'TEXT', 0, 0)"))
        Exec("INSERT INTO [Code] (Code, EntityType, Category) VALUES ('FT_PIPE', 'FT_Line', 'Pipe')",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display, Required) VALUES " & String.Join(", ", atts),
             "CREATE TABLE [FT_PIPE] (FTID INTEGER PRIMARY KEY AUTOINCREMENT, AID LONG, FileName TEXT, Code TEXT, [User] TEXT, LastModifiedDate TEXT, Source LONG, " &
             "Beg_Sta DOUBLE, End_Sta DOUBLE, Beg_Mea DOUBLE, End_Mea DOUBLE, MID LONG, Active YESNO DEFAULT -1, A0 TEXT, A1 TEXT, A2 TEXT, A3 TEXT, A4 TEXT, A5 TEXT, A6 TEXT, WT TEXT)")
        Dim sm = Switchboard()
        C(Of LookUpEdit)(sm, "cboFeatureTable").EditValue = "FT_PIPE"
        SwitchboardButton(sm, "Add Feature Row")
        Dim f = Opened(Of Skyline.AddPointFeature)()
        ' An FT_Line code makes the form show an End Station box.
        Assert.True(C(Of Control)(f, "tbEndSta").Visible)
        Assert.Equal("WT*", C(Of Control)(f, "lblAttribute7").Text)

        ' Only a begin station is given, so the add is rejected before the required-field check.
        C(Of TextEdit)(f, "tbBegSta").Text = "10"
        Using box As New Answering()
            Click(f, "btnAdd")
            Assert.Contains("'Begin Station' and 'End Station' must have values.", box.Messages.Single())
        End Using
        ' Both stations are given but WT is empty: the add is rejected and no row is written.
        C(Of TextEdit)(f, "tbEndSta").Text = "20"
        Using box As New Answering()
            Click(f, "btnAdd")
            Assert.Contains("One or more required fields is/are empty.", box.Messages.Single())
        End Using
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM FT_PIPE")))

        ' With WT filled the row is saved. MatDesc is "0.375", the only attribute value given,
        ' under the Pipe category, and Material spans 10 to 20.
        C(Of TextEdit)(f, "tbAttribute7").Text = "0.375"
        Using box As New Answering()
            Click(f, "btnAdd")
            Assert.Contains("Added new record into FT_PIPE", box.Messages.Single())
        End Using
        Assert.Equal({10.0, 20.0, 0.375}, Rows("SELECT Beg_Sta, End_Sta, WT FROM FT_PIPE").Single().Select(Function(v) CDbl(v)))
        Assert.Equal({10.0, 20.0}, Rows("SELECT BegSta, EndSta FROM Material").Single().Select(Function(v) CDbl(v)))
        Assert.Equal({"0.375", "Pipe"}, Rows("SELECT MatDesc, MatCategory FROM MatDesc").Single().Select(Function(v) CStr(v)))

        ' Under a culture with a decimal comma, fractional stations get their material row too.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE, "30,5" parses as 30.5. The culture is restored in Finally so it does not
        ' leak into later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            C(Of TextEdit)(f, "tbBegSta").Text = "30,5"
            C(Of TextEdit)(f, "tbEndSta").Text = "40,25"
            Using box As New Answering()
                Click(f, "btnAdd")
                Assert.Contains("Added new record into FT_PIPE", box.Messages.Single())
            End Using
            ' The same stations again are found: the user agrees to replace the row, which takes over its material.
            Using box As New Answering(DialogResult.Yes)
                Click(f, "btnAdd")
                Assert.Contains("Station values aleady exists", box.Messages(0))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' One Material row covers 30.5 to 40.25. FTID 2, now inactive, and its replacement FTID 3
        ' share MID 2.
        Assert.Equal({30.5, 40.25}, Rows("SELECT BegSta, EndSta FROM Material WHERE BegSta > 20").Single().Select(Function(v) CDbl(v)))
        Assert.Equal({"2|False|2", "3|True|2"}, Rows("SELECT FTID, Active, MID FROM FT_PIPE WHERE Beg_Sta > 20 ORDER BY FTID").Select(Function(r) String.Join("|", r)))
    End Sub

    <Fact>
    Public Sub GraphView_LockedDataKeepsTheStoredRangeOnUpdate()
        SeedDepthFeature()
        Dim f = OpenGraphView()
        Dim gv = M(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "lstGView")
        C(Of TextEdit)(f, "tbName").Text = "DOC"
        C(Of LookUpEdit)(f, "cboFeature").EditValue = "FT_DOC"
        C(Of TextEdit)(f, "tbMin").Text = "0"
        C(Of TextEdit)(f, "tbMax").Text = "40"
        Click(f, "cmdAdd")
        gv.FocusedRowHandle = 0

        ' Locked: the range typed meanwhile is not written, the rest is.
        CType(C(Of Control)(f, "TGBlock"), CheckButton).Checked = True
        Assert.Equal("Unlock Data", C(Of Control)(f, "TGBlock").Text)
        C(Of TextEdit)(f, "tbMax").Text = "90"
        C(Of TextEdit)(f, "tbName").Text = "DOC locked"
        Click(f, "cmdUpdate")
        ' The name is updated to "DOC locked" while RangeMax keeps the stored 40, not the typed
        ' 90.
        Assert.Equal({"DOC locked", "40"}, Rows("SELECT Name, RangeMax FROM GVTable").Single().Select(Function(v) CStr(v)))

        ' Unlocked, the typed range goes in.
        CType(C(Of Control)(f, "TGBlock"), CheckButton).Checked = False
        ' Typed again after unlocking; this time Update stores 90.
        C(Of TextEdit)(f, "tbMax").Text = "90"
        Click(f, "cmdUpdate")
        Assert.Equal("90", Scalar("SELECT RangeMax FROM GVTable"))
    End Sub
End Class
