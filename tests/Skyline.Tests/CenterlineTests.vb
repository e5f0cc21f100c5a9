Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors
Imports AcadHost
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

' Centerlines behind the licence gate: a polyline with a quarter arc (100 straight, a 90-degree arc of radius 50, 100
' straight; 278.54 long) picked in the host stand-in's drawing becomes a centerline; the switchboard's jobs station
' it and draw it.
<Collection("Skyline globals")>
Public Class CenterlineTests
    Implements IDisposable

    ''' <summary>
    ''' Assembly of the program under test; G reaches its shared Skyline_Globals module through it
    ''' by reflection.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    ''' <summary>
    ''' Each test instance gets its own temporary folder, named from a hyphen-free GUID, so database
    ''' files from different runs never share a path.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_cl_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String
    ''' <summary>
    ''' A quarter arc of radius 50 is 50 × π/2 = 25π ≈ 78.54 long, so the P.T. sits at station 100 +
    ''' 78.54 ≈ 178.54.
    ''' </summary>
    Private Const ArcEnd As Double = 100 + 25 * Math.PI       ' station of the arc's end (P.T.)
    ''' <summary>
    ''' The last 100-long tangent after the P.T. ends the centerline at about 278.54, the length
    ''' every drawing and stationing check compares against.
    ''' </summary>
    Private Const EndSta As Double = ArcEnd + 100

    ''' <summary>
    ''' Reads or writes a shared member of Skyline_Globals by name, whether it is a field or a
    ''' property. GetType is asked to throw, so a missing module fails at once. A name that is
    ''' neither a field nor a property leaves GetProperty returning Nothing, and the call then
    ''' throws.
    ''' </summary>
    Private Shared Property G(name As String) As Object
        Get
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' Fields are tried first; only when no field has the name is it looked up as a
            ' property.
            Return If(f IsNot Nothing, f.GetValue(Nothing), m.GetProperty(name).GetValue(Nothing))
        End Get
        Set(value As Object)
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            If f IsNot Nothing Then f.SetValue(Nothing, value) Else m.GetProperty(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs before each test. It builds a seeded database in the test's folder, adds project 1 and
    ''' material 7 in category PIPE (under ProjID 0), and points the program's globals at that file.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_dir)
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        ' Rows go in through SQLite, straight into the file, and not through the program's own
        ' connection.
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [MatDesc] (MatKey, MatDesc, MatCategory, ProjID, MatNum) VALUES (7, '12in steel', 'PIPE', 0, '1')")
        ' The program's shared connection may still be open on an earlier file, so it is closed
        ' before the globals are repointed.
        CloseDb()
        Dim cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        ' The alignment, seed and drawing databases all name the same file, so every read and
        ' write of the program lands where Rows can check it.
        G("AlignDB") = cs : G("SeedDB") = cs : G("DwgDB") = cs
        ' UnitSF 1 makes stored stations equal to drawing lengths. Loaded changes it to test other
        ' scales.
        G("licenseType") = CShort(0) : G("UnitSF") = 1.0
        ' The registry outlives earlier tests, so their saved settings are cleared before this one
        ' starts.
        ClearSettings()
        HostSession.EchoToConsole = False
        ' The tests count every entity of a type in model space, for example exactly two texts
        ' after Station Major, so each test starts with a new host session.
        HostSession.NewSession()
    End Sub

    ''' <summary>
    ''' Undoes the constructor after each test: disposes forms, closes the connection, resets the
    ''' globals the tests touch, clears saved settings and removes the folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is copied first, because disposing a form removes it from OpenForms while the
        ' loop is still walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        ' Returns the project, centerline, group and unit scale to neutral values, so the next
        ' test picks its own.
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L : G("UnitSF") = 1.0
        ClearSettings()
        ' The folder delete can fail while a file is still held open; that is ignored and leaves
        ' the folder in the temporary directory.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ' Settings a test saves also go to the registry, which outlives the test's database.
    Private Shared Sub ClearSettings()
        ' Each section is deleted on its own. DeleteSetting raises an error for a section that
        ' does not exist, so one missing section must not stop the other from being cleared.
        For Each section In {"StationAlign", "AlignDBDefaults"}
            Try
                DeleteSetting("AlignmentDB", section)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Runs the statements in order on one short-lived SQLite connection. A failing statement
    ''' throws, and the statements after it do not run.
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
    ''' Returns each row as an object array in the SELECT's column order, and an empty list when
    ''' nothing matches. The tests index rows by column position.
    ''' </summary>
    Private Function Rows(sql As String) As List(Of Object())
        Dim res As New List(Of Object())
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        ' The upper bound is FieldCount − 1, so the array holds exactly one slot
                        ' per column.
                        Dim v(r.FieldCount - 1) As Object
                        r.GetValues(v)
                        res.Add(v)
                    End While
                End Using
            End Using
        End Using
        Return res
    End Function

    ''' <summary>
    ''' The program keeps one shared ADODB connection (globalDbs). It is closed only when open,
    ''' since closing it again would raise an error. After closing, the program opens it anew and
    ''' sees rows written through SQLite.
    ''' </summary>
    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    ''' <summary>
    ''' Searches the whole control tree by name. Single throws when there is no match or more than
    ''' one, so a renamed or duplicated control fails loudly.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Yields every descendant depth first, each control before its children.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    ' Turns the switchboard to the page holding the button, as a user does, and clicks it.
    Private Shared Sub Click(sm As Skyline.SkylineMain, caption As String)
        ' The caption must belong to exactly one SimpleButton anywhere on the switchboard.
        Dim b = All(sm).OfType(Of SimpleButton)().Single(Function(x) x.Text = caption)
        Dim c As Control = b
        ' Walks up from the button and selects each NavigationPage it passes in its parent pane,
        ' so nested pages are all turned to the button's page before the click.
        Do Until c Is Nothing
            Dim page = TryCast(c, DevExpress.XtraBars.Navigation.NavigationPage)
            If page IsNot Nothing Then CType(page.Parent, DevExpress.XtraBars.Navigation.NavigationPane).SelectedPage = page
            c = c.Parent
        Loop
        b.PerformClick()
    End Sub

    ''' <summary>
    ''' The jobs report into lblStatus as "caption: result", for example "Draw Centerline 2D:
    ''' AcDbPolyline".
    ''' </summary>
    Private Shared Function Status(sm As Skyline.SkylineMain) As String
        Return Ctl(Of Control)(sm, "lblStatus").Text
    End Function

    ' The fixture polyline: (0,0) to (100,0), a quarter arc turning left to (150,50), then up to (150,150).
    Private Shared Function AddPolyline() As String
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        ' A bulge is the tangent of a quarter of the arc's sweep, so tan(π/8) gives a 90-degree
        ' counterclockwise arc from (100,0) to (150,50). Its chord of 70.71 gives radius 50 about
        ' (100,50).
        pl.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
        pl.AddVertexAt(2, New Point2d(150, 50), 0, 0, 0)
        pl.AddVertexAt(3, New Point2d(150, 150), 0, 0, 0)
        ' The handle text is what HostSession.QueueAnswers takes to answer a pick, and what the
        ' Alignment table's Handle column is compared with.
        Return AddEntity(pl)
    End Function

    ''' <summary>
    ''' Appends the entity to the current space in a committed transaction and returns its handle as
    ''' text.
    ''' </summary>
    Private Shared Function AddEntity(e As Entity) As String
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Gives the entity the drawing's current layer and other defaults before it is
            ' appended.
            e.SetDatabaseDefaults()
            ms.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return e.Handle.ToString()
        End Using
    End Function

    ' Model-space entities of a type.
    Private Shared Function Ents(Of T As Entity)() As List(Of T)
        ' Reads model space in a read-only transaction. Erased entities are skipped, so entities a
        ' job replaced or deleted are not counted.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim res As New List(Of T)
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                ' TryCast keeps only entities of type T. Ents(Of Entity) therefore returns
                ' everything in model space.
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If e IsNot Nothing AndAlso Not e.IsErased Then res.Add(e)
            Next
        End Using
        Return res
    End Function

    ' A non-public member of a form (its designer fields are Friend).
    Private Shared Function Member(o As Object, name As String) As Object
        ' The lookup searches public and non-public instance members, so Friend designer members
        ' are found. An unknown name throws on the Nothing that GetProperty returns.
        Return o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o)
    End Function

    ' Where a text sits: its alignment point when it is not left-aligned.
    Private Shared Function Spot(t As DBText) As Point3d
        ' A DBText placed by justification keeps its Position tied to the left baseline. The tests
        ' compare the alignment point instead, which is where the label was placed.
        Return If(t.IsDefaultAlignment, t.Position, t.AlignmentPoint)
    End Function

    Private Shared Function TextAt(text As String) As Point3d
        ' The label must appear exactly once in model space.
        Return Spot(Ents(Of DBText)().Single(Function(t) t.TextString = text))
    End Function

    Private Shared Sub Near(x As Double, y As Double, p As Point3d)
        ' Both coordinates must lie within 0.01 of the expected point; the message shows both
        ' points when they do not.
        Assert.True(Math.Abs(p.X - x) < 0.01 AndAlso Math.Abs(p.Y - y) < 0.01, String.Format("expected ({0},{1}), got ({2},{3})", x, y, p.X, p.Y))
    End Sub

    ' Closes each message box shown while it runs (Mono's MessageBoxForm) and keeps its caption and texts.
    Friend NotInheritable Class MessageBoxCloser
        Implements IDisposable
        ''' <summary>
        ''' Each entry reads "caption|text|text…": the form's caption, then every private string
        ''' field of the message box form.
        ''' </summary>
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread while any message loop runs, including the
        ''' modal loop of a shown message box. That is how Tick can close a box the code under test
        ''' is waiting on.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Public Sub New()
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        Private Sub Tick(sender As Object, e As EventArgs)
            ' The match is any open form whose type name contains "MessageBox". The list is
            ' copied, because Close changes OpenForms during the loop.
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
                Messages.Add(f.Text & "|" & String.Join("|", texts))
                f.Close()
            Next
        End Sub
        ''' <summary>
        ''' Only stops the timer; Messages stays readable after the Using block ends.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ' The fixture's centerline as NewCenterline writes it, with a group, picked on the switchboard; bulge b on the arc.
    Private Function Seeded(Optional b As Double = 0.41421356237309503, Optional s0 As Double = 0) As Skyline.SkylineMain
        ' A negative bulge turns the arc to the right, so the P.T. and END STA. rows are mirrored
        ' below the x axis, to (150,-50) and (150,-150).
        Dim y = If(b < 0, -1, 1)
        ' Writes the same station three times for Station, EQStation and SlopeStation. With s0 =
        ' 1234 and d = 100, it gives "1334, 1334, 1334".
        Dim st = Function(d As Double) Inv(s0 + d) & ", " & Inv(s0 + d) & ", " & Inv(s0 + d)
        ' The bulge sits on the P.C. row, the vertex where the arc starts. Active -1 is the
        ' database's true. The group row is tied to AID 1, with scale '50' and station type 0.
        Exec("INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Beg_MP, Length, SlopeLength, Active) VALUES " &
             "(1, 1, 'CL-1', 'main', '', 'AcDbPolyline', " & Inv(s0) & ", 0, " & Inv(EndSta) & ", " & Inv(EndSta) & ", -1)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, SlopeStation, StaDisplay, Desc, Code, X, Y, Z, Offset, Bulge) VALUES " &
             "(1, 0, " & st(0) & ", 1, 'BEGIN STA.', 'CLDEF', 0, 0, 0, 0, 0), (1, 0, " & st(100) & ", 1, 'P.C.', 'CLDEF', 100, 0, 0, 0, " & Inv(b) & "), " &
             "(1, 0, " & st(ArcEnd) & ", 1, 'P.T.', 'CLDEF', 150, " & 50 * y & ", 0, 0, 0), " &
             "(1, 0, " & st(EndSta) & ", 1, 'END STA.', 'CLDEF', 150, " & 150 * y & ", 0, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)")
        Return Picked()
    End Function

    ' The fixture's vertices from index first on, put straight into the centerline arrays with stations stored at sf times
    ' the drawing length; bulge b on the arc.
    Private Shared Sub Loaded(Optional b As Double = 0.41421356237309503, Optional sf As Double = 1, Optional first As Integer = 0)
        ' Skips the database and fills the centerline arrays directly, for tests of the geometry
        ' routines alone. The same y mirroring applies for a right-turning arc.
        Dim y = If(b < 0, -1, 1)
        ' stas holds drawing lengths 0, 100, 178.54 and 278.54; each is multiplied by sf when
        ' stored.
        Dim xs = {0.0, 100, 150, 150}, ys = {0.0, 0, 50 * y, 150 * y}, stas = {0.0, 100, ArcEnd, EndSta}, bs = {0.0, b, 0, 0}
        ' pts has rows 0–2 for x, y and z, with z left 0. With first = 1 the arrays hold 3
        ' vertices, starting at the P.C. (100,0).
        Dim pts(2, 3 - first) As Double, st(3 - first) As Double, bulg(3 - first) As Double
        For i = 0 To 3 - first
            pts(0, i) = xs(first + i) : pts(1, i) = ys(first + i) : st(i) = stas(first + i) * sf : bulg(i) = bs(first + i)
        Next
        ' The slope stations get a copy of the horizontal stations, so the two arrays stay
        ' separate while holding equal values.
        G("alignPTs") = pts : G("alignSTAs") = st : G("alignSSTAs") = st.Clone() : G("alignBulg") = bulg : G("UnitSF") = sf
    End Sub

    ' Behind the gate with the project, centerline 1 and group 1 picked on the switchboard.
    Private Shared Function Picked() As Skyline.SkylineMain
        ' Seeded has just written through SQLite, so the shared connection is closed first and the
        ' switchboard then reads the new rows.
        CloseDb()
        Dim sm = BehindTheGate()
        ' The centerline is chosen first, then group 1, which Seeded tied to centerline 1.
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = 1L
        Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue = 1L
        Return sm
    End Function

    ''' <summary>
    ''' Round-trip format in the invariant culture. SQL literals always use a period as the decimal
    ''' mark and keep every digit of values such as 100 + 25π.
    ''' </summary>
    Private Shared Function Inv(d As Double) As String
        Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    ' What ValidateLicense does after a successful check-out, then the project picked in its lookup.
    Private Shared Function BehindTheGate() As Skyline.SkylineMain
        ' Showing the switchboard brings up the login form. Last throws when none is open, and the
        ' test then fails before any check.
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        Application.OpenForms.OfType(Of Skyline.LoginForm)().Last().Close()
        ' These steps follow a successful licence check-out, in this order: license action, enable
        ' the project lookup, fill it, then pick project 1.
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        sm.CboProj.EditValue = 1L
        Return sm
    End Function

    ' New Centerline: the form's fields, then the pick of the polyline (its handle answers GetEntity).
    Private Shared Function NewCenterline(sm As Skyline.SkylineMain, handle As String, Optional caption As String = "New Centerline", Optional mat As Integer = 7, Optional first As Action(Of Form) = Nothing) As Form
        ' Opens New Centerline, or the Telecom variant named by caption, and fills the name and
        ' begin station. The plain form also gets material mat, saved as the default. The queued
        ' handle then answers the pick.
        Click(sm, caption)
        ' Takes the most recently opened form of either type, so an earlier form left open is not
        ' picked up.
        Dim na = Application.OpenForms.Cast(Of Form)().Last(Function(f) TypeOf f Is Skyline.NewAlignment OrElse TypeOf f Is Skyline.NewCenterlineTelecom)
        ' The hook runs before any field is filled. The Edit Materials test uses it to open the
        ' materials page first.
        If first IsNot Nothing Then first(na)
        Ctl(Of TextEdit)(na, "tbName").EditValue = "CL-A"
        Ctl(Of SpinEdit)(na, "Tbbstation1").EditValue = 0D
        If TypeOf na Is Skyline.NewAlignment Then
            ' The material, kept as the default.
            Ctl(Of LookUpEdit)(na, "LUMatdesc").EditValue = mat
            ' Saving the material as the default is what makes the next New Centerline open with
            ' it preselected.
            CType(Member(na, "btnDefault"), DevExpress.XtraBars.BarItem).PerformClick()
        End If
        Dim sel = Ctl(Of SimpleButton)(na, "CmdSelect")
        ' The select button is enabled only once the name is valid, so a failing name rule shows
        ' up here and not as a silent no-op click.
        Assert.True(sel.Enabled)
        ' The answer is queued before the click, because the click starts the pick that consumes
        ' it.
        HostSession.QueueAnswers(handle)
        sel.PerformClick()
        Return na
    End Function

    <Fact>
    Public Sub NewCenterline_PickedPolylineBecomesTheCurrentCenterline()
        Dim sm = BehindTheGate()
        Dim h = AddPolyline()
        Dim na = NewCenterline(sm, h)

        ' After a successful pick the form is either closed or hidden.
        Assert.True(na.IsDisposed OrElse Not na.Visible)
        Assert.True(sm.Visible)
        Dim al = Rows("SELECT AID, Name, Handle, EType, Length, MatKey FROM [Alignment]")
        Assert.Single(al)
        Assert.Equal(h, CStr(al(0)(2)))
        Assert.Equal("AcDbPolyline", CStr(al(0)(3)))
        Assert.Equal(EndSta, CDbl(al(0)(4)), 6)
        Dim pts = Rows("SELECT Station, Desc, X, Y FROM [Point] WHERE AID = " & CStr(al(0)(0)) & " ORDER BY Station")
        ' Stations rounded to four places: 0, 100, 178.5398 and 278.5398.
        Assert.Equal({0.0, 100.0, Math.Round(ArcEnd, 4), Math.Round(EndSta, 4)}, pts.Select(Function(p) Math.Round(CDbl(p(0)), 4)).ToArray())
        Assert.Equal("BEGIN STA.", CStr(pts(0)(1)))
        ' The P.C. and P.T. descriptions carry more text after "<", so only the start is compared.
        Assert.StartsWith("P.C. <", CStr(pts(1)(1)))
        Assert.StartsWith("P.T. <", CStr(pts(2)(1)))
        Assert.Equal("END STA.", CStr(pts(3)(1)))
        ' The END STA. turns no more: it keeps no deflection of the P.T. before it.
        Assert.Equal(0.0, CDbl(Rows("SELECT DefAngle FROM [Point] WHERE Desc = 'END STA.'").Single()(0)))
        ' The write is logged exactly once in TriggerEvents.
        Assert.Single(Rows("SELECT IDRange FROM [TriggerEvents] WHERE EventName = 'Write Alignment'"))
        ' The switchboard took the new centerline as the current one.
        Assert.Equal(CLng(al(0)(0)), CLng(G("alignID")))
        ' The switchboard loaded the new centerline's stations too: the last one is the end at
        ' 278.54.
        Assert.Equal(EndSta, CType(G("alignSTAs"), Double()).Last(), 6)
        ' The material saved as default comes back preselected on the next centerline.
        Assert.Equal(7, CInt(al(0)(5)))
        ' A second New Centerline form is opened only to see which material it starts with.
        Click(sm, "New Centerline")
        Assert.Equal(7, CInt(Ctl(Of LookUpEdit)(Application.OpenForms.OfType(Of Skyline.NewAlignment)().Last(), "LUMatdesc").EditValue))
    End Sub

    ' The seed's PIPE category lists the PIPE materials; the END STA. row, left without a bulge, reads back as the
    ' polyline's last vertex.
    <Fact>
    Public Sub NewCenterline_OffersTheSeedCategorysMaterialsAndIsDrawnToItsLastVertex()
        Dim sm = BehindTheGate()
        Click(sm, "New Centerline")
        Dim na = Application.OpenForms.OfType(Of Skyline.NewAlignment)().Last()
        ' The lookup's data source is a BindingSource over rows; only the seed's single PIPE
        ' material may be listed.
        Dim mats = CType(Ctl(Of LookUpEdit)(na, "LUMatdesc").Properties.DataSource, BindingSource)
        Assert.Equal({"12in steel"}, mats.Cast(Of DataRowView)().Select(Function(r) CStr(r("matdesc"))))
        ' The form is closed unused, so NewCenterline opens a fresh one.
        na.Close()
        NewCenterline(sm, AddPolyline())
        Click(sm, "Draw Centerline 2D")
        ' Only the drawn centerline is on ALIGNMENT_CL. The picked polyline stays on its default
        ' layer.
        Dim pl = Ents(Of Polyline)().Single(Function(p) p.Layer = "ALIGNMENT_CL")
        Near(150, 150, pl.EndPoint)
        Assert.Equal(EndSta, pl.Length, 6)
    End Sub

    ' Edit Materials shows the switchboard modally on its materials page; the material added there is listed when it
    ' closes, and the centerline is made with it.
    <Fact>
    Public Sub EditMaterials_AddedMaterialMakesTheCenterline()
        Dim sm = BehindTheGate()
        Dim page = ""
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                ' The handler acts once, and only after the switchboard is shown modally from the
                ' New Centerline form. Before that, sm.Modal is false.
                If page <> "" OrElse Not sm.Modal Then Return
                Try
                    page = sm.navProject.SelectedPage.Name
                    Ctl(Of TextEdit)(sm, "edMatDesc").EditValue = "16in plastic"
                    Ctl(Of LookUpEdit)(sm, "edMatCategory").EditValue = "PIPE"
                    Click(sm, "Add Material")
                Catch ex As Exception
                    ' Any failure is kept in page, so the assertion on page shows the error
                    ' message and not a hang.
                    page = ex.Message
                Finally
                    ' Cancel ends the modal switchboard on every path, which returns control to
                    ' NewCenterline.
                    sm.DialogResult = DialogResult.Cancel
                End Try
            End Sub
            t.Start()
            ' mat:=8 selects the material added in the dialog, which takes the next key after the
            ' seeded 7.
            NewCenterline(sm, AddPolyline(), mat:=8, first:=Sub(na) CType(Member(na, "BtnEditMaterials"), DevExpress.XtraBars.BarItem).PerformClick())
        End Using
        Assert.Equal("pgMaterials", page)
        ' The added material is saved under the current project (ProjID 1), unlike the seed's
        ' project-0 material.
        Assert.Equal({8L, 1L}, Rows("SELECT MatKey, ProjID FROM [MatDesc] WHERE MatDesc = '16in plastic' AND MatCategory = 'PIPE'")(0))
        Assert.Equal(8L, CLng(Rows("SELECT MatKey FROM [Alignment]")(0)(0)))
        ' Reopening the switchboard modally must not leave a login form open.
        Assert.Empty(Application.OpenForms.OfType(Of Skyline.LoginForm)())
    End Sub

    <Fact>
    Public Sub NewCenterlineTelecom_PickedPolylineBecomesTheCurrentCenterline()
        ' Set before the switchboard is built, since the Telecom button this test clicks must be
        ' on it.
        G("licenseType") = CShort(4)
        Dim sm = BehindTheGate()
        Dim h = AddPolyline()
        Dim tel = NewCenterline(sm, h, "New Centerline (Telecom)")
        Assert.IsType(Of Skyline.NewCenterlineTelecom)(tel)

        Assert.True(sm.Visible)
        Dim al = Rows("SELECT AID, Handle, Length FROM [Alignment]")
        Assert.Single(al)
        Assert.Equal(h, CStr(al(0)(1)))
        ' The Telecom path is checked to four decimals: 278.54.
        Assert.Equal(EndSta, CDbl(al(0)(2)), 4)
        ' The P.T. description carries extra text, hence LIKE; its station is 178.5398.
        Assert.Equal(Math.Round(ArcEnd, 4), Math.Round(CDbl(Rows("SELECT Station FROM [Point] WHERE Desc LIKE 'P.T.%'")(0)(0)), 4))
        Assert.Equal(CLng(al(0)(0)), CLng(G("alignID")))
    End Sub

    ' A polyline whose last segment is the quarter arc: the centerline ends at the arc's end, as long as the arc.
    <Fact>
    Public Sub NewCenterlineTelecom_PolylineEndingOnAnArcEndsAtTheArcsEnd()
        G("licenseType") = CShort(4)
        Dim sm = BehindTheGate()
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
        pl.AddVertexAt(2, New Point2d(150, 50), 0, 0, 0)
        ' The closer records any message box the pick raises, and the test requires that none
        ' appeared.
        Using closer As New MessageBoxCloser()
            NewCenterline(sm, AddEntity(pl), "New Centerline (Telecom)")
            Assert.Empty(closer.Messages)
        End Using
        ' The centerline is 100 + 25π ≈ 178.54 long and stops where the arc stops.
        Assert.Equal(ArcEnd, CDbl(Rows("SELECT Length FROM [Alignment]")(0)(0)), 4)
        Dim last = Rows("SELECT Desc, Station FROM [Point] ORDER BY Station").Last()
        Assert.Equal("END STA.", CStr(last(0)))
        Assert.Equal(ArcEnd, CDbl(last(1)), 4)
    End Sub

    <Fact>
    Public Sub EditCenterline_UpdatesTheAttributesAndTheGroupStationType()
        Dim sm = Seeded()
        Click(sm, "Edit Centerline")
        ' The switchboard hides while Edit Centerline is open.
        Assert.False(sm.Visible)
        Dim ea = Application.OpenForms.OfType(Of Skyline.EditAlignment)().Last()
        Ctl(Of ComboBoxEdit)(ea, "cbDesignator").Text = "DES-7"
        Ctl(Of ComboBoxEdit)(ea, "cbRouteType").Text = "Gathering"
        Ctl(Of CheckEdit)(ea, "chkInterstate").Checked = True
        ' The second scan option sets both the centerline's UseSlope and its group's station type
        ' to 1.
        Ctl(Of RadioGroup)(ea, "radScanOption").SelectedIndex = 1
        Using closer As New MessageBoxCloser()
            Ctl(Of SimpleButton)(ea, "CmdUpdateAlign").PerformClick()
            Assert.Contains(closer.Messages, Function(m) m.Contains("Update Alignment Successfully!"))
        End Using
        Dim al = Rows("SELECT Designator, RouteType, ProductType, Interstate, UseSlope FROM [Alignment] WHERE AID = 1")(0)
        ' ProductType was not edited, and reads back as "Unknown".
        Assert.Equal({"DES-7", "Gathering", "Unknown"}, {CStr(al(0)), CStr(al(1)), CStr(al(2))})
        Assert.True(CBool(al(3)))
        Assert.True(CBool(al(4)))
        Assert.Equal(1, CInt(Rows("SELECT StaType FROM [Group] WHERE GroupID = 1")(0)(0)))
        ea.Close()
        ' Closing the edit form brings the switchboard back.
        Assert.True(sm.Visible)
    End Sub

    ' A centerline written without a parent reads Parent_AID 0, so choosing it shows its own Interstate flag; a product
    ' type outside the list's items shows as it is and Update keeps it; the Update button shows its caption.
    <Fact>
    Public Sub EditCenterline_ChoosingACenterlineShowsItsInterstateFlagAndProductType()
        Dim sm = Seeded()
        ' This centerline has no Parent_AID, and its Interstate is -1 (true) with product type
        ' 'Oil'.
        Exec("INSERT INTO [Alignment] (AID, ProjID, Name, Designator, ProductType, LineType, RouteType, Active, Interstate) VALUES (2, 1, 'CL-2', 'D', 'Oil', 'L', 'R', -1, -1)")
        Click(sm, "Edit Centerline")
        Dim ea = Application.OpenForms.OfType(Of Skyline.EditAlignment)().Last()
        Ctl(Of LookUpEdit)(ea, "CboAlignments").EditValue = 2L
        Assert.True(Ctl(Of CheckEdit)(ea, "chkInterstate").Checked)
        Assert.Equal("Oil", Ctl(Of ComboBoxEdit)(ea, "cbProductType").Text)
        Dim update = Ctl(Of SimpleButton)(ea, "CmdUpdateAlign")
        ' The caption is painted by a child ButtonBase, so that face is rendered to a bitmap.
        Dim face = update.Controls.OfType(Of ButtonBase)().Single()
        Using bmp As New Drawing.Bitmap(face.Width, face.Height)
            face.DrawToBitmap(bmp, face.ClientRectangle)
            ' Counts dark pixels (brightness under 0.4) along the middle row, skipping 6 pixels at
            ' each side. At least 10 dark pixels means caption text was painted.
            Assert.InRange(Enumerable.Range(6, face.Width - 12).Count(Function(x) bmp.GetPixel(x, face.Height \ 2).GetBrightness() < 0.4), 10, face.Width)
        End Using
        Using closer As New MessageBoxCloser()
            update.PerformClick()
        End Using
        ' Update keeps 'Oil' even though it is not one of the list's items.
        Assert.Equal("Oil", CStr(Rows("SELECT ProductType FROM [Alignment] WHERE AID = 2")(0)(0)))
    End Sub

    <Fact>
    Public Sub StationMajor_LabelsEveryHundredAlongTheCenterline()
        Dim sm = Seeded()
        Click(sm, "Station Major")
        Assert.Equal("Station Major: 0", Status(sm))
        ' 1+00 is the P.C. at the end of the first tangent.
        Near(100, 0, TextAt("1+00"))
        ' 2+00 is 200 − 178.54 = 21.46 up the last leg from (150,50), so it sits at (150, 71.46).
        Near(150, 200 - ArcEnd + 50, TextAt("2+00"))
        ' Only 1+00 and 2+00 are labelled: station 0 gets no label, and 3+00 lies past the end at
        ' 278.54.
        Assert.Equal(2, Ents(Of DBText)().Count)
        Assert.Equal(2, Ents(Of Line)().Where(Function(l) l.Layer = "MAJORTIC").Count())
    End Sub

    <Fact>
    Public Sub StationMinor_LabelsOnTheArcFollowItsLength()
        Dim sm = Seeded()
        Click(sm, "Station Minor")
        ' Five labels: 0+50, 1+00, 1+50, 2+00 and 2+50.
        Assert.Equal(5, Ents(Of DBText)().Count)
        Near(50, 0, TextAt("0+50"))
        ' 50 along the arc of radius 50 about (100,50): one radian on from (100,0).
        Near(100 + 50 * Math.Sin(1), 50 - 50 * Math.Cos(1), TextAt("1+50"))
        ' 250 − 178.54 = 71.46 up the last leg gives (150, 121.46).
        Near(150, 250 - ArcEnd + 50, TextAt("2+50"))
        Assert.Equal(5, Ents(Of Line)().Where(Function(l) l.Layer = "MINORTIC").Count())
    End Sub

    <Fact>
    Public Sub StationMinor_FromAnOddBeginStationTicksUpToTheLastMultiple()
        ' 12+34 to 15+12.54: ticks at 12+50 to 15+00, the last 266 along on the last leg.
        Dim sm = Seeded(s0:=1234)
        Click(sm, "Station Minor")
        ' Six ticks: 1250, 1300, 1350, 1400, 1450 and 1500.
        Assert.Equal(6, Ents(Of Line)().Where(Function(l) l.Layer = "MINORTIC").Count())
        ' 1500 − 1234 = 266 along, which is 87.46 past the P.T., at (150, 137.46).
        Near(150, 266 - ArcEnd + 50, TextAt("15+00"))
    End Sub

    <Fact>
    Public Sub StationMP_InsertsTheMarkerBlockAtEachPost()
        Dim sm = Seeded()
        ' A marker every 0.05 mile (264 ft) with two decimals; the marker block has an MP attribute.
        Dim mp = Path.Combine(_dir, "mp1.dwg")
        ' Only the file's path is needed, so an empty file is enough; the block itself is defined
        ' in the drawing.
        System.IO.File.WriteAllText(mp, "")
        Dim us As New Skyline.BSD_Settings
        ' Saved to the registry's StationAlign section, which ClearSettings empties after the
        ' test.
        us.SaveSettings("AlignmentDB", "StationAlign", "MPFilename", mp, "ALIGNDB", "")
        us.SaveSettings("AlignmentDB", "StationAlign", "MpEverymile", "0.05", "ALIGNDB", "")
        us.SaveSettings("AlignmentDB", "StationAlign", "Mpformat", "2", "ALIGNDB", "")
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            ' The block name matches the saved file name without its extension.
            Dim def As New BlockTableRecord With {.Name = "mp1"}
            bt.Add(def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim att As New AttributeDefinition(Point3d.Origin, "", "MP", "Mile post", ObjectId.Null)
            def.AppendEntity(att)
            tr.AddNewlyCreatedDBObject(att, True)
            tr.Commit()
        End Using

        Click(sm, "Station MP")
        Dim refs = Ents(Of BlockReference)()
        Assert.Single(refs)
        ' One post only: 264 is 85.46 past the P.T., at (150, 135.46); the next post at 528 lies
        ' past the end.
        Near(150, 264 - ArcEnd + 50, refs(0).Position)
        ' The last leg runs along +y, so the block is turned a quarter turn.
        Assert.Equal(Math.PI / 2, refs(0).Rotation, 6)
        Assert.Equal("MP", refs(0).Layer)
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ar = CType(tr.GetObject(refs(0).AttributeCollection(0), OpenMode.ForRead), AttributeReference)
            Assert.Equal("0.05", ar.TextString)
        End Using
    End Sub

    <Fact>
    Public Sub StationEquations_MarkEachEquationOnTheCenterline()
        ' The second equation, at station 400, lies beyond the end at 278.54.
        Exec("INSERT INTO [Equation] (AID, StaBehind, StaAhead, MPBehind, MPAhead, EQType, Active) VALUES (1, 200, 250, 0, 0, '0', -1), (1, 400, 450, 0, 0, '0', -1)")
        Dim sm = Seeded()
        Click(sm, "Station Equations")
        ' Only the equation inside the centerline (ends at 278.54): a line across it at station 200 and its labels.
        Dim texts = Ents(Of DBText)().Select(Function(t) t.TextString).OrderBy(Function(t) t).ToArray()
        ' Sorted, so the labels compare in a fixed order.
        Assert.Equal({"AH 2+50", "BK 2+00", "EQ 1"}, texts)
        Dim eq = Ents(Of Entity)().Single(Function(e) TypeOf e Is Polyline OrElse TypeOf e Is Polyline2d)
        Assert.Equal("ALIGN_EQUATIONS", eq.Layer)
        Dim c = CType(eq, Curve)
        Near(150, 200 - ArcEnd + 50, New Point3d((c.StartPoint.X + c.EndPoint.X) / 2, (c.StartPoint.Y + c.EndPoint.Y) / 2, 0))
        ' The equation line is 80 long, centred on station 200 at (150, 71.46).
        Assert.Equal(80, c.StartPoint.DistanceTo(c.EndPoint), 6)
    End Sub

    <Fact>
    Public Sub DeleteStationLabels_ErasesOnlyTheStationing()
        Dim sm = Seeded()
        Dim h = AddPolyline()
        Click(sm, "Station Major")
        Click(sm, "Station Minor")
        ' Two major labels plus five minor labels make seven.
        Assert.Equal(7, Ents(Of DBText)().Count)
        Click(sm, "Delete Station Labels")
        Assert.Empty(Ents(Of DBText)())
        Assert.Empty(Ents(Of Line)())
        ' The user's own polyline survives the delete.
        Assert.Equal(h, Ents(Of Polyline)().Single().Handle.ToString())
    End Sub

    <Fact>
    Public Sub DrawCenterline2D_DrawsTheArcAndReplacesAnEarlierDrawing()
        Dim sm = Seeded()
        Click(sm, "Draw Centerline 2D")
        Assert.Equal("Draw Centerline 2D: AcDbPolyline", Status(sm))
        ' Drawing again replaces the first drawing, so only one polyline remains.
        Click(sm, "Draw Centerline 2D")
        Dim pl = Ents(Of Polyline)().Single()
        Assert.Equal("ALIGNMENT_CL", pl.Layer)
        Assert.Equal(4, pl.NumberOfVertices)
        Assert.Equal(EndSta, pl.Length, 6)
        ' The arc's bulge is carried over from the stored P.C. row.
        Assert.Equal(Math.Tan(Math.PI / 8), pl.GetBulgeAt(1), 9)
        ' The drawn centerline starts with width 1.0, unlike the zero-width picked polyline.
        Assert.Equal(1.0, pl.GetStartWidthAt(0))
    End Sub

    <Fact>
    Public Sub DrawCenterline3D_DrawsThePoints()
        Dim sm = Seeded()
        Click(sm, "Draw Centerline 3D")
        Assert.Equal("Draw Centerline 3D: AcDb3dPolyline", Status(sm))
        Dim pl = Ents(Of Polyline3d)().Single()
        Assert.Equal("ALIGNMENT_CL", pl.Layer)
        Near(150, 150, pl.EndPoint)
        Near(0, 0, pl.StartPoint)
    End Sub

    <Fact>
    Public Sub DrawSegments_DrawsEachSegmentBetweenPICircles()
        Dim sm = Seeded()
        Click(sm, "Draw Segments")
        ' One circle for each of the four vertices.
        Assert.Equal(4, Ents(Of Circle)().Where(Function(c) c.Layer = "PI_CIRCLE").Count())
        Dim segs = Ents(Of Polyline)()
        Assert.Equal(3, segs.Count)
        ' Each segment stops at the circles (radius 0.5); the arc keeps its bulge.
        Near(0.5, 0, segs(0).StartPoint)
        ' The first segment is trimmed by the 0.5 radius at both ends: (0.5,0) to (99.5,0).
        Near(99.5, 0, segs(0).EndPoint)
        Assert.Equal(Math.Tan(Math.PI / 8), segs(1).GetBulgeAt(0), 9)
    End Sub

    <Fact>
    Public Sub DrawReverse2D_ReplacesTheDrawnCenterlineByOneFromTheEnd()
        Dim sm = Seeded()
        Click(sm, "Draw Centerline 2D")
        Click(sm, "Draw Reverse 2D")
        Assert.Equal("Draw Reverse 2D: AcDbPolyline", Status(sm))
        Dim pl = Ents(Of Polyline)().Single()
        Near(150, 150, pl.StartPoint)
        Near(0, 0, pl.EndPoint)
        ' Walking the arc backwards turns it clockwise, so the bulge changes sign.
        Assert.Equal(-Math.Tan(Math.PI / 8), pl.GetBulgeAt(1), 9)
        Assert.Equal(1.0, pl.GetStartWidthAt(0))
        Assert.Equal(EndSta, pl.Length, 6)
    End Sub

    <Fact>
    Public Sub DrawReverse3D_ReplacesTheDrawnCenterlineByOneFromTheEnd()
        ' The first argument is the bulge: 0 turns the arc into a straight chord from (100,0) to
        ' (150,50), with the same end points.
        Dim sm = Seeded(0)
        Click(sm, "Draw Centerline 2D")
        Click(sm, "Draw Reverse 3D")
        Assert.Equal("Draw Reverse 3D: AcDb3dPolyline", Status(sm))
        Dim pl = Ents(Of Polyline3d)().Single()
        Near(150, 150, pl.StartPoint)
        Near(0, 0, pl.EndPoint)
    End Sub

    <Fact>
    Public Sub RedrawCenterline_DrawsItOnTheCenterlineLayer()
        Dim sm = Seeded()
        Click(sm, "Redraw Centerline")
        Dim pl = Ents(Of Polyline)().Single()
        ' The status names the handle of the polyline just drawn.
        Assert.Equal("Redraw Centerline: " & pl.Handle.ToString(), Status(sm))
        Assert.Equal("ALIGNMENT_CL", pl.Layer)
        Assert.Equal(EndSta, pl.Length, 6)
    End Sub

    <Fact>
    Public Sub NewCenterline_From2dAnd3dPolylines()
        Dim sm = BehindTheGate()
        ' An old-style 2D polyline along the same path: the arc's length again.
        Dim pts As New Point3dCollection({New Point3d(0, 0, 0), New Point3d(100, 0, 0), New Point3d(150, 50, 0), New Point3d(150, 150, 0)})
        ' The bulges are given per vertex, with tan(π/8) on the second vertex, as in the fixture.
        Dim h2 = AddEntity(New Polyline2d(Poly2dType.SimplePoly, pts, 0, False, 0, 0, New DoubleCollection({0, Math.Tan(Math.PI / 8), 0, 0})))
        NewCenterline(sm, h2)
        Dim a2 = Rows("SELECT AID, EType, Length FROM [Alignment]").Single()
        Assert.Equal("AcDb2dPolyline", CStr(a2(1)))
        Assert.Equal(EndSta, CDbl(a2(2)), 4)
        ' Four points are written, one for each vertex.
        Assert.Equal(4, Rows("SELECT PID FROM [Point] WHERE AID = " & CStr(a2(0))).Count)

        ' A 3D polyline rising 30 on its second leg, picked with slope stationing: horizontal 50 + 40, slope 50 + 50.
        Dim h3 = AddEntity(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 0), New Point3d(30, 40, 0), New Point3d(30, 80, 30)}), False))
        Click(sm, "New Centerline")
        Dim na = Application.OpenForms.OfType(Of Skyline.NewAlignment)().Last()
        Ctl(Of TextEdit)(na, "tbName").EditValue = "CL-3D"
        Ctl(Of LookUpEdit)(na, "LUMatdesc").EditValue = 7
        Ctl(Of CheckEdit)(na, "obSlope").Checked = True
        HostSession.QueueAnswers(h3)
        Ctl(Of SimpleButton)(na, "CmdSelect").PerformClick()
        Dim a3 = Rows("SELECT AID, EType, Length, SlopeLength, UseSlope FROM [Alignment] WHERE Name = 'CL-3D'").Single()
        Assert.Equal("AcDb3dPolyline", CStr(a3(1)))
        ' Plan lengths are 50 + 40 = 90. The rising leg is √(40² + 30²) = 50 long, so the slope
        ' length is 100.
        Assert.Equal({90.0, 100.0}, {CDbl(a3(2)), CDbl(a3(3))})
        Assert.True(CBool(a3(4)))
        Dim p3 = Rows("SELECT Station, SlopeStation, EQStation FROM [Point] WHERE AID = " & CStr(a3(0)) & " ORDER BY Station").Last()
        ' With slope stationing, the end's equation station follows the slope station (100), not
        ' the plan station (90).
        Assert.Equal({90.0, 100.0, 100.0}, {CDbl(p3(0)), CDbl(p3(1)), CDbl(p3(2))})
        Assert.Equal(CLng(a3(0)), CLng(G("alignID")))
    End Sub

    <Fact>
    Public Sub NewCenterline_AWrongOrMissingPickWritesNothingAndBringsTheFormBack()
        Dim sm = BehindTheGate()
        ' A Line is not a polyline, so the pick is refused.
        Dim line = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        Using closer As New MessageBoxCloser()
            Dim na = NewCenterline(sm, line)
            Assert.True(na.Visible)
            Assert.Contains(closer.Messages, Function(m) m.Contains("Wrong Entity Type Selected!"))
            ' Nothing answers the next pick: cancelled.
            Ctl(Of SimpleButton)(na, "CmdSelect").PerformClick()
            Assert.True(na.Visible)
            Assert.Contains(closer.Messages, Function(m) m.Contains("Nothing Selected!"))
        End Using
        Assert.Empty(Rows("SELECT AID FROM [Alignment]"))
        Assert.Empty(Rows("SELECT PID FROM [Point]"))
        ' The switchboard stays hidden while the New Centerline form is still open.
        Assert.False(sm.Visible)
    End Sub

    <Fact>
    Public Sub NewCenterline_AFiftyCharacterNameBlocksThePick()
        Dim sm = BehindTheGate()
        Click(sm, "New Centerline")
        Dim na = Application.OpenForms.OfType(Of Skyline.NewAlignment)().Last()
        Ctl(Of LookUpEdit)(na, "LUMatdesc").EditValue = 7
        Dim sel = Ctl(Of SimpleButton)(na, "CmdSelect")
        ' Names of 50 characters or more disable the pick; 49 is the longest accepted, and an
        ' empty name disables it too.
        Ctl(Of TextEdit)(na, "tbName").EditValue = New String("N"c, 50)
        Assert.False(sel.Enabled)
        Ctl(Of TextEdit)(na, "tbName").EditValue = New String("N"c, 49)
        Assert.True(sel.Enabled)
        Ctl(Of TextEdit)(na, "tbName").EditValue = ""
        Assert.False(sel.Enabled)
    End Sub

    <Fact>
    Public Sub Stationing_OnARightTurningArcFromAnOddBeginStation()
        ' The centerline begins at 12+34: the first major station is 13+00, 66 along; 14+00 is 66 into the arc turning right;
        ' 15+00, 266 along, is on the last tangent before the end at 15+12.54.
        Dim sm = Seeded(-Math.Tan(Math.PI / 8), 1234)
        Click(sm, "Station Major")
        Assert.Equal(3, Ents(Of DBText)().Count)
        ' 1300 − 1234 = 66 along the first tangent.
        Near(66, 0, TextAt("13+00"))
        ' 166 along is 66 into the arc, 66/50 = 1.32 radians round from (100,0) about (100,−50).
        Near(100 + 50 * Math.Sin(66 / 50.0), -(50 - 50 * Math.Cos(66 / 50.0)), TextAt("14+00"))
        ' 266 along is 87.46 past the P.T., down the mirrored last leg.
        Near(150, -(50 + 266 - ArcEnd), TextAt("15+00"))
        ' The label runs along the arc's tangent there.
        Assert.Equal(2 * Math.PI - 66 / 50.0, Ents(Of DBText)().Single(Function(t) t.TextString = "14+00").Rotation Mod (2 * Math.PI), 6)
    End Sub

    <Fact>
    Public Sub Stationing_OnSlopeStationsWhenSetSo()
        ' A 3D centerline as NewCenterline writes it: horizontal 0, 50, 90; slope 0, 50, 100 (the second leg rises 30).
        Exec("INSERT INTO [Alignment] (AID, ProjID, Name, Handle, EType, Beg_Station, Length, SlopeLength, UseSlope, Active) VALUES (1, 1, 'CL-3D', '', 'AcDb3dPolyline', 0, 90, 100, -1, -1)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, SlopeStation, StaDisplay, Desc, X, Y, Z, Bulge) VALUES " &
             "(1, 0, 0, 0, 0, 1, 'BEGIN STA.', 0, 0, 0, 0), (1, 0, 50, 50, 50, 1, 'P.I.', 30, 40, 0, 0), (1, 0, 90, 100, 100, 1, 'END STA.', 30, 80, 30, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', '50', 0, 1, 0, 0)")
        Dim sm = Picked()
        Dim us As New Skyline.BSD_Settings
        ' Minor ticks every 25, counted on slope stations because Horizontal is off.
        us.SaveSettings("AlignmentDB", "StationAlign", "MinorTicSpacing", "25", "ALIGNDB", "")
        us.SaveSettings("AlignmentDB", "StationAlign", "Horizontal", False, "ALIGNDB", "")
        Click(sm, "Station Minor")
        ' Four labels, at slope stations 25, 50, 75 and 100.
        Assert.Equal(4, Ents(Of DBText)().Count)
        ' The first leg runs 50 long from (0,0) to (30,40); half way along is (15,20).
        Near(15, 20, TextAt("0+25"))
        ' 25 up the rising leg is 20 along it in plan (a horizontal 0+75 would sit at 25).
        Near(30, 60, TextAt("0+75"))
        ' Slope station 100 is the end vertex.
        Near(30, 80, TextAt("1+00"))
    End Sub

    <Fact>
    Public Sub NewCenterline_CanHideStationsOfDeflectionsUnderADegree()
        Dim sm = BehindTheGate()
        Dim pl As New Polyline()
        ' The first bend turns atan(0.5/100) ≈ 0.29 degrees. The second turns atan(99.5/100) −
        ' 0.29 ≈ 44.6 degrees.
        For Each p In {New Point2d(0, 0), New Point2d(100, 0), New Point2d(200, 0.5), New Point2d(300, 100)}
            pl.AddVertexAt(pl.NumberOfVertices, p, 0, 0, 0)
        Next
        Dim h = AddEntity(pl)
        Click(sm, "New Centerline")
        Dim na = Application.OpenForms.OfType(Of Skyline.NewAlignment)().Last()
        Ctl(Of LookUpEdit)(na, "LUMatdesc").EditValue = 7
        ' This option hides labels for bends under one degree.
        Ctl(Of CheckEdit)(na, "CblessthanDegree").Checked = True
        HostSession.QueueAnswers(h)
        Ctl(Of SimpleButton)(na, "CmdSelect").PerformClick()
        ' The 0.29-degree bend loses its station label; the 45-degree bend and both ends keep theirs.
        Dim shown = Rows("SELECT StaDisplay FROM [Point] ORDER BY Station").Select(Function(r) CInt(r(0))).ToArray()
        ' In station order: begin shown, the 0.29-degree bend hidden, the 44.6-degree bend shown,
        ' end shown.
        Assert.Equal({1, 0, 1, 1}, shown)
    End Sub

    ' A polyline ending on the quarter arc: its last vertex is the END STA. at the arc's end.
    <Fact>
    Public Sub NewCenterline_EndingOnAnArcGetsItsEndStation()
        Dim sm = BehindTheGate()
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
        pl.AddVertexAt(2, New Point2d(150, 50), 0, 0, 0)
        NewCenterline(sm, AddEntity(pl))
        ' The last point is the arc's end vertex (150,50), at station 178.54.
        Dim last = Rows("SELECT Station, Desc FROM [Point] ORDER BY Station").Last()
        Assert.Equal("END STA.", CStr(last(1)))
        Assert.Equal(ArcEnd, CDbl(last(0)), 6)
        Assert.Equal(ArcEnd, CDbl(Rows("SELECT Length FROM [Alignment]")(0)(0)), 6)
    End Sub

    ' The segment nearest a point is one its perpendicular foot falls on: (50,-10) lies before the arc's chord and the
    ' last leg, and (160,100) past the first leg and the arc's chord.
    <Fact>
    Public Sub NearestSegment_IsOneThePointsFootFallsOn()
        Loaded()
        ' (50,−10) drops straight onto the first leg, at (50,0), so segment 0 is returned.
        Assert.Equal(0L, New Skyline.glbUtils().calcdis2Seg(50, -10))
        ' (160,100) drops onto the last leg, at x = 150, so segment 2 is returned. The index
        ' counts from 0.
        Assert.Equal(2L, New Skyline.glbUtils().calcdis2Seg(160, 100))
    End Sub

    ' With stations stored at twice the drawing length, the station halfway round the arc still lands on it, 45 degrees
    ' round from the P.C.
    <Fact>
    Public Sub StationOnTheArc_LandsOnItWhateverTheUnitScale()
        ' Stations are stored at twice the drawing length, with UnitSF 2.
        Loaded(sf:=2)
        ' 12.5π is half the arc's 25π, so this station is the arc's midpoint, doubled for the
        ' scale.
        Dim sta = 2 * (100 + 12.5 * Math.PI)
        ' 45 degrees round from (100,0) about (100,50) gives about (135.36, 14.64).
        Dim x = 100 + 50 * Math.Sin(Math.PI / 4), y = 50 - 50 * Math.Cos(Math.PI / 4)
        ' One routine returns the point; the next writes it to ptCalcX and ptCalcY.
        Dim p = New Skyline.glbUtils().calc_XYFromHSta(sta)
        Near(x, y, New Point3d(p.x, p.y, 0))
        Call New Skyline.glbUtils().calc_ptFromHSta(sta)
        Near(x, y, New Point3d(CDbl(G("ptCalcX")), CDbl(G("ptCalcY")), 0))
        ' A sheet cut there, from its start and to its end; the arc left after the start cut sweeps 45 degrees.
        Call New Skyline.glbUtils().calc_endpt(sta, 2 * EndSta)
        Dim cut = CType(G("shtAlignPts"), Double(,))
        Near(x, y, New Point3d(cut(0, 0), cut(1, 0), 0))
        ' The arc left after the cut sweeps 45 degrees, so its bulge is tan(45°/4) = tan(π/16).
        Assert.Equal(Math.Tan(Math.PI / 16), CType(G("shtAlignBulge"), Double())(0), 6)
        Call New Skyline.glbUtils().calc_endpt(0, sta)
        cut = CType(G("shtAlignPts"), Double(,))
        ' Cutting from 0 to the midpoint leaves the begin point, the P.C. and the cut point, so
        ' the cut is the third point.
        Near(x, y, New Point3d(cut(0, 2), cut(1, 2), 0))
    End Sub

    ' The station and offset of a point (negative on the left) on or past an arc: 10 inside an arc that starts the
    ' centerline, 45 degrees round it; past its end, outside the left-turning arc is to the right, and inside the
    ' right-turning one too.
    <Fact>
    Public Sub PointOnOrPastAnArc_GetsItsStationAndSide()
        ' With first = 1 the centerline starts at the P.C., the arc's start, at station 100.
        Loaded(first:=1)
        ' A point 40 from the centre (100,50), 45 degrees round, lies 10 inside the left turn.
        Call New Skyline.glbUtils().calcstaByPt(100 + 40 * Math.Sin(Math.PI / 4), 50 - 40 * Math.Cos(Math.PI / 4), 0, 0)
        ' Station 100 + 12.5π, half way round; the offset is −10, on the left.
        Assert.Equal(100 + 12.5 * Math.PI, CDbl(G("ptStation")), 5)
        Assert.Equal(-10.0, CDbl(G("ptOffset")), 5)
        Loaded()
        ' (160,60) lies √(60² + 10²) = √3700 ≈ 60.83 from (100,50), so 10.83 outside the left
        ' turn, which is a positive offset.
        Call New Skyline.glbUtils().calcstaByPt(160, 60, 0, 1)
        Assert.Equal(Math.Sqrt(3700) - 50, CDbl(G("ptOffset")), 5)
        Loaded(-Math.Tan(Math.PI / 8))
        ' For the mirrored right-turning arc the centre is (100,−50). (145,−60) lies √2125 ≈ 46.10
        ' from it, so 3.90 inside, and inside a right turn is the right side.
        Call New Skyline.glbUtils().calcstaByPt(145, -60, 0, 1)
        Assert.Equal(50 - Math.Sqrt(2125), CDbl(G("ptOffset")), 5)
    End Sub

    ' The station type goes to the group of the centerline chosen on the form, not of the one preselected.
    <Fact>
    Public Sub EditCenterline_ChosenCenterlinesGroupGetsTheStationType()
        Dim sm = Seeded()
        Exec("INSERT INTO [Alignment] (AID, ProjID, Name, Active) VALUES (2, 1, 'CL-2', -1)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, scale, BorderID, statype, Overlap, Perp2Line) VALUES (2, 2, 'G-2', '50', 0, 0, 0, 0)")
        Click(sm, "Edit Centerline")
        Dim ea = Application.OpenForms.OfType(Of Skyline.EditAlignment)().Last()
        ' Switches the form from the preselected centerline 1 to centerline 2.
        Ctl(Of LookUpEdit)(ea, "CboAlignments").EditValue = 2L
        Ctl(Of RadioGroup)(ea, "radScanOption").SelectedIndex = 1
        Using closer As New MessageBoxCloser()
            Ctl(Of SimpleButton)(ea, "CmdUpdateAlign").PerformClick()
        End Using
        ' Group 1 keeps station type 0; only centerline 2's group gets 1.
        Assert.Equal({0, 1}, Rows("SELECT StaType FROM [Group] ORDER BY GroupID").Select(Function(r) CInt(r(0))).ToArray())
    End Sub
End Class
