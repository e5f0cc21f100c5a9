Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors

' The six reports, opened from the switchboard behind the licence gate on a project and centerline with
' crossings, sheets, materials, imported points and codes; their filters, exports and the callback on close.
<Collection("Skyline globals")>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' All reflection on the application's globals and form types goes through this assembly.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder and its own
    ''' seeded database.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_rep_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String
    Private ReadOnly _cs As String

    ''' <summary>
    ''' Reads or writes a named shared member of Skyline_Globals, trying a field first and then a
    ''' property; a name that is neither makes GetProperty return Nothing, and the call then throws.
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

    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' The save dialogs start on the user's Desktop, as on a user's machine.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop, Environment.SpecialFolderOption.DoNotVerify))
        ' Exec and Scalar open this file directly through SQLite, while the application reaches it
        ' through the ACE string below.
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' Seed data: project 1 with centerline 1 over stations 0–200, sheets 0–100 and 100–200,
        ' wetlands Marsh 150–160.25 and Creek 10–30.5 with Pond unlocated, and parcels Adams 0–100
        ' and Baker 120–200.5 with Clark unlocated. It also adds materials, codes TREE and ROCK,
        ' imported points T1–T3 and R1, and crossing points of types 1 and 2.
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (PID, AID, Type, Station, EQStation, x, Y, z, Bulge, Code) VALUES (1, 1, 0, 0, 0, 0, 0, 0, 0, NULL), (2, 1, 0, 200, 200, 200, 0, 0, 0, NULL)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)",
             "INSERT INTO [TSYMTable] (TSYMID, Name, Class) VALUES (1, 'Standard', 0)",
             "INSERT INTO [Sheet] (SID, SheetNo, GroupID, AID, Beg_Sta, End_Sta) VALUES (1, 1, 1, 1, 0, 100), (2, 2, 1, 1, 100, 200)",
             "INSERT INTO [Wetlands] (WETLANDID, Name, ProjID) VALUES (1, 'Marsh', 1), (2, 'Creek', 1), (3, 'Pond', 1)",
             "INSERT INTO [WetLocation] (WETLANDID, AID, Station1, Station2) VALUES (1, 1, 150, 160.25), (2, 1, 10, 30.5)",
             "INSERT INTO [Property] (PARCEL_ID, ProjID, OwnerName, ParcelNo) VALUES (1, 1, 'Adams', 'P-1'), (2, 1, 'Baker', 'P-2'), (3, 1, 'Clark', 'P-3')",
             "INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, Roddage) VALUES (1, 1, 0, 100, 100), (2, 1, 120, 200.5, 80.5)",
             "INSERT INTO [MatCategory] (MatCategory) VALUES ('Pipe'), ('Coating')",
             "INSERT INTO [MatDesc] (MatKey, MatDesc, MatCategory, MatCost, ProjID) VALUES (1, 'Pipe 12in', 'Pipe', 2.5, 1), (2, 'FBE', 'Coating', 1, 1)",
             "INSERT INTO [Material] (AID, MatKey, BegSta, EndSta) VALUES (1, 1, 0, 100), (1, 2, 100, 150)",
             "INSERT INTO [MatBySheet] (SID, AID, MatDesc, MatCat, BegSta, EndSta, Qty) VALUES (1, 1, 'Pipe 12in', 'Pipe', 0, 100, 100), (2, 1, 'Pipe 12in', 'Pipe', 100, 200, 100), (2, 1, 'FBE', 'Coating', 100, 150, 50)",
             "INSERT INTO [Code] (Code, Description, SubCode) VALUES ('TREE', 'Tree', 0), ('ROCK', 'Rock', 0)",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display, Required) VALUES ('TREE', 8, 'Species', 'Menu', 1, -1), ('TREE', 9, 'Height', 'Number', 2, 0), ('ROCK', 8, 'Size', 'Text50', 1, 0)",
             "INSERT INTO [MenuItems] (Code, Attribute, Value) VALUES ('TREE', 'Species', 'Oak'), ('TREE', 'Species', 'Pine')",
             "INSERT INTO [IMPORT] (ProjID, PT, x, Y, z, [desc], REFTABLE) VALUES (1, 'T1', 25, 1, 0, 'TREE', 'SC_TREE'), (1, 'T2', 75, 1, 0, 'TREE', 'SC_TREE'), (1, 'T3', 150, 1, 0, 'TREE', 'SC_TREE'), (1, 'R1', 50, 1, 0, 'BOULDER', 'IMPORT-NOCODE')",
             "INSERT INTO [Point] (PID, AID, Type, Station, EQStation, x, Y, Code) VALUES (10, 1, 4, 25, 25, 25, 1, 'pnts_Tree'), (11, 1, 4, 75, 75, 75, 1, 'pnts_Tree'), (12, 1, 4, 150, 150, 150, 1, 'pnts_Tree')",
             "INSERT INTO [defpoints] (pnt, PID, ProjID) VALUES ('T1', 10, 1), ('T2', 11, 1), ('T3', 12, 1)",
             "INSERT INTO [Point] (PID, AID, Type, Station, EQStation, x, Y, Code) VALUES (20, 1, 1, 20, 20, 20, 0, 'GAS'), (21, 1, 2, 60, 60, 60, 0, 'WATER'), (22, 1, 1, 140, 140, 140, 0, 'GAS')")
        ' The shared ADO connection is closed before the globals are pointed at the new file.
        CloseDb()
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = _cs
        G("SeedDB") = _cs
        G("DwgDB") = _cs
        ' licenseType is reset to 0 before every test.
        G("licenseType") = CShort(0)
        ' The scan's point table for TREE, built as the scan builds it, with the imported points' attributes.
        Call New Skyline.TORRAVIO_BuildTable().DoBuildSubCodeTable("TREE")
        ' The shared connection is closed again before SQLite writes into the table the build
        ' made.
        CloseDb()
        ' These species and heights (12, 30, 5) are what the attribute criteria in the survey
        ' tests filter on.
        Exec("INSERT INTO [SC_TREE] (Point_No, Code, Species, Height, Projid) VALUES ('T1', 'TREE', 'Oak', 12, 1), ('T2', 'TREE', 'Pine', 30, 1), ('T3', 'TREE', 'Oak', 5, 1)")
    End Sub

    ''' <summary>
    ''' The open forms are copied with ToList first, because disposing a form removes it from
    ''' Application.OpenForms during the loop.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        ' The globals are cleared so that a later test in the same collection starts with no
        ' project, centerline or group.
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each call opens its own SQLite connection and runs the statements in order, with no
    ''' transaction; the first failing statement throws, and the statements before it stay written.
    ''' </summary>
    Private Sub Exec(ParamArray sqls() As String)
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            For Each statement As String In sqls
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = statement
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row. SQLite gives integers back as Long and reals as
    ''' Double, which is why the asserts compare with 0L and 4.0.
    ''' </summary>
    Private Function Scalar(sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Close is only called on a connection that is not already closed.
    ''' </summary>
    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    ''' <summary>
    ''' Searches all descendants; Single fails the test when the name is missing or appears more
    ''' than once.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Depth-first walk that yields each control before its own children.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    Private Shared Sub Click(b As Control)
        ' Late binding lets one helper click both WinForms and DevExpress buttons, which share no
        ' PerformClick interface.
        CallByName(b, "PerformClick", CallType.Method)
    End Sub

    ' The rows a report grid shows (its DataSource is the DataTable the report filled).
    Private Shared Function Rows(f As Form, grid As String) As DataTable
        ' The cast fails if the grid is bound to anything other than a DataTable.
        Return CType(Ctl(Of DevExpress.XtraGrid.GridControl)(f, grid).DataSource, DataTable)
    End Function

    Private Shared Function Col(dt As DataTable, name As String) As String()
        ' Convert.ToString turns DBNull into "", which is why rows without a value compare as
        ' empty strings.
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(name))).ToArray()
    End Function

    ' As ValidateLicense's check-out does (the licence stand-in refuses), then the user's pick of project and centerline.
    Private Shared Function Switchboard() As Skyline.SkylineMain
        Dim sm As New Skyline.SkylineMain
        ' Showing the switchboard opens the login form, and exactly one login form must be open
        ' for Single to succeed.
        sm.Show()
        Application.OpenForms.OfType(Of Skyline.LoginForm)().Single().Close()
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        ' The picks follow in the order a user makes them: project, then centerline, then group.
        sm.LoadingUP1(0)
        sm.CboProj.EditValue = 1L
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = 1L
        Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue = 1L
        Return sm
    End Function

    ' Clicks the switchboard's report button: the switchboard hides and the report opens on its own.
    Private Shared Function Open(Of T As Form)(sm As Skyline.SkylineMain, caption As String) As T
        ' The button is found by caption among all descendants, so the caption has to be unique.
        Click(All(sm).OfType(Of SimpleButton)().Single(Function(b) b.Text = caption))
        Assert.False(sm.Visible)
        Dim rep = Application.OpenForms.OfType(Of T)().Single()
        ' IgnoreCase matches the report's MainForm field whatever its casing; the report has to
        ' hold the very switchboard that opened it.
        Assert.Same(sm, rep.GetType().GetField("MainForm", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.IgnoreCase).GetValue(rep))
        Return rep
    End Function

    Private Shared Sub Page(rep As Form, pane As String, page As String)
        ' Switches the nav pane's selected page through a late-bound property set.
        CallByName(Ctl(Of Control)(rep, pane), "SelectedPage", CallType.Let, Ctl(Of Control)(rep, page))
    End Sub

    Private Shared Sub CloseBack(rep As Form, sm As Skyline.SkylineMain)
        rep.Close()
        Assert.True(sm.Visible)
        ' State 0 is adStateClosed, so closing a report must leave the shared connection closed.
        Assert.Equal(0, CType(G("globalDbs"), ADODB.Connection).State)
    End Sub

    ' Answers the modal boxes a click shows: the save dialog gets the file name and Save, each message box No.
    Private NotInheritable Class Dialogs
        Implements IDisposable
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>
        ''' A WinForms Timer ticks on the UI thread, and the message loop a modal dialog runs keeps
        ''' it ticking while the click that opened the dialog is still waiting.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Private ReadOnly _owner As Form
        Public FileName As String
        Private _waited As Integer
        Public Sub New(owner As Form)
            _owner = owner
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        Private Sub Tick(sender As Object, e As EventArgs)
            Const nonPublic = BindingFlags.Instance Or BindingFlags.NonPublic
            ' Reads the report's private save dialog and the private fields of the FileDialog
            ' implementation the tests run on; a renamed field makes GetField return Nothing and
            ' the tick throw.
            Dim sfd = CType(_owner.GetType().GetField("_sfd", nonPublic).GetValue(_owner), FileDialog)
            Dim dlg = CType(GetType(FileDialog).GetField("form", nonPublic).GetValue(sfd), Form)
            If dlg IsNot Nothing AndAlso dlg.Visible AndAlso FileName IsNot Nothing Then
                CType(GetType(FileDialog).GetField("fileNameComboBox", nonPublic).GetValue(sfd), ComboBox).Text = FileName
                ' The name is cleared so it is typed only once; a dialog that shows up again takes
                ' the cancel path instead.
                FileName = Nothing
                Dim save = CType(GetType(FileDialog).GetField("openSaveButton", nonPublic).GetValue(sfd), Button)
                ' BeginInvoke posts the click, so Tick returns before Save closes the dialog and
                ' the report's save handler runs.
                save.BeginInvoke(New MethodInvoker(AddressOf save.PerformClick))
            ElseIf dlg IsNot Nothing AndAlso dlg.Visible Then
                ' A dialog that stays open after Save is cancelled, so the test fails instead of hanging.
                _waited += 1
                ' 30 ticks of 100 ms is about three seconds.
                If _waited > 30 Then CType(GetType(FileDialog).GetField("cancelButton", nonPublic).GetValue(sfd), Button).PerformClick()
            End If
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                ' The record joins every private string field of the box with "|"; the text is
                ' among them, which is why the tests check messages with Contains.
                Messages.Add(String.Join("|", f.GetType().GetFields(nonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                ' Setting DialogResult closes a modal form, so No answers any yes/no box and also
                ' dismisses a plain one.
                f.DialogResult = DialogResult.No
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ' Clicks an export button, saves as file, and returns the text written.
    Private Function Export(rep As Form, button As String, file As String) As String
        Return Export(rep, Sub() Click(Ctl(Of Control)(rep, button)), file)
    End Function

    Private Function Export(rep As Form, clickIt As Action, file As String) As String
        Dim target = Path.Combine(_dir, file)
        ' The helper is created before the click, so its timer is already running when the modal
        ' save dialog blocks.
        Using d As New Dialogs(rep) With {.FileName = target}
            clickIt()
            ' Exactly one message may appear, and it must name the full target path.
            Assert.Contains("Exported " & target, Assert.Single(d.Messages))
        End Using
        Return System.IO.File.ReadAllText(target)
    End Function

    <Fact>
    Public Sub CodeReport_ListsCodesAttributesAndMenuItems_FiltersByCode_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.CodeReport)(sm, "Code Report")
        Dim dt = Rows(rep, "grdCodes")
        ' ROCK has one attribute, Size; TREE's Species has the menu values Oak and Pine; Height
        ' has no menu row, so its Value is empty. That makes four rows.
        Assert.Equal({"ROCK", "TREE", "TREE", "TREE"}, Col(dt, "Code"))
        Assert.Equal({"", "Oak", "Pine", ""}, Col(dt, "Value"))
        Dim codes = CType(Ctl(Of LookUpEdit)(rep, "cbCodes").Properties.DataSource, DataTable)
        ' The code list starts with an "All Codes" entry ahead of the codes.
        Assert.Equal({"All Codes", "ROCK", "TREE"}, Col(codes, "Code"))

        ' Setting EditValue runs the report's filter just as a user's pick does.
        Ctl(Of LookUpEdit)(rep, "cbCodes").EditValue = "ROCK"
        Assert.Equal({"Size"}, Col(Rows(rep, "grdCodes"), "Attribute"))
        Ctl(Of LookUpEdit)(rep, "cbCodes").EditValue = "All Codes"
        Assert.Equal(4, Rows(rep, "grdCodes").Rows.Count)

        Assert.Contains("Pine", Export(rep, "cmdExportPDFCodes", "codes.pdf"))
        Assert.Contains("Species", Export(rep, "cmdExportExcelCodes", "codes.xls"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub EnvironmentalReport_CrossingsBySheet_NoCrossings_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.EnvironmentalReport)(sm, "Environmental Report")
        Dim dt = Rows(rep, "grdXingEnts")
        Assert.Equal({"Creek", "Marsh"}, Col(dt, "EnvironmentalName"))
        ' TLF is Station2 minus Station1, shown with two decimals: Creek 30.5−10 = 20.50 and Marsh
        ' 160.25−150 = 10.25; the label sums them to 30.75.
        Assert.Equal({"20.50", "10.25"}, Col(dt, "TLF"))
        Assert.Equal("30.75", Ctl(Of Control)(rep, "lblXingTLF").Text)
        Dim cb = Ctl(Of LookUpEdit)(rep, "cbSheet")
        Assert.Equal({"All Sheets", "1", "2"}, Col(CType(cb.Properties.DataSource, DataTable), "SheetNo"))

        ' Sheet 2 covers stations 100–200, and only Marsh (150–160.25) lies on it.
        cb.EditValue = "2"
        Assert.Equal({"Marsh"}, Col(Rows(rep, "grdXingEnts"), "EnvironmentalName"))
        Assert.Equal("10.25", Ctl(Of Control)(rep, "lblXingTLF").Text)
        ' "0" is the All Sheets value and brings both rows back.
        cb.EditValue = "0"
        Assert.Equal({"Creek", "Marsh"}, Col(Rows(rep, "grdXingEnts"), "EnvironmentalName"))
        Assert.Contains("160.25", Export(rep, "cmdExportPDFXingEnts", "env.pdf"))
        Assert.Contains("Creek", Export(rep, "cmdExportExcelXingEnts", "env.xls"))

        ' Pond has no WetLocation row, so it appears only on the no-crossing page.
        Page(rep, "navEntReports", "navEntNoXing")
        Assert.Equal({"Pond"}, Col(Rows(rep, "grdEntNoXing"), "EnvironmentalName"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub PropertyReport_CrossingsBySheetAndOwner_NoCrossings_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.PropertyReport)(sm, "Property Report")
        Dim dt = Rows(rep, "grdXingProperties")
        Assert.Equal({"Adams", "Baker"}, Col(dt, "OwnerName"))
        ' Adams 100−0 = 100.00 and Baker 200.5−120 = 80.50; the label shows the sum, 180.5,
        ' without padding.
        Assert.Equal({"100.00", "80.50"}, Col(dt, "TLF"))
        Assert.Equal("180.5", Ctl(Of Control)(rep, "lblXingTLF").Text)
        Dim owners = Ctl(Of LookUpEdit)(rep, "cbOwners")
        Assert.Equal({"All Owner Names", "Adams", "Baker", "Clark"}, Col(CType(owners.Properties.DataSource, DataTable), "OwnerName"))

        ' Sheet 1 covers stations 0–100, where only Adams lies.
        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "1"
        Assert.Equal({"Adams"}, Col(Rows(rep, "grdXingProperties"), "OwnerName"))
        ' Baker lies off sheet 1 and is still listed, so picking an owner replaces the sheet
        ' filter instead of narrowing it.
        owners.EditValue = "Baker"
        Assert.Equal({"P-2"}, Col(Rows(rep, "grdXingProperties"), "ParcelNo"))
        Assert.Equal("80.5", Ctl(Of Control)(rep, "lblXingTLF").Text)
        Assert.Contains("200.50", Export(rep, "cmdExportPDFXingProps", "prop.pdf"))
        Assert.Contains("Baker", Export(rep, "cmdExportExcelXingProps", "prop.xls"))

        Page(rep, "navPropReports", "navPropNoXing")
        ' Clark has no PropLocation row.
        Assert.Equal({"Clark"}, Col(Rows(rep, "grdPropNoXing"), "OwnerName"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub MaterialReport_BySheetAndMaterial_Views_UnitPrice_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.MaterialReport)(sm, "Material Report")
        ' This label shows the centerline's Name (CL-1); the Xing report shows its Description
        ' instead.
        Assert.Equal("CL-1", Ctl(Of Control)(rep, "lblCenterline").Text)
        Assert.Equal({"1", "2", "2"}, Col(Rows(rep, "grdMatbySheet"), "SheetNo"))
        Assert.Equal({"All Materials", "FBE", "Pipe 12in"}, Col(CType(Ctl(Of LookUpEdit)(rep, "cbMaterial").Properties.DataSource, DataTable), "MatDesc"))

        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "2"
        Assert.Equal({"Pipe 12in", "FBE"}, Col(Rows(rep, "grdMatbySheet"), "MatDesc"))
        Ctl(Of LookUpEdit)(rep, "cbCategory").EditValue = "Coating"
        Assert.Equal({"FBE"}, Col(Rows(rep, "grdMatbySheet"), "MatDesc"))
        ' The pick replaces the Coating category but keeps sheet 2, leaving the Pipe 12in row that
        ' ends at 200.
        Ctl(Of LookUpEdit)(rep, "cbMaterial").EditValue = "Pipe 12in"
        Assert.Equal({"200"}, Col(Rows(rep, "grdMatbySheet"), "EndSta"))

        ' Save the view without the category column (Report_View is made on first use), show all, pick it, delete it.
        Dim grid = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(rep, "grdMatbySheet").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Hiding the column keeps it out of the ViewColumns that the save stores.
        grid.Columns("MatCat").Visible = False
        Ctl(Of TextEdit)(rep, "tbAllMatViewName").Text = "Pipe on 2"
        Click(Ctl(Of Control)(rep, "cmdAllMatSaveView"))
        ' SQLite's || joins the stored sheet, material and title into one string for a single
        ' compare.
        Assert.Equal("2|Pipe 12in|All Materials", Scalar("SELECT SheetNo || '|' || MatDesc || '|' || ViewTitle FROM Report_View WHERE ViewName = 'Pipe on 2' AND ProjID = 1"))
        ' With no WHERE clause this reads the first row, which is the only view saved.
        Assert.DoesNotContain("MatCat", CStr(Scalar("SELECT ViewColumns FROM Report_View")))
        Dim views = Ctl(Of LookUpEdit)(rep, "cbAllMatViewSelect")
        Assert.Equal({"Pipe on 2"}, Col(CType(views.Properties.DataSource, DataTable), "ViewName"))
        ' Choosing all sheets brings the hidden column back.
        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "0"
        Assert.True(grid.Columns("MatCat").Visible)
        Ctl(Of LookUpEdit)(rep, "cbCategory").EditValue = "Pipe"
        Assert.Equal({"100", "200"}, Col(Rows(rep, "grdMatbySheet"), "EndSta"))
        ' Selecting the view by its ViewID restores sheet 2 and Pipe 12in, and hides MatCat again.
        views.EditValue = CType(views.Properties.DataSource, DataTable).Rows(0)("ViewID")
        Assert.Equal({"200"}, Col(Rows(rep, "grdMatbySheet"), "EndSta"))
        Assert.False(grid.Columns("MatCat").Visible)
        Using d As New Dialogs(rep)
            Click(Ctl(Of Control)(rep, "cmdAllMatDeleteSelectedView"))
            Assert.Contains("Current View deleted.", Assert.Single(d.Messages))
        End Using
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Report_View"))
        ' With the view deleted, the grid is back to all three rows.
        Assert.Equal(3, Rows(rep, "grdMatbySheet").Rows.Count)
        Assert.Contains("Pipe 12in", Export(rep, "cmdExportPDF", "mat.pdf"))
        ' The grid's right-click menu exports too.
        Const nonPublic = BindingFlags.Instance Or BindingFlags.NonPublic
        ' Calls the protected OnMouseDown with the right button at (5,5), as a right click on the
        ' grid would.
        GetType(Control).GetMethod("OnMouseDown", nonPublic).Invoke(Ctl(Of Control)(rep, "grdMatbySheet"), {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        Dim popup = rep.GetType().GetField("_PuReportPopupProp", nonPublic).GetValue(rep)
        ' The menu's items are reached through the report's private popup field and the popup's
        ' private _menu field.
        Dim menu = CType(GetType(DevExpress.XtraBars.PopupMenuBase).GetField("_menu", nonPublic).GetValue(popup), ContextMenuStrip)
        Dim item = menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Export to Excel")
        Assert.Contains("FBE", Export(rep, Sub() item.PerformClick(), "mat.xls"))

        ' Material cost: a new unit price goes to MatDesc and into the totals.
        Page(rep, "navMaterial", "navMatCost")
        ' Cost is length times unit price over the Material rows: Pipe 0–100 × 2.5 = 250 and FBE
        ' 100–150 × 1 = 50, for a total of $300.
        Assert.Equal({"$250.00", "$50.00"}, Col(Rows(rep, "grdMatCost"), "TCost"))
        Assert.Equal("$300", Ctl(Of Control)(rep, "lblTotalCost").Text)
        Ctl(Of LookUpEdit)(rep, "cbCatCost").EditValue = "Pipe"
        Assert.Equal("$250", Ctl(Of Control)(rep, "lblTotalCost").Text)
        Ctl(Of LookUpEdit)(rep, "cbCatCost").EditValue = "All Category"
        Ctl(Of LookUpEdit)(rep, "cbMaterialCostSet").EditValue = "FBE"
        Dim price = Ctl(Of SpinEdit)(rep, "tbUnitPrice")
        ' The spin editor shows FBE's stored MatCost of 1.
        Assert.Equal(1D, price.Value)
        price.Value = 4D
        Click(Ctl(Of Control)(rep, "cmdSaveUnitPrice"))
        Assert.Equal(4.0, Scalar("SELECT MatCost FROM MatDesc WHERE MatKey = 2"))
        ' FBE becomes 50 × 4 = 200, so the total is 250 + 200 = $450.
        Assert.Equal("$450", Ctl(Of Control)(rep, "lblTotalCost").Text)
        Assert.Contains("$200.00", Export(rep, "cmdExportExcelMatCost", "cost.xls"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub SurveyDataReport_ImportAndScTables_ByAttributeCriteriaAndStations_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.SurveyDataReport)(sm, "Survey Data Report")
        Assert.Equal("first line", Ctl(Of Control)(rep, "lblProject").Text)
        ' All four imported rows of project 1 are listed, including R1, whose code has no table.
        Assert.Equal({"T1", "T2", "T3", "R1"}, Col(Rows(rep, "grdSurveyData"), "Point No"))
        Dim tables = Ctl(Of LookUpEdit)(rep, "cbSCTable")
        ' The table list starts with "All Tables" and then holds the REFTABLE values of the
        ' imported rows.
        Assert.Equal({"All Tables", "SC_TREE", "IMPORT-NOCODE"}, Col(CType(tables.Properties.DataSource, DataTable), "Table"))

        tables.EditValue = "SC_TREE"
        ' The stations are those of points 10–12, which defpoints ties to T1–T3.
        Assert.Equal({"25", "75", "150"}, Col(Rows(rep, "grdSurveyData"), "Station"))
        Dim view = Ctl(Of DevExpress.XtraGrid.GridControl)(rep, "grdSurveyData").MainView
        ' Point_No is hidden in the view but stays in the DataTable, which the later asserts read.
        Assert.False(CType(view, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Point_No").Visible)
        Dim attrs = Ctl(Of LookUpEdit)(rep, "cbAttribute")
        ' TREE's attributes are listed by Display order: Species is 1 and Height is 2.
        Assert.Equal({"Species", "Height"}, Col(CType(attrs.Properties.DataSource, DataTable), "Attribute"))

        attrs.EditValue = "Height"
        Ctl(Of LookUpEdit)(rep, "cbCriteria").EditValue = "Is Greater Than"
        Ctl(Of TextEdit)(rep, "tbCriteria1").Text = "13"
        ' Of the heights 12, 30 and 5, only T2's 30 is above 13.
        Assert.Equal({"Pine"}, Col(Rows(rep, "grdSurveyData"), "Species"))
        attrs.EditValue = "Species"
        Ctl(Of LookUpEdit)(rep, "cbCriteria").EditValue = "Does not Contain"
        Ctl(Of TextEdit)(rep, "tbCriteria1").Text = "in"
        ' Pine contains "in", so only the two Oak points T1 and T3 are left.
        Assert.Equal({"T1", "T3"}, Col(Rows(rep, "grdSurveyData"), "Point_No"))
        Ctl(Of LookUpEdit)(rep, "cbFromStation").EditValue = 25.0
        Ctl(Of LookUpEdit)(rep, "cbToStation").EditValue = 75.0
        ' The range includes both ends, 25 and 75, and it replaces the species criterion, since T2
        ' (Pine) comes back.
        Assert.Equal({"T1", "T2"}, Col(Rows(rep, "grdSurveyData"), "Point_No"))
        Assert.Contains("Pine", Export(rep, "cmdExportPDFCodes", "survey.pdf"))
        Assert.Contains("Oak", Export(rep, "cmdExportExcelCodes", "survey.xls"))

        tables.EditValue = "All Tables"
        Assert.Equal(4, Rows(rep, "grdSurveyData").Rows.Count)
        ' The attribute filter is disabled when no single table is chosen.
        Assert.False(attrs.Enabled)
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub XingDataReport_CrossingsByLayerAndStations_Exports()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.XingDataReport)(sm, "Xing Data Report")
        Assert.Equal("first line", Ctl(Of Control)(rep, "lblProject").Text)
        Assert.Equal("main", Ctl(Of Control)(rep, "lblCenterline").Text)
        ' Only crossing points are listed: the Type 0 vertices and the Type 4 tree points are left
        ' out.
        Assert.Equal({"GAS", "WATER", "GAS"}, Col(Rows(rep, "grdXingData"), "Layer"))
        Dim layer = Ctl(Of LookUpEdit)(rep, "cbLayer")
        Assert.Equal({"All Xing Layers", "GAS", "WATER"}, Col(CType(layer.Properties.DataSource, DataTable), "Layer"))

        layer.EditValue = "GAS"
        Assert.Equal({"20", "140"}, Col(Rows(rep, "grdXingData"), "Station"))
        layer.EditValue = "All Xing Layers"
        Dim fromSta = Ctl(Of LookUpEdit)(rep, "cbFromStation")
        Assert.True(fromSta.Enabled)
        ' The from-station list offers the crossing stations.
        Assert.Equal({"20", "60", "140"}, Col(CType(fromSta.Properties.DataSource, DataTable), "Station"))
        fromSta.EditValue = 20.0
        Ctl(Of LookUpEdit)(rep, "cbToStation").EditValue = 60.0
        ' From 20 to 60 includes both ends, so GAS at 20 and WATER at 60 are kept and GAS at 140
        ' is dropped.
        Assert.Equal({"GAS", "WATER"}, Col(Rows(rep, "grdXingData"), "Layer"))
        Assert.Contains("WATER", Export(rep, "cmdExportPDFCodes", "xing.pdf"))
        Assert.DoesNotContain("140", Export(rep, "cmdExportExcelCodes", "xing.xls"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub SheetFilter_TakesCrossingsThatEnterOrSpanTheSheet_AndRefusesAnUnknownSheet()
        Exec("INSERT INTO [Wetlands] (WETLANDID, Name, ProjID) VALUES (4, 'River', 1)",
             "INSERT INTO [WetLocation] (WETLANDID, AID, Station1, Station2) VALUES (4, 1, 90, 210)")
        Dim sm = Switchboard()
        Dim env = Open(Of Skyline.EnvironmentalReport)(sm, "Environmental Report")
        Dim sheet = Ctl(Of LookUpEdit)(env, "cbSheet")
        sheet.EditValue = "2"
        Assert.Equal({"River", "Marsh"}, Col(Rows(env, "grdXingEnts"), "EnvironmentalName"))
        ' The full crossing lengths are summed, with no clipping to the sheet: River 210−90 = 120
        ' plus Marsh 10.25 gives 130.25.
        Assert.Equal("130.25", Ctl(Of Control)(env, "lblXingTLF").Text)
        sheet.EditValue = "1"
        ' On sheet 1 (0–100), Creek lies inside and River enters at 90.
        Assert.Equal({"Creek", "River"}, Col(Rows(env, "grdXingEnts"), "EnvironmentalName"))
        Using d As New Dialogs(env)
            ' No Sheet row has number 9, so the report shows the message and unbinds the grid.
            sheet.EditValue = "9"
            Assert.Contains("No Sheet Found.", Assert.Single(d.Messages))
        End Using
        Assert.Null(Ctl(Of DevExpress.XtraGrid.GridControl)(env, "grdXingEnts").DataSource)
        CloseBack(env, sm)

        Dim prop = Open(Of Skyline.PropertyReport)(sm, "Property Report")
        sheet = Ctl(Of LookUpEdit)(prop, "cbSheet")
        Assert.Equal({"All Sheets", "1", "2"}, Col(CType(sheet.Properties.DataSource, DataTable), "SheetNo"))
        sheet.EditValue = "2"
        ' Adams ends exactly at 100, where sheet 2 starts, and still counts as crossing it.
        Assert.Equal({"P-1", "P-2"}, Col(Rows(prop, "grdXingProperties"), "ParcelNo"))
        Using d As New Dialogs(prop)
            sheet.EditValue = "9"
            Assert.Contains("No Sheet Found.", Assert.Single(d.Messages))
        End Using
        Assert.Null(Ctl(Of DevExpress.XtraGrid.GridControl)(prop, "grdXingProperties").DataSource)
        CloseBack(prop, sm)
    End Sub

    <Fact>
    Public Sub StationRange_RefusesAToStationNotAboveTheFromStation()
        Dim sm = Switchboard()
        Dim xing = Open(Of Skyline.XingDataReport)(sm, "Xing Data Report")
        Ctl(Of LookUpEdit)(xing, "cbLayer").EditValue = "GAS"
        Ctl(Of LookUpEdit)(xing, "cbFromStation").EditValue = 140.0
        Using d As New Dialogs(xing)
            ' A To station below the From station is refused, and the grid keeps the GAS rows at
            ' 20 and 140.
            Ctl(Of LookUpEdit)(xing, "cbToStation").EditValue = 20.0
            Assert.Contains("To Station Value need to be larger than From Station Value.", Assert.Single(d.Messages))
        End Using
        Assert.Equal({"20", "140"}, Col(Rows(xing, "grdXingData"), "Station"))
        CloseBack(xing, sm)

        Dim survey = Open(Of Skyline.SurveyDataReport)(sm, "Survey Data Report")
        Ctl(Of LookUpEdit)(survey, "cbSCTable").EditValue = "SC_TREE"
        Ctl(Of LookUpEdit)(survey, "cbFromStation").EditValue = 75.0
        Using d As New Dialogs(survey)
            ' Equal stations are refused too, so To must be strictly greater than From.
            Ctl(Of LookUpEdit)(survey, "cbToStation").EditValue = 75.0
            Assert.Contains("To Station Value need to be larger than From Station Value.", Assert.Single(d.Messages))
        End Using
        ' With the range refused, all three SC_TREE points remain.
        Assert.Equal({"T1", "T2", "T3"}, Col(Rows(survey, "grdSurveyData"), "Point_No"))
        CloseBack(survey, sm)
    End Sub

    <Fact>
    Public Sub Filters_KeepNamesWithQuotesInsideTheirLiterals()
        ' SQL doubles the single quote, so the stored names are O'Neil, O'Brien Gas and D'OR.
        Exec("INSERT INTO [Property] (PARCEL_ID, ProjID, OwnerName, ParcelNo) VALUES (4, 1, 'O''Neil', 'P-4')",
             "INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, Roddage) VALUES (4, 1, 30, 40, 10)",
             "INSERT INTO [Point] (PID, AID, Type, Station, EQStation, x, Y, Code) VALUES (23, 1, 3, 90, 90, 90, 0, 'O''Brien Gas')",
             "INSERT INTO [Code] (Code, Description, SubCode) VALUES ('D''OR', 'Door', 0)",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display, Required) VALUES ('D''OR', 8, 'Hinge', 'Menu', 1, 0)",
             "INSERT INTO [MenuItems] (Code, Attribute, Value) VALUES ('D''OR', 'Hinge', 'Left')")
        Dim sm = Switchboard()
        Dim prop = Open(Of Skyline.PropertyReport)(sm, "Property Report")
        Ctl(Of LookUpEdit)(prop, "cbOwners").EditValue = "O'Neil"
        ' O'Neil's parcel is found only if the filter keeps the quote inside its SQL literal.
        Assert.Equal({"P-4"}, Col(Rows(prop, "grdXingProperties"), "ParcelNo"))
        CloseBack(prop, sm)

        Dim xing = Open(Of Skyline.XingDataReport)(sm, "Xing Data Report")
        Ctl(Of LookUpEdit)(xing, "cbLayer").EditValue = "O'Brien Gas"
        Assert.Equal({"90"}, Col(Rows(xing, "grdXingData"), "Station"))
        ' The station list is narrowed to the chosen layer's crossing at 90.
        Assert.Equal({"90"}, Col(CType(Ctl(Of LookUpEdit)(xing, "cbFromStation").Properties.DataSource, DataTable), "Station"))
        CloseBack(xing, sm)

        Dim codes = Open(Of Skyline.CodeReport)(sm, "Code Report")
        Ctl(Of LookUpEdit)(codes, "cbCodes").EditValue = "D'OR"
        Assert.Equal({"Left"}, Col(Rows(codes, "grdCodes"), "Value"))
        CloseBack(codes, sm)
    End Sub

    <Fact>
    Public Sub MaterialReport_AllMaterialsOnAllSheetsListsEveryRow()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.MaterialReport)(sm, "Material Report")
        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "2"
        Ctl(Of LookUpEdit)(rep, "cbMaterial").EditValue = "All Materials"
        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "0"
        ' Choosing All Materials and then all sheets, after sheet 2, lists the rows of every
        ' sheet.
        Assert.Equal({"1", "2", "2"}, Col(Rows(rep, "grdMatbySheet"), "SheetNo"))
        CloseBack(rep, sm)
    End Sub

    <Fact>
    Public Sub MaterialReport_RefusesADuplicateViewName()
        Dim sm = Switchboard()
        Dim rep = Open(Of Skyline.MaterialReport)(sm, "Material Report")
        Ctl(Of LookUpEdit)(rep, "cbSheet").EditValue = "0"
        Ctl(Of LookUpEdit)(rep, "cbMaterial").EditValue = "FBE"
        Dim name = Ctl(Of TextEdit)(rep, "tbAllMatViewName")
        Dim save = Ctl(Of Control)(rep, "cmdAllMatSaveView")
        name.Text = "Coating"
        Click(save)
        ' A successful save empties the name box.
        Assert.Equal("", name.Text)
        name.Text = "Coating"
        ' Typing a name enables Save again.
        Assert.True(save.Enabled)
        Using d As New Dialogs(rep)
            Click(save)
            Assert.Contains("Duplicate View Name found.", Assert.Single(d.Messages))
        End Using
        Assert.Equal("", name.Text)
        ' A refused duplicate also empties the box and disables Save.
        Assert.False(save.Enabled)
        ' group_concat over the whole table returns one entry, so only the first save was stored.
        Assert.Equal("0|FBE", Scalar("SELECT group_concat(SheetNo || '|' || MatDesc) FROM Report_View"))
        CloseBack(rep, sm)
    End Sub
End Class
