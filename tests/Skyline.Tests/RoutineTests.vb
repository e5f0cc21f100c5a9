Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors
Imports AcadHost
Imports Core = Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

' The switchboard's routines behind the licence gate: a project with a straight centerline (0,0)-(200,0), entities put
' in the host's drawing, and each scan, import, calculation and code job run from its button.
<Collection("Skyline globals")>
Public Class RoutineTests
    Implements IDisposable

    ''' <summary>
    ''' The assembly that holds SkylineMain; the globals type is looked up in it by name, and every
    ''' read or write of a global goes through the G property below.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    ''' <summary>
    ''' A fresh directory per test instance, named with a dashless GUID, so each test's seed
    ''' database and picked files sit apart and Dispose can delete the whole tree.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_rt_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String
    ''' <summary>
    ''' The text of every message box CloseBoxes has closed, as "caption|field|field…"; tests assert
    ''' on substrings of these entries, and a test may clear the list between jobs.
    ''' </summary>
    Private ReadOnly _boxes As New List(Of String)
    ''' <summary>
    ''' The path to type into the next file dialog; CloseBoxes answers one dialog with it and then
    ''' sets it back to Nothing, so each file job needs its own assignment.
    ''' </summary>
    Private _pick As String
    ''' <summary>
    ''' Ticks every 100 ms on the UI thread; a modal box keeps pumping messages, so Tick still fires
    ''' while a job waits on a box or a dialog.
    ''' </summary>
    Private ReadOnly _timer As New Timer With {.Interval = 100}

    ''' <summary>
    ''' A transverse Mercator definition in US survey feet given to the lat/long jobs; both lat/long
    ''' tests feed it the same easting and northing and expect the same latitude and longitude back.
    ''' </summary>
    Private Const AlabamaEastUsFt As String = "+proj=tmerc +lat_0=30 +lon_0=-87.5 +k=0.999960 +x_0=200000 +y_0=0 +ellps=GRS80 +datum=NAD83 +units=us-ft +no_defs"

    Private Shared Property G(name As String) As Object
        Get
            ' Looked up on every access; the True argument makes a missing type throw at once
            ' instead of returning Nothing.
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' A public field is tried first, and a property is read only when no field has that
            ' name, so a name that is neither ends in a null reference here.
            Return If(f IsNot Nothing, f.GetValue(Nothing), m.GetProperty(name).GetValue(Nothing))
        End Get
        Set(value As Object)
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' Same lookup order as the getter; the value goes into a shared member, so it carries
            ' into later tests until Dispose resets it.
            If f IsNot Nothing Then f.SetValue(Nothing, value) Else m.GetProperty(name).SetValue(Nothing, value)
        End Set
    End Property

    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' MakeSeed creates the seeded database at this path and returns the file that Exec and
        ' Rows open with SQLite.
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        ' Worked: one project, one centerline CL-1 with vertices at x 0 and x 200 on y 0 and
        ' Beg_Station 0, so a station equals the x where the centerline is met; one group; and one
        ' ROADS layer whose code RD, description ROAD and base width 20 the crossing tests read
        ' back.
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active, UseSlope) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1, 0)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, SlopeStation, StaDisplay, x, Y, z, Bulge) VALUES (1, 0, 0, 0, 0, 1, 0, 0, 0, 0), (1, 0, 200, 200, 200, 1, 200, 0, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)",
             "INSERT INTO [Layer] (LayerName, LayerType, ProjID, LayerDesc, Code, BaseWidth, BackClearance, AheadClearance, ElevationClearance, EnterGrade, ExitGrade, UseGrade) VALUES ('ROADS', 0, 1, 'ROAD', 'RD', '20', '5', '5', '3', 0, 0, 0)")
        ' The OLE DB connection string the jobs use, naming Skyline.mdb in this test's directory;
        ' the same string goes into all three database globals below.
        Dim cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' Any shared connection still open is closed before the connection strings change, so it
        ' is not left open on an earlier test's file.
        CloseDb()
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = cs : G("SeedDB") = cs : G("DwgDB") = cs
        ' The licence type is reset for each test; Switchboard then plays the check-out itself.
        G("licenseType") = CShort(0)
        HostSession.EchoToConsole = False
        ' Each test starts a new host session, and its History is what Erased and the xref tests
        ' search.
        HostSession.NewSession()
        ' Started last, once the globals and the session are ready, so any box a job shows
        ' afterwards is closed.
        AddHandler _timer.Tick, AddressOf CloseBoxes
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first so CloseBoxes cannot tick over forms that are being
        ' disposed.
        _timer.Dispose()
        ' Copied with ToList because disposing a form takes it out of OpenForms during the loop;
        ' this disposes the switchboard and anything else left open.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        ' Closed before the directory is deleted, since an open connection may still hold the
        ' database file.
        CloseDb()
        ' The globals are shared by every test in the "Skyline globals" collection, so they are
        ' set back to empty strings and neutral ids for the next test.
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L : G("ProjectionParam") = ""
        ' A file still held open makes Delete throw; that is swallowed so cleanup never fails a
        ' test that passed.
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ' Closes each message box the jobs show and keeps its text; a file dialog is answered with _pick.
    Private Sub CloseBoxes(sender As Object, e As EventArgs)
        ' First pass: a file dialog is any form holding an editable drop-down combo and an Open or
        ' Save button, with the mnemonic ampersand removed before the compare.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            Dim name = All(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            Dim ok = All(f).OfType(Of Button)().FirstOrDefault(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", "")))
            ' With no pending _pick, or on a form that is not a file dialog, the form is left
            ' alone.
            If _pick Is Nothing OrElse name Is Nothing OrElse ok Is Nothing Then Continue For
            name.Text = _pick
            ' Cleared before the click, so a second dialog in the same job is not answered with
            ' the same path.
            _pick = Nothing
            ok.PerformClick()
        Next
        ' Second pass: only forms whose type name contains MessageBox; the list is copied because
        ' Close changes OpenForms.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
            ' The box's message is not public, so every private string field is read by reflection
            ' and kept next to the caption; tests then search the joined text with Contains.
            Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
            _boxes.Add(f.Text & "|" & String.Join("|", texts))
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Each statement runs, in the order given, on a connection opened for this call; values are
    ''' concatenated into the SQL, so callers double any single quote, as LinkedArea does for the
    ''' drawing path.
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

    Private Function Rows(sql As String) As DataTable
        Dim dt As New DataTable
        ' The result is loaded in full before the connection is disposed, so the returned table
        ' stays usable; tests convert its values with CDbl, CLng and CStr.
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                dt.Load(cmd.ExecuteReader())
            End Using
        End Using
        Return dt
    End Function

    Private Shared Sub CloseDb()
        ' globalDbs is the shared ADODB connection held by the globals type; it is closed only
        ' when its state is not already closed, so repeated calls do not close it twice.
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        ' Searches all descendants; Single fails the test when the name is missing or found twice,
        ' rather than acting on the wrong control.
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Depth-first with each parent before its children, over every descendant of c but not c
    ''' itself; each call walks the whole tree again.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    ' The switchboard after a check-out (the licence stand-in refuses, so the test plays it), project and centerline picked.
    Private Shared Function Switchboard() As Skyline.SkylineMain
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        ' Showing the switchboard brings up a login form; the newest one is closed so it does not
        ' wait for input, and LicenseAction then runs the check-out.
        Application.OpenForms.OfType(Of Skyline.LoginForm)().Last().Close()
        sm.LicenseAction()
        ' The project combo is enabled by hand, and LoadingUP1(0) runs before the Projects data
        ' set global is read below.
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        ' The project is chosen before the alignment is read; the seed holds one of each, so row 0
        ' gives ProjID 1 and then AID 1.
        sm.CboProj.EditValue = CType(G("Projects"), DataSet).Tables("Project").Rows(0)("ProjID")
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = CType(G("Alignments"), DataSet).Tables("Alignment").Rows(0)("AID")
        Return sm
    End Function

    ' Clicks a job's button and gives back the status line it leaves.
    Private Shared Function Run(sm As Skyline.SkylineMain, caption As String) As String
        ' Matched by exact caption; a caption that is missing or appears twice fails here.
        Dim b = All(sm).OfType(Of SimpleButton)().Single(Function(x) x.Text = caption)
        ' A disabled button fails the test, with its caption as the message, instead of the click
        ' doing nothing.
        Assert.True(b.Enabled, caption)
        ' The jobs' page may not be the one showing: the click is raised as the user's would be.
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(b, {EventArgs.Empty})
        ' Queued messages are processed after the click, before the status label is read; tests
        ' compare that text with values such as "Scan Crossings 2D: 0".
        Application.DoEvents()
        Return Ctl(Of Control)(sm, "lblStatus").Text
    End Function

    Private Shared Function Add(ent As Entity, Optional layer As String = "0") As ObjectId
        ' Works on the document that is active in the session the constructor started.
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite), LayerTable)
            ' A layer the drawing lacks is created with default settings; this is how ROADS,
            ' MARKERS and the other test layers come to exist.
            If Not lt.Has(layer) Then
                Dim ltr As New LayerTableRecord With {.Name = layer}
                lt.Add(ltr)
                tr.AddNewlyCreatedDBObject(ltr, True)
            End If
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Defaults are applied first, so the layer assigned on the next line is not
            ' overwritten by them.
            ent.SetDatabaseDefaults()
            ent.Layer = layer
            Dim id = ms.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            ' Committed before returning, so the id and its Handle are ready for Exec rows, Tag
            ' and the jobs.
            tr.Commit()
            Return id
        End Using
    End Function

    ' A block with the given attribute tags, inserted at (x, y) with the given values.
    Private Shared Function AddBlock(name As String, x As Double, y As Double, layer As String, tags() As String, values() As String) As ObjectId
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim btrId As ObjectId
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            ' A block name is defined only once; a later call with the same name reuses that
            ' definition and its first attribute definitions, even when the tags passed differ.
            If bt.Has(name) Then
                btrId = bt(name)
            Else
                Dim btr As New BlockTableRecord With {.Name = name}
                btrId = bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                For i = 0 To tags.Length - 1
                    ' Definitions are stacked one unit apart below the block origin: tag 0 at y 0,
                    ' tag 1 at y -1, and so on.
                    Dim ad As New AttributeDefinition(New Point3d(0, -i, 0), "", tags(i), tags(i), ObjectId.Null)
                    btr.AppendEntity(ad)
                    tr.AddNewlyCreatedDBObject(ad, True)
                Next
            End If
            ' The definition is committed before the reference is built, because Add opens its own
            ' transaction.
            tr.Commit()
        End Using
        Dim br As New BlockReference(New Point3d(x, y, 0), btrId)
        ' Add places the reference on the layer and commits it; the reference is then opened again
        ' for write so it can take its attributes.
        Dim id = Add(br, layer)
        Using tr = doc.TransactionManager.StartTransaction()
            br = CType(tr.GetObject(id, OpenMode.ForWrite), BlockReference)
            For i = 0 To tags.Length - 1
                ' Attribute i sits at (x, y - i) with values(i), so values needs at least as many
                ' entries as tags. Example: AddBlock("POINT", 90, -3, …) puts POINT, DESC and ELEV
                ' at y -3, -4 and -5.
                Dim ar As New AttributeReference(New Point3d(x, y - i, 0), values(i), tags(i), ObjectId.Null)
                br.AttributeCollection.AppendAttribute(ar)
                tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
        End Using
        Return id
    End Function

    ' A closed box (x1..x2 by -10..10) across the centerline, linked to row id of refTable as the import links it.
    Private Function LinkedBox(x1 As Double, x2 As Double, refTable As String, id As Integer) As ObjectId
        ' Example: LinkedBox(60, 110, …) gives (60,-10), (110,-10), (110,10), (60,10), which the
        ' centerline on y 0 enters at station 60 and leaves at station 110.
        Return LinkedArea(refTable, id, New Point2d(x1, -10), New Point2d(x2, -10), New Point2d(x2, 10), New Point2d(x1, 10))
    End Function

    Private Function LinkedArea(refTable As String, id As Integer, ParamArray pts() As Point2d) As ObjectId
        Dim pl As New Polyline
        For Each v In pts
            ' Each vertex is appended at the end, with no bulge and zero width.
            pl.AddVertexAt(pl.NumberOfVertices, v, 0, 0, 0)
        Next
        pl.Closed = True
        ' On layer AREAS, matching the Entity_Layer and Layer values written below.
        Dim oid = Add(pl, "AREAS")
        ' The full path of the active drawing, read through its COM document, goes into CADFile so
        ' the link names this drawing.
        Dim dwg As String = CStr(CallByName(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument), "FullName", CallType.Get))
        ' Entity_ID is 100 plus the linked row's id (parcel 7 gives 107), so the Entity row and
        ' the Event_Crossing row refer to each other; both also carry the polyline's handle.
        Exec("INSERT INTO [Entity] (Entity_ID, Entity_Handle, ProjID, Entity_Layer, Entity_Type) VALUES (" & (100 + id) & ", '" & oid.Handle.ToString() & "', 1, 'AREAS', 'AcDbPolyline')",
             "INSERT INTO [Event_Crossing] (REFTABLE, RefTable_ID, Handle, AID, Entity_ID, CADFile, ProjID, Layer, EType, Closed) VALUES ('" & refTable & "', " & id & ", '" & oid.Handle.ToString() & "', 1, " & (100 + id) & ", '" & dwg.Replace("'", "''") & "', 1, 'AREAS', 'AcDbPolyline', '1')")
        Return oid
    End Function

    ' Tags an entity with xdata of app (registered first), as the drawing jobs tag what they draw.
    Private Shared Sub Tag(id As ObjectId, app As String, ParamArray values() As String)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            ' Xdata can only name a registered application, so the name is added to the
            ' RegAppTable the first time it is used.
            Dim rat = CType(tr.GetObject(doc.Database.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            If Not rat.Has(app) Then
                Dim r As New RegAppTableRecord With {.Name = app}
                rat.Add(r)
                tr.AddNewlyCreatedDBObject(r, True)
            End If
            ' The buffer holds the application name followed by one ASCII string per value; with
            ' no values a single "1" is written, so the entity still carries the tag.
            tr.GetObject(id, OpenMode.ForWrite).XData = New ResultBuffer({New TypedValue(DxfCode.ExtendedDataRegAppName, app)}.Concat(If(values.Length = 0, {"1"}, values).Select(Function(v) New TypedValue(DxfCode.ExtendedDataAsciiString, v))).ToArray())
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Erased(id As ObjectId) As Boolean
        ' Depends on the host session recording each erase as "ERASED " followed by the entity's
        ' handle.
        Return HostSession.History.Contains("ERASED " & id.Handle.ToString())
    End Function

    ''' <summary>
    ''' Worked: the ROADS line at x 50 crosses the centerline at station 50 and takes RD and ROAD
    ''' from the ROADS layer row; the OTHER line at x 80 has no Layer row and writes nothing. Type 2
    ''' marks crossing rows, and the point and its Event_Crossing row share one Event_ID.
    ''' </summary>
    <Fact>
    Public Sub ScanCrossings2D_WritesAPointAndAnEventWhereALayerLineCrossesTheCenterline()
        Add(New Line(New Point3d(50, -10, 0), New Point3d(50, 10, 0)), "ROADS")
        Add(New Line(New Point3d(80, -10, 0), New Point3d(80, 10, 0)), "OTHER")
        Dim sm = Switchboard()
        Assert.Equal("Scan Crossings 2D: 0", Run(sm, "Scan Crossings 2D"))
        Dim pts = Rows("SELECT * FROM [Point] WHERE Type = 2")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal(50.0, CDbl(pts.Rows(0)("Station")), 3)
        Assert.Equal("RD", CStr(pts.Rows(0)("Code")))
        Assert.Equal("ROAD", CStr(pts.Rows(0)("desc")))
        Dim ev = Rows("SELECT * FROM [Event_Crossing]")
        Assert.Equal(1, ev.Rows.Count)
        Assert.Equal(CLng(pts.Rows(0)("Event_ID")), CLng(ev.Rows(0)("Event_ID")))
        Assert.Contains(_boxes, Function(b) b.Contains("1 crossings imported"))
    End Sub
    ''' <summary>
    ''' A 3D polyline at elevation 4 crossing at x 120 gives one Type 2 point at station 120 with
    ''' the ROADS code, plus one event row.
    ''' </summary>
    <Fact>
    Public Sub ScanCrossings3D_WritesTheCrossingOfALayerPolyline()
        Add(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(120, -10, 4), New Point3d(120, 10, 4)}), False), "ROADS")
        Dim sm = Switchboard()
        Run(sm, "Scan Crossings 3D")
        Dim pts = Rows("SELECT * FROM [Point] WHERE Type = 2")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal(120.0, CDbl(pts.Rows(0)("Station")), 3)
        Assert.Equal("RD", CStr(pts.Rows(0)("Code")))
        Assert.Single(Rows("SELECT * FROM [Event_Crossing]").Rows)
    End Sub

    ''' <summary>
    ''' After the first scan, the layer's base width goes from 20 to 30 and the point's code is
    ''' cleared; the update has to restore RD and carry the new width onto the same single row.
    ''' </summary>
    <Fact>
    Public Sub UpdateCrossings_RewritesScannedCrossingsFromTheLayerSettings()
        Add(New Line(New Point3d(50, -10, 0), New Point3d(50, 10, 0)), "ROADS")
        Dim sm = Switchboard()
        Run(sm, "Scan Crossings 2D")
        Exec("UPDATE [Layer] SET BaseWidth = '30'", "UPDATE [Point] SET Code = NULL")
        Run(sm, "Update Crossings")
        Dim pts = Rows("SELECT * FROM [Point] WHERE Type = 2")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal("30", CStr(pts.Rows(0)("BaseWidth")))
        Assert.Equal("RD", CStr(pts.Rows(0)("Code")))
        Assert.Contains(_boxes, Function(b) b.Contains("1 crossings updated"))
    End Sub

    ''' <summary>
    ''' The point at (70, 5) meets the straight centerline at station 70, 5 away from it; the sign
    ''' of the offset is not checked. Its layer has no Layer row, so the layer name becomes the
    ''' code, and one defpoints row is written.
    ''' </summary>
    <Fact>
    Public Sub ScanPoints_WritesEachDrawingPointWithItsStationAndOffset()
        Add(New DBPoint(New Point3d(70, 5, 2)), "MARKERS")
        Dim sm = Switchboard()
        Run(sm, "Scan Points")
        Dim pts = Rows("SELECT * FROM [Point] WHERE Type = 3")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal(70.0, CDbl(pts.Rows(0)("Station")), 3)
        Assert.Equal(5.0, Math.Abs(CDbl(pts.Rows(0)("offset"))), 3)
        Assert.Equal("MARKERS", CStr(pts.Rows(0)("Code")))
        Assert.Single(Rows("SELECT * FROM [defpoints]").Rows)
    End Sub

    ' A point by the last vertex of a centerline that turns back is stationed on the last segment, not the first.
    <Fact>
    Public Sub ScanPoints_APointByTheLastVertexIsStationedOnTheLastSegment()
        ' Worked: the centerline now runs (0,0), (100,0), (100,100), (0,100) with stations 0, 100,
        ' 200 and 300. The point (5, 90) is 90 from the first segment but 10 from the last, so it
        ' gets station 200 + (100 - 5) = 295 and offset 10.
        Exec("DELETE FROM [Point]",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, SlopeStation, StaDisplay, x, Y, z, Bulge) VALUES (1, 0, 0, 0, 0, 1, 0, 0, 0, 0), (1, 0, 100, 100, 100, 1, 100, 0, 0, 0), (1, 0, 200, 200, 200, 1, 100, 100, 0, 0), (1, 0, 300, 300, 300, 1, 0, 100, 0, 0)")
        Add(New DBPoint(New Point3d(5, 90, 0)), "MARKERS")
        Run(Switchboard(), "Scan Points")
        Dim pt = Rows("SELECT Station, offset FROM [Point] WHERE Type = 3").Rows(0)
        Assert.Equal(295.0, CDbl(pt("Station")), 3)
        Assert.Equal(10.0, Math.Abs(CDbl(pt("offset"))), 3)
    End Sub

    ''' <summary>
    ''' The POINT block's DESC attribute gives the code FENCE, its ELEV attribute gives z 12.5, and
    ''' the insertion at x 90 gives station 90.
    ''' </summary>
    <Fact>
    Public Sub ScanPointBlocks_WritesPointBlocksWithTheirAttributes()
        AddBlock("POINT", 90, -3, "SURVEY", {"POINT", "DESC", "ELEV"}, {"17", "FENCE", "12.5"})
        Dim sm = Switchboard()
        Run(sm, "Scan Point Blocks")
        Dim pts = Rows("SELECT * FROM [Point] WHERE AID = 1 AND Code = 'FENCE'")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal(90.0, CDbl(pts.Rows(0)("Station")), 3)
        Assert.Equal(12.5, CDbl(pts.Rows(0)("z")), 3)
    End Sub
    ''' <summary>
    ''' Plain drawing points are not taken as AEC points: no Type 1 row is written and the box
    ''' reports 0.
    ''' </summary>
    <Fact>
    Public Sub ScanAECPoints_TakesNoPlainDrawingPoints()
        Add(New DBPoint(New Point3d(70, 5, 2)), "MARKERS")
        Dim sm = Switchboard()
        Run(sm, "Scan AEC Points")
        Assert.Empty(Rows("SELECT * FROM [Point] WHERE Type = 1").Rows)
        Assert.Contains(_boxes, Function(b) b.Contains("0 points imported"))
    End Sub

    ''' <summary>
    ''' Only VALVEPT is listed in UserPoint, with D, E and P as its tags, so the OTHERPT block at x
    ''' 60 is skipped; Type &lt;&gt; 0 leaves out the centerline's own vertex rows.
    ''' </summary>
    <Fact>
    Public Sub ScanUserPoints_WritesBlocksNamedInTheUserPointTable()
        Exec("INSERT INTO [UserPoint] (Name, DESCTAG, ELEVTAG, POINTTAG) VALUES ('VALVEPT', 'D', 'E', 'P')")
        AddBlock("VALVEPT", 40, 2, "SURVEY", {"P", "D", "E"}, {"5", "VALVE", "3.5"})
        AddBlock("OTHERPT", 60, 2, "SURVEY", {"P", "D", "E"}, {"6", "TREE", "1"})
        Dim sm = Switchboard()
        Run(sm, "Scan User Points")
        Dim pts = Rows("SELECT * FROM [Point] WHERE AID = 1 AND Type <> 0")
        Assert.Equal(1, pts.Rows.Count)
        Assert.Equal("VALVE", CStr(pts.Rows(0)("Code")))
        Assert.Equal(40.0, CDbl(pts.Rows(0)("Station")), 3)
    End Sub

    ''' <summary>
    ''' Parcel 7 is linked to a box from x 60 to 110, so its one PropLocation row runs from station
    ''' 60 to 110.
    ''' </summary>
    <Fact>
    Public Sub ScanOwnership_WritesWhereEachLinkedParcelLiesAlongTheCenterline()
        Exec("INSERT INTO [Property] (PARCEL_ID, ProjID, OwnerName) VALUES (7, 1, 'SMITH')")
        LinkedBox(60, 110, "Property", 7)
        Dim sm = Switchboard()
        Run(sm, "Scan Ownership")
        Dim loc = Rows("SELECT * FROM [PropLocation]")
        Assert.Equal(1, loc.Rows.Count)
        Assert.Equal(7L, CLng(loc.Rows(0)("PARCEL_ID")))
        Assert.Equal(60.0, CDbl(loc.Rows(0)("Station1")), 3)
        Assert.Equal(110.0, CDbl(loc.Rows(0)("Station2")), 3)
    End Sub

    ''' <summary>
    ''' The same pattern for a wetland: the box from x 20 to 45 gives one WetLocation row for
    ''' WETLANDID 3.
    ''' </summary>
    <Fact>
    Public Sub ScanEnvironmental_WritesWhereEachLinkedWetlandLiesAlongTheCenterline()
        Exec("INSERT INTO [Wetlands] (WETLANDID, Name, ProjID, Wet_TypeID) VALUES (3, 'W-3', 1, 0)")
        LinkedBox(20, 45, "Wetlands", 3)
        Dim sm = Switchboard()
        Run(sm, "Scan Environmental")
        Dim loc = Rows("SELECT * FROM [WetLocation]")
        Assert.Equal(1, loc.Rows.Count)
        Assert.Equal(3L, CLng(loc.Rows(0)("WETLANDID")))
        Assert.Equal(20.0, CDbl(loc.Rows(0)("Station1")), 3)
        Assert.Equal(45.0, CDbl(loc.Rows(0)("Station2")), 3)
    End Sub

    ''' <summary>
    ''' Material key 4 is in category COATING and attribute row 9 points at it; with COATING chosen,
    ''' the box from x 130 to 170 becomes one Material row from station 130 to 170.
    ''' </summary>
    <Fact>
    Public Sub ScanLinearEvents_WritesTheMaterialOfTheChosenCategoryAlongTheCenterline()
        Exec("INSERT INTO [MatDesc] (MatKey, MatDesc, MatCategory, ProjID) VALUES (4, 'CONCRETE COATING', 'COATING', 1)",
             "INSERT INTO [MatAttribute] (ID, MatKey) VALUES (9, 4)")
        LinkedBox(130, 170, "MatAttribute", 9)
        Dim sm = Switchboard()
        ' The category is set on the combo's text before the click, since the job reads it from
        ' there.
        Ctl(Of ComboBoxEdit)(sm, "cbMatCategory").Text = "COATING"
        Run(sm, "Scan Linear Events")
        Dim mat = Rows("SELECT * FROM [Material]")
        Assert.Equal(1, mat.Rows.Count)
        Assert.Equal(4L, CLng(mat.Rows(0)("MatKey")))
        Assert.Equal(130.0, CDbl(mat.Rows(0)("BegSta")), 3)
        Assert.Equal(170.0, CDbl(mat.Rows(0)("EndSta")), 3)
    End Sub
    ''' <summary>
    ''' FENCE gets the seven fixed columns the import fills: Point_ID, IMPORTID, Point_No, Code,
    ''' Northing, Easting and Elevation. Row 101 matches FENCE and lands in SC_FENCE with its x of
    ''' 10 as Easting; row 102's NOSUCH has no Code row, so it goes to IMPORT-NOCODE and the box
    ''' reads "Parse Paused!".
    ''' </summary>
    <Fact>
    Public Sub ParseImportTable_MovesImportedRowsIntoTheirCodeTables()
        Exec("INSERT INTO [Code] (Code, SubCode, Description, Layer, ProjID, SymID, EntityType, scantotbl, Category, FieldNameForMatChg, prefix) VALUES ('FENCE', 0, 'Fence', 'FENCE', 1, 1, 'POINT', 1, '', '', '')",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display) VALUES ('FENCE', 1, 'Point_ID', 'AutoNumber', 0), ('FENCE', 2, 'IMPORTID', 'LONG', 0), " &
             "('FENCE', 3, 'Point_No', 'Text50', 0), ('FENCE', 4, 'Code', 'Text50', 1), ('FENCE', 5, 'Northing', 'Number', 0), ('FENCE', 6, 'Easting', 'Number', 0), ('FENCE', 7, 'Elevation', 'Number', 0)",
             "INSERT INTO [IMPORT] (ProjID, PT, x, Y, z, desc) VALUES (1, '101', 10, 20, 3, 'FENCE'), (1, '102', 11, 21, 4, 'NOSUCH')")
        Dim sm = Switchboard()
        Run(sm, "Parse Import Table")
        Dim sc = Rows("SELECT * FROM [SC_FENCE]")
        Assert.Equal(1, sc.Rows.Count)
        Assert.Equal("101", CStr(sc.Rows(0)("Point_No")))
        Assert.Equal(10.0, CDbl(sc.Rows(0)("Easting")))
        Assert.Equal("102", CStr(Rows("SELECT * FROM [IMPORT-NOCODE]").Rows(0)("PT")))
        Assert.Contains(_boxes, Function(b) b.Contains("Parse Paused!"))
    End Sub

    ''' <summary>
    ''' An attribute line belongs to the code line above it, and a bare quoted line is a menu item.
    ''' So FENCE gets the seven fixed columns plus OWNER and MATERIAL, nine rows with MATERIAL last,
    ''' and only FENCE and TREE become codes.
    ''' </summary>
    <Fact>
    Public Sub ReadTrimbleFile_AddsEachCodeWithItsFixedAndFileAttributes()
        _pick = Path.Combine(_dir, "codes.txt")
        System.IO.File.WriteAllLines(_pick, {"""TREE"",POINT,""Tree""", """FENCE"",LINE,""Fence line""", """OWNER"",MENU", """Wood""", """MATERIAL"",TEXT,20"})
        Dim sm = Switchboard()
        Run(sm, "Read Trimble File")
        Dim codes = Rows("SELECT * FROM [Code] ORDER BY Code")
        Assert.Equal({"FENCE", "TREE"}, codes.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Code"))).ToArray())
        Assert.Equal("Fence line", CStr(codes.Rows(0)("Description")))
        Assert.Equal("LINE", CStr(codes.Rows(0)("EntityType")))
        Dim atts = Rows("SELECT * FROM [Attribute] WHERE Code = 'FENCE' ORDER BY [Column]")
        Assert.Equal(9, atts.Rows.Count)
        Assert.Equal("MATERIAL", CStr(atts.Rows(8)("Attribute")))
    End Sub

    ' Code's key turns a code read again into the import's duplicate path: replaced, not doubled.
    <Fact>
    Public Sub ReadTrimbleFile_ReadTwiceKeepsOneRowPerCode()
        ' On the second read FENCE and TREE are both already present, giving "2 Duplicate codes
        ' found"; FENCE still has 8 attribute rows, the seven fixed ones plus MATERIAL, rather
        ' than 16.
        Dim file = Path.Combine(_dir, "codes.txt")
        System.IO.File.WriteAllLines(file, {"""FENCE"",LINE,""Fence line""", """MATERIAL"",TEXT,20", """TREE"",POINT,""Tree"""})
        Dim sm = Switchboard()
        _pick = file
        Run(sm, "Read Trimble File")
        _pick = file
        Run(sm, "Read Trimble File")
        Assert.Equal({"FENCE", "TREE"}, Rows("SELECT Code FROM [Code] ORDER BY Code").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        Assert.Equal(8, Rows("SELECT * FROM [Attribute] WHERE Code = 'FENCE'").Rows.Count)
        Assert.Contains(_boxes, Function(b) b.Contains("2 Duplicate codes found"))
    End Sub

    ''' <summary>
    ''' Round trip: the tables as first read are dumped, written to a file, emptied and read back
    ''' from that file, and both dumps must match exactly.
    ''' </summary>
    <Fact>
    Public Sub WriteTrimbleFile_WritesTheCodesSoThatTheyReadBack()
        _pick = Path.Combine(_dir, "codes.txt")
        System.IO.File.WriteAllLines(_pick, {"""POLE"",POINT,""Pole, wood""", """OWNER"",MENU,required", """Power""", """Telco""", """Telco"",DEFAULT",
            """HEIGHT"",NUMERIC,1,0,100,35", """SET"",DATE,auto,DMY,manual", """TAG"",TEXT,20,required", """EP"",LINE,""Edge"""})
        Dim sm = Switchboard()
        Run(sm, "Read Trimble File")
        ' Within each table the fields of a row are joined by commas and the rows by semicolons,
        ' sorted on the first four columns so row order does not hang on insert order; the three
        ' tables are then joined by bars.
        Dim dump = Function() String.Join("|", {"Code", "Attribute", "MenuItems"}.Select(Function(t) String.Join(";",
            Rows("SELECT * FROM [" & t & "] ORDER BY 1, 2, 3, 4").Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))))
        Dim before = dump()
        _pick = Path.Combine(_dir, "out.txt")
        Run(sm, "Write Trimble File")
        Exec("DELETE FROM [Code]", "DELETE FROM [Attribute]", "DELETE FROM [MenuItems]")
        ' Set again because CloseBoxes cleared _pick when it answered the save dialog.
        _pick = Path.Combine(_dir, "out.txt")
        Run(sm, "Read Trimble File")
        Assert.Equal(before, dump())
        ' Confirms that the menu items really appear in the compared text.
        Assert.Contains("Telco", before)
    End Sub

    ' An optional text and a date after a required menu are not required.
    <Fact>
    Public Sub ReadTrimbleFile_RequiredOnlyWhereTheLineSaysSo()
        ' OWNER, TAG and SET become columns 8, 9 and 10; the Column > 7 filter skips the seven
        ' fixed ones.
        _pick = Path.Combine(_dir, "pole.txt")
        System.IO.File.WriteAllLines(_pick, {"""POLE"",POINT,""Pole""", """OWNER"",MENU,required", """Power""", """TAG"",TEXT,20,optional", """SET"",DATE,auto,DMY,manual"})
        Run(Switchboard(), "Read Trimble File")
        Assert.Equal({"OWNER True", "TAG False", "SET False"}, Rows("SELECT Attribute, Required FROM [Attribute] WHERE [Column] > 7 ORDER BY [Column]").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & CBool(r(1))))
    End Sub

    ''' <summary>
    ''' The menu items are indented and the file ends right after the last one; both items are kept,
    ''' and SPECIES does not become a code.
    ''' </summary>
    <Fact>
    Public Sub ReadTrimbleFile_EndsAMenuListAtTheEndOfTheFile()
        _pick = Path.Combine(_dir, "tree.txt")
        System.IO.File.WriteAllLines(_pick, {"""TREE"",POINT,""Tree""", """SPECIES"",MENU", "  ""Oak""", "  ""Pine"""})
        Run(Switchboard(), "Read Trimble File")
        Assert.Equal({"TREE"}, Rows("SELECT Code FROM [Code]").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal({"Oak", "Pine"}, Rows("SELECT [Value] FROM [MenuItems] WHERE Code = 'TREE' AND Attribute = 'SPECIES' ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub

    <Fact>
    Public Sub ReadFCLFile_AddsTheFixedMenuAndTextAttributesOfEachCode()
        ' readFCLFile is called directly on this path, so no dialog is involved.
        Dim file = Path.Combine(_dir, "codes.fcl")
        System.IO.File.WriteAllLines(file, {"PROCEDURE NewFeatureCode", "DESCRIPTION Tree", "MATCH ""TREE""",
            ";<-- ATTRIBUTE MENU", ";<--   ""Type"":=""Menu""", ";<--   ""Name"":=""SPECIES""", ";<--   ""MenuItem"":=""Oak""|||", ";<-- END",
            ";<-- ATTRIBUTE TEXT", ";<--   ""Type"":=""Text""", ";<--   ""Name"":=""TAG""", ";<--   ""Required"":=""No""", ";<--   ""LENGTH"":=""80""", ";<-- END", "END"})
        ' Worked: the menu block adds SPECIES at column 8 with the item Oak, and the text block
        ' adds TAG at column 9; with the seven fixed columns, TREE has nine attributes. The text
        ' attribute with LENGTH 80 is stored as Text255.
        Call New Skyline.BSD_Survey().readFCLFile(file)
        Assert.Equal({"Code", "Easting", "Elevation", "IMPORTID", "Northing", "Point_ID", "Point_No", "SPECIES", "TAG"},
                     Rows("SELECT Attribute FROM [Attribute] WHERE Code = 'TREE' ORDER BY Attribute").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal({"Oak"}, Rows("SELECT [Value] FROM [MenuItems] WHERE Code = 'TREE' AND Attribute = 'SPECIES'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' || is SQLite string concatenation, so each row reads as "column attribute dictionary".
        Assert.Equal({"8 SPECIES Menu", "9 TAG Text255"}, Rows("SELECT [Column] || ' ' || Attribute || ' ' || Dictionary FROM [Attribute] WHERE Code = 'TREE' AND [Column] > 7 ORDER BY [Column]").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))

        ' A file that ends inside a menu block ends the import there, with the items read so far.
        System.IO.File.WriteAllLines(file, {"PROCEDURE NewFeatureCode", "DESCRIPTION Pole", "MATCH ""POLE""",
            ";<-- ATTRIBUTE MENU", ";<--   ""Type"":=""Menu""", ";<--   ""Name"":=""OWNER""", ";<--   ""MenuItem"":=""Power""|||"})
        ' The second file stops right after a menu item line; POLE still gets OWNER at column 8
        ' and its item Power.
        Call New Skyline.BSD_Survey().readFCLFile(file)
        Assert.Equal({"8 OWNER Menu"}, Rows("SELECT [Column] || ' ' || Attribute || ' ' || Dictionary FROM [Attribute] WHERE Code = 'POLE' AND [Column] > 7").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal({"Power"}, Rows("SELECT [Value] FROM [MenuItems] WHERE Code = 'POLE'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub

    ''' <summary>
    ''' The XML elements' Code attributes become the codes: the point definition gives EntityType
    ''' POINT and the line definition gives LINE. Ordered by code, EP is row 0.
    ''' </summary>
    <Fact>
    Public Sub ReadFXLFile_AddsThePointAndLineFeatureDefinitions()
        _pick = Path.Combine(_dir, "lib.fxl")
        System.IO.File.WriteAllText(_pick, "<?xml version=""1.0""?><FeatureCodeLibrary><FeatureDefinitions>" &
            "<PointFeatureDefinition Code=""TREE"" Name=""Tree"" Category=""Veg"" Layer=""TREES"" Color=""3""></PointFeatureDefinition>" &
            "<LineFeatureDefinition Code=""EP"" Name=""Edge of pavement"" Category=""Road"" Layer=""ROADS"" Color=""1"" FieldLineStyle=""Solid""></LineFeatureDefinition>" &
            "</FeatureDefinitions></FeatureCodeLibrary>")
        Dim sm = Switchboard()
        Run(sm, "Read FXL File")
        Dim codes = Rows("SELECT * FROM [Code] ORDER BY Code")
        Assert.Equal({"EP", "TREE"}, codes.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Code"))).ToArray())
        Assert.Equal("LINE", CStr(codes.Rows(0)("EntityType")))
        Assert.Equal("POINT", CStr(codes.Rows(1)("EntityType")))

        ' A code already there is counted as a duplicate; the codes after it are still added.
        _pick = Path.Combine(_dir, "more.fxl")
        System.IO.File.WriteAllText(_pick, "<?xml version=""1.0""?><FeatureCodeLibrary><FeatureDefinitions>" &
            "<PointFeatureDefinition Code=""TREE"" Name=""Tree"" Category=""Veg""></PointFeatureDefinition>" &
            "<PointFeatureDefinition Code=""FH"" Name=""Hydrant"" Category=""Water""></PointFeatureDefinition>" &
            "</FeatureDefinitions></FeatureCodeLibrary>")
        ' TREE is already present and counts as the one duplicate, while FH, which comes after it,
        ' is still added.
        Run(sm, "Read FXL File")
        Assert.Equal({"EP", "FH", "TREE"}, Rows("SELECT Code FROM [Code] ORDER BY Code").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        Assert.Contains(_boxes, Function(b) b.Contains("1 Duplicate codes found"))
    End Sub
    ''' <summary>
    ''' The empty file only has to exist for the dialog to return it; the block is named after the
    ''' file without its extension.
    ''' </summary>
    <Fact>
    Public Sub XrefModelFile_AttachesTheChosenDrawingAsABlock()
        _pick = Path.Combine(_dir, "model.dwg")
        System.IO.File.WriteAllText(_pick, "")
        Dim sm = Switchboard()
        Run(sm, "Xref Model File")
        ' Attached as a reference; the job asks for no binding, so nothing is bound, inserted once more or exploded.
        Assert.Equal(1, HostSession.History.Where(Function(l) l.StartsWith("INSERT")).Count())
        ' Every INSERT line in the history names the block 'model'.
        Assert.All(HostSession.History.Where(Function(l) l.StartsWith("INSERT")), Sub(l) Assert.Contains("'model'", l))
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            ' The block table has to hold the attached drawing's block afterwards.
            Assert.True(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable).Has("model"))
        End Using
    End Sub

    ''' <summary>
    ''' The status counts one drawing, and afterwards the document manager holds a single document
    ''' again.
    ''' </summary>
    <Fact>
    Public Sub XrefModelFiles_OpensSavesAndClosesEachChosenDrawing()
        _pick = Path.Combine(_dir, "part.dwg")
        System.IO.File.WriteAllText(_pick, "")
        Dim sm = Switchboard()
        Assert.Equal("Xref Model Files: 1", Run(sm, "Xref Model Files"))
        Assert.Single(Core.Application.DocumentManager.Cast(Of Object)())
    End Sub

    ''' <summary>
    ''' Worked: top of pipe is 95, 95 and 90 at stations 0, 50 and 150; ground runs from 100 to 110
    ''' to 100 over stations 0, 100 and 200. Interpolated ground is 100, 105 and 105 at the pipe
    ''' stations, so the cover is 5, 10 and 15, written to the top surface's rows.
    ''' </summary>
    <Fact>
    Public Sub DepthOfCover_WritesTheCoverUnderTheGroundAtEachPipeStation()
        Exec("INSERT INTO [Surface] (SID, AID, Name) VALUES (1, 1, 'TOP OF PIPE'), (2, 1, 'GROUND')",
             "INSERT INTO [SurfDef] (SID, Station, Elevation) VALUES (1, 0, 95), (1, 50, 95), (1, 150, 90), (2, 0, 100), (2, 100, 110), (2, 200, 100)")
        Dim sm = Switchboard()
        Ctl(Of LookUpEdit)(sm, "cboTopSurface").EditValue = 1L
        Ctl(Of LookUpEdit)(sm, "cboNGSurface").EditValue = 2L
        Run(sm, "Depth of Cover")
        ' Rounded to six places so that small floating-point differences from interpolation do not
        ' fail the compare.
        Assert.Equal(New Double() {5, 10, 15}, Rows("SELECT DOC FROM [SurfDef] WHERE SID = 1 ORDER BY Station").Rows.Cast(Of DataRow)().Select(Function(r) Math.Round(CDbl(r(0)), 6)).ToArray())
    End Sub

    ''' <summary>
    ''' The station 0 vertex is given this easting and northing under the projection; its latitude
    ''' and longitude must come out as 31.2 and -87.3 to six places.
    ''' </summary>
    <Fact>
    Public Sub PointLatLong_FillsTheLatLongOfTheCenterlinesFirstPointFromTheProjection()
        Exec("UPDATE [Project] SET Projection_Param = '" & AlabamaEastUsFt & "'",
             "UPDATE [Point] SET x = 718699.7669, Y = 436505.2753 WHERE Station = 0")
        Dim sm = Switchboard()
        Run(sm, "Point Lat/Long")
        Dim pt = Rows("SELECT lat, long FROM [Point] WHERE Station = 0").Rows(0)
        Assert.Equal(31.2, CDbl(pt("lat")), 6)
        Assert.Equal(-87.3, CDbl(pt("long")), 6)
    End Sub

    ''' <summary>
    ''' A parcel vertex is reached through Event_Crossing (Property 1) to Entity 5 and then its
    ''' EntDef row; the same coordinates as the point test give the same latitude and longitude.
    ''' </summary>
    <Fact>
    Public Sub PropertyLatLong_FillsTheLatLongOfEachParcelVertex()
        Exec("UPDATE [Project] SET Projection_Param = '" & AlabamaEastUsFt & "'",
             "INSERT INTO [Entity] (Entity_ID, Entity_Handle, ProjID) VALUES (5, '99', 1)",
             "INSERT INTO [EntDef] (Entity_ID, ProjID, Type, x, Y, z) VALUES (5, 1, 0, 718699.7669, 436505.2753, 0)",
             "INSERT INTO [Event_Crossing] (REFTABLE, RefTable_ID, Handle, AID, Entity_ID, ProjID) VALUES ('Property', 1, '99', 1, 5, 1)")
        Dim sm = Switchboard()
        Run(sm, "Property Lat/Long")
        Dim v = Rows("SELECT Latitude, Longitude FROM [EntDef]").Rows(0)
        Assert.Equal(31.2, CDbl(v("Latitude")), 6)
        Assert.Equal(-87.3, CDbl(v("Longitude")), 6)
    End Sub
    ''' <summary>
    ''' Verify and Add alternate on the typed code: not found, added, found, then a second Add
    ''' refused. One Code row remains, with the entity type as typed and SymID 1.
    ''' </summary>
    <Fact>
    Public Sub AddAndVerifyCode_AddTheTypedCodeOnceAndFindIt()
        Dim sm = Switchboard()
        Ctl(Of TextEdit)(sm, "tbCode").Text = "VALVE"
        Ctl(Of ComboBoxEdit)(sm, "cbEntityType").Text = "Point"
        Assert.Equal("Verify Code: code not found", Run(sm, "Verify Code"))
        Assert.Equal("Add Code: code added", Run(sm, "Add Code"))
        Assert.Equal("Verify Code: code exists", Run(sm, "Verify Code"))
        Assert.Equal("Add Code: code exists", Run(sm, "Add Code"))
        Dim codes = Rows("SELECT * FROM [Code]")
        Assert.Equal(1, codes.Rows.Count)
        Assert.Equal("Point", CStr(codes.Rows(0)("EntityType")))
        Assert.Equal(1L, CLng(codes.Rows(0)("SymID")))
    End Sub

    ''' <summary>
    ''' VALVE's attributes at columns 8 and 9 become the definitions of block SC_VALVE in column
    ''' order. A slash is not kept in a tag, so MAKER/MODEL becomes MAKER_MODEL, which also names
    ''' that definition's layer, newly added to the layer table.
    ''' </summary>
    <Fact>
    Public Sub CreateCodeBlock_DefinesTheCodesBlockWithAnAttributePerColumn()
        Exec("INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary) VALUES ('VALVE', 8, 'SIZE', 'Text50'), ('VALVE', 9, 'MAKER/MODEL', 'Text50')")
        Dim sm = Switchboard()
        Ctl(Of TextEdit)(sm, "tbCode").Text = "VALVE"
        Run(sm, "Create Code Block")
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Assert.True(bt.Has("SC_VALVE"))
            Dim btr = CType(tr.GetObject(bt("SC_VALVE"), OpenMode.ForRead), BlockTableRecord)
            Dim defs = btr.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).OfType(Of AttributeDefinition)().ToList()
            Assert.Equal({"SIZE", "MAKER_MODEL"}, defs.Select(Function(d) d.Tag).ToArray())
            Assert.Equal("MAKER_MODEL", defs(1).Layer)
            Assert.True(CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable).Has("MAKER_MODEL"))
        End Using
    End Sub

    <Fact>
    Public Sub ReadCodesAndSymbols_ReadsTheSymbolsOfCodesThatHaveOne()
        Dim sm = Switchboard()
        ' With no code tied to a symbol there is nothing to read.
        Assert.Equal("Read Codes and Symbols: 0", Run(sm, "Read Codes and Symbols"))
        ' Symbol 1 is NONE; FENCE points at it and VALVE points at VALVESYM. Only VALVE is
        ' counted, so the status reads 1.
        Exec("INSERT INTO [Symbol] (SymID, SYM_Name, Sym_Path, SYM_Layer, Sym_desc, Sym_Color) VALUES (1, 'NONE', '', '0', '', '7'), (2, 'VALVESYM', 'valve.dwg', 'VALVES', 'Valve', '1')",
             "INSERT INTO [Code] (Code, SymID) VALUES ('VALVE', 2), ('FENCE', 1)")
        Assert.Equal("Read Codes and Symbols: 1", Run(sm, "Read Codes and Symbols"))
        ' AllSymbols has one column per code read: upper bound 0 in the second dimension means a
        ' single column, where row 0 holds the code, row 2 the symbol name and row 7 "0".
        Dim all = CType(G("AllSymbols"), String(,))
        Assert.Equal(0, all.GetUpperBound(1))
        Assert.Equal("VALVE", all(0, 0))
        Assert.Equal("VALVESYM", all(2, 0))
        Assert.Equal("0", all(7, 0))
        ' A drawing database that cannot be opened reads nothing either.
        G("DwgDB") = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Moved.mdb;Persist Security Info=False;"
        Assert.Equal("Read Codes and Symbols: 0", Run(sm, "Read Codes and Symbols"))
    End Sub

    ''' <summary>
    ''' Three inserts of the same SYM block: one tagged with the application the job matches, one
    ''' tagged with a different application name, and one untagged. Only the first is erased.
    ''' </summary>
    <Fact>
    Public Sub DeleteSymbols_ErasesOnlyTheCenterlinesTaggedBlocks()
        Dim mine = AddBlock("SYM", 10, 0, "SYMBOLS", {}, {})
        Dim other = AddBlock("SYM", 20, 0, "SYMBOLS", {}, {})
        Dim plain = AddBlock("SYM", 30, 0, "SYMBOLS", {}, {})
        Tag(mine, "AD_SHT0324041")
        Tag(other, "AD_SHT0324042")
        Dim sm = Switchboard()
        Run(sm, "Delete Symbols")
        Assert.True(Erased(mine))
        Assert.False(Erased(other))
        Assert.False(Erased(plain))
    End Sub

    ' A selection set named SS1 left over from an earlier run is replaced, and the tagged block is still erased.
    <Fact>
    Public Sub DeleteSymbols_ReplacesALeftoverSelectionSet()
        Dim mine = AddBlock("SYM", 10, 0, "SYMBOLS", {}, {})
        Tag(mine, "AD_SHT0324041")
        Dim sm = Switchboard()
        ' A selection set named SS1 is created through the COM document before the job runs.
        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument).SelectionSets.Add("SS1")
        Run(sm, "Delete Symbols")
        Assert.True(Erased(mine))
    End Sub

    ''' <summary>
    ''' Both the layer and the tag have to match: the tagged line on TEMPLATE is erased, while the
    ''' untagged line on TEMPLATE and the tagged line on OTHER stay.
    ''' </summary>
    <Fact>
    Public Sub DeleteTemplates_ErasesTaggedEntitiesOnTheTemplateLayer()
        Dim tmpl = Add(New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0)), "TEMPLATE")
        Dim untagged = Add(New Line(New Point3d(0, 1, 0), New Point3d(5, 6, 0)), "TEMPLATE")
        Dim elsewhere = Add(New Line(New Point3d(0, 2, 0), New Point3d(5, 7, 0)), "OTHER")
        Tag(tmpl, "AD_SHT032404")
        Tag(elsewhere, "AD_SHT032404")
        Dim sm = Switchboard()
        Run(sm, "Delete Templates")
        Assert.True(Erased(tmpl))
        Assert.False(Erased(untagged))
        Assert.False(Erased(elsewhere))
    End Sub

    ' AnnotateRoute has no button: it is called on the chosen centerline, here one of three segments.
    <Fact>
    Public Sub AnnotateRoute_LabelsEachSegmentWithItsBearingOverItsDistance()
        ' Worked: the vertices (0,0), (100,0), (250,0) and (400,150) give segments of 100 and 150
        ' running due east and one of about 212.13 at 45 degrees east of north; its end station
        ' 462.13 is 250 + 212.13.
        Exec("DELETE FROM [Point]",
             "INSERT INTO [Point] (AID, Type, Station, StaDisplay, x, Y, z, Bulge) VALUES (1, 0, 0, 1, 0, 0, 0, 0), (1, 0, 100, 1, 100, 0, 0, 0), (1, 0, 250, 1, 250, 0, 0, 0), (1, 0, 462.13, 1, 400, 150, 0, 0)")
        Switchboard()
        ' Switchboard's result is not kept; it runs only for the project and centerline it leaves
        ' chosen.
        Assert.True(New Skyline.glbUtils().AnnotateRoute())
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim texts As New List(Of String)
        Using tr = doc.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(doc.Database), OpenMode.ForRead), BlockTableRecord)
                Dim t = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                If t IsNot Nothing Then texts.Add(t.TextString)
            Next
        End Using
        ' Distances are written as whole numbers and bearings as text like "N 45%%d E", where %%d
        ' is the drawing's degree-sign code; the ordinal sort makes the order in which labels are
        ' created irrelevant.
        Assert.Equal({"100", "150", "212", "E", "E", "N 45%%d E"}, texts.OrderBy(Function(t) t, StringComparer.Ordinal).ToArray())
        Assert.Contains(_boxes, Function(b) b.Contains("Annotate Alignment"))
    End Sub

    ' Numbering labels each PI between the centerline's ends, the last one too.
    <Fact>
    Public Sub AnnotateRoute_NumbersEachPI()
        Exec("DELETE FROM [Point]",
             "INSERT INTO [Point] (AID, Type, Station, StaDisplay, x, Y, z, Bulge) VALUES (1, 0, 0, 1, 0, 0, 0, 0), (1, 0, 100, 1, 100, 0, 0, 0), (1, 0, 250, 1, 250, 0, 0, 0), (1, 0, 462.13, 1, 400, 150, 0, 0)")
        Switchboard()
        ' Written through VB's SaveSetting store and removed in Finally, so later tests run with
        ' the default annotation type.
        SaveSetting("AlignmentDB", "RouteAnnot", "AnnoType", "6")
        Try
            Assert.True(New Skyline.glbUtils().AnnotateRoute())
        Finally
            DeleteSetting("AlignmentDB", "RouteAnnot", "AnnoType")
        End Try
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(doc.Database), OpenMode.ForRead), BlockTableRecord)
            ' Only the two interior vertices, (100,0) and (250,0), are numbered, as PI1 and PI2.
            Assert.Equal({"PI1", "PI2"}, ms.Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)).Where(Function(t) t IsNot Nothing).Select(Function(t) t.TextString).OrderBy(Function(t) t).ToArray())
        End Using
    End Sub

    ' A scale factor saved under AlignmentDB, RouteAnnot sizes the labels: 40 gives twice the height of the default 20.
    <Fact>
    Public Sub AnnotateRoute_SizesTheLabelsByTheSavedScaleFactor()
        ' Runs on the seeded straight centerline.
        Switchboard()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        ' Collects every text in model space, so the second reading also includes the labels from
        ' the first run.
        Dim heights = Function()
                          Dim hs As New List(Of Double)
                          Using tr = doc.TransactionManager.StartTransaction()
                              For Each id As ObjectId In CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(doc.Database), OpenMode.ForRead), BlockTableRecord)
                                  Dim t = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                                  If t IsNot Nothing Then hs.Add(t.Height)
                              Next
                          End Using
                          Return hs
                      End Function
        Assert.True(New Skyline.glbUtils().AnnotateRoute())
        Dim byDefault = heights()
        Assert.NotEmpty(byDefault)
        SaveSetting("AlignmentDB", "RouteAnnot", "ScaleFactor", "40")
        Try
            Assert.True(New Skyline.glbUtils().AnnotateRoute())
        Finally
            DeleteSetting("AlignmentDB", "RouteAnnot", "ScaleFactor")
        End Try
        Dim after = heights()
        ' The second run adds exactly as many labels as the first.
        Assert.Equal(2 * byDefault.Count, after.Count)
        ' Skip drops the first run's labels; each new label must be twice the height of the first
        ' default label.
        Assert.All(after.Skip(byDefault.Count), Sub(h) Assert.Equal(2 * byDefault(0), h, 6))
    End Sub
    ' The crossing rules: the MELVOVO_LD_052412 tag overrides the layer's code and description, each crossing of one
    ' entity is a row at its own station, and a polyline above elevation 0 is a Type 21 crossing.
    <Fact>
    Public Sub ScanCrossings2D_TagOverridesTheLayerAndEachCrossingGetsItsStation()
        ' Worked: the line at x 20 carries xdata "GAS" and "GAS MAIN", which replace RD and ROAD
        ' and also fill XingType. The open polyline goes up at x 60 and down at x 75, so it
        ' crosses twice, at 60 and at 75. The polyline at elevation 5 crossing at 150 is stored as
        ' Type 21.
        Dim tagged = Add(New Line(New Point3d(20, -10, 0), New Point3d(20, 10, 0)), "ROADS")
        Tag(tagged, "MELVOVO_LD_052412", "GAS", "GAS MAIN")
        Dim zig As New Polyline
        For Each v In {New Point2d(60, -10), New Point2d(60, 10), New Point2d(75, 10), New Point2d(75, -10)}
            zig.AddVertexAt(zig.NumberOfVertices, v, 0, 0, 0)
        Next
        Dim zigId = Add(zig, "ROADS")
        Dim raised As New Polyline With {.Elevation = 5}
        raised.AddVertexAt(0, New Point2d(150, -10), 0, 0, 0)
        raised.AddVertexAt(1, New Point2d(150, 10), 0, 0, 0)
        Add(raised, "ROADS")
        Dim sm = Switchboard()
        Run(sm, "Scan Crossings 2D")
        ' The crossing entity itself stays in the drawing after the scan.
        Assert.False(Erased(zigId))
        Dim pts = Rows("SELECT Station, Code, desc, XingType, Type FROM [Point] WHERE Type IN (2, 21) ORDER BY Station")
        Assert.Equal(New Double() {20, 60, 75, 150}, pts.Rows.Cast(Of DataRow)().Select(Function(x) Math.Round(CDbl(x("Station")), 3)).ToArray())
        Assert.Equal({"GAS", "RD", "RD", "RD"}, pts.Rows.Cast(Of DataRow)().Select(Function(x) CStr(x("Code"))).ToArray())
        Assert.Equal("GAS MAIN", CStr(pts.Rows(0)("desc")))
        Assert.Equal("GAS", CStr(pts.Rows(0)("XingType")))
        Assert.Equal({2L, 2L, 2L, 21L}, pts.Rows.Cast(Of DataRow)().Select(Function(x) CLng(x("Type"))).ToArray())
        ' Each of the four crossings, both of the polyline's included, has its own Event_Crossing
        ' row with RefTable 'Point'.
        Assert.Equal(4, Rows("SELECT * FROM [Event_Crossing] WHERE RefTable = 'Point'").Rows.Count)
    End Sub

    ' A rescan replaces the centerline's scanned points, and points on an ignore layer (LayerType 1) are kept but not
    ' displayed.
    <Fact>
    Public Sub ScanPoints_RescanReplacesAndIgnoreLayersAreHidden()
        ' NOTES is an ignore layer (LayerType 1), while MARKERS has no Layer row. After two scans
        ' there are still just two Type 3 rows: MARKERS with StaDisplay 1 and NOTES with 0.
        Exec("INSERT INTO [Layer] (LayerName, LayerType, ProjID, LayerDesc) VALUES ('NOTES', 1, 1, 'ignored')")
        Add(New DBPoint(New Point3d(70, 5, 2)), "MARKERS")
        Add(New DBPoint(New Point3d(80, -5, 2)), "NOTES")
        Dim sm = Switchboard()
        Run(sm, "Scan Points")
        Run(sm, "Scan Points")
        Dim pts = Rows("SELECT Code, StaDisplay FROM [Point] WHERE Type = 3 ORDER BY Station")
        Assert.Equal({"MARKERS", "NOTES"}, pts.Rows.Cast(Of DataRow)().Select(Function(x) CStr(x("Code"))).ToArray())
        Assert.Equal({1L, 0L}, pts.Rows.Cast(Of DataRow)().Select(Function(x) CLng(x("StaDisplay"))).ToArray())
    End Sub

    ' Columns after the seven fixed ones are fed from FIELD1, FIELD2, ...; rows a parse has moved are not moved again.
    <Fact>
    Public Sub ParseImportTable_FillsExtraColumnsFromTheFieldsAndMovesEachRowOnce()
        ' TREE has the seven fixed columns plus SPECIES at column 8 and HEIGHT at column 9; FIELD1
        ' 'OAK' fills SPECIES and FIELD2 '12' fills HEIGHT as the number 12.
        Exec("INSERT INTO [Code] (Code, SubCode, Description, Layer, ProjID, SymID, EntityType, scantotbl, Category, FieldNameForMatChg, prefix) VALUES ('TREE', 1, 'Tree', 'TREE', 1, 1, 'POINT', 1, '', '', '')",
             "INSERT INTO [Attribute] (Code, [Column], Attribute, Dictionary, Display) VALUES ('TREE', 1, 'Point_ID', 'AutoNumber', 0), ('TREE', 2, 'IMPORTID', 'LONG', 0), " &
             "('TREE', 3, 'Point_No', 'Text50', 0), ('TREE', 4, 'Code', 'Text50', 1), ('TREE', 5, 'Northing', 'Number', 0), ('TREE', 6, 'Easting', 'Number', 0), ('TREE', 7, 'Elevation', 'Number', 0), " &
             "('TREE', 8, 'SPECIES', 'Text50', 1), ('TREE', 9, 'HEIGHT', 'Number', 1)",
             "INSERT INTO [IMPORT] (ProjID, PT, x, Y, z, desc, FIELD1, FIELD2) VALUES (1, '7', 1, 2, 3, 'TREE', 'OAK', '12')")
        Dim sm = Switchboard()
        Run(sm, "Parse Import Table")
        ' The second parse has to find nothing left to move.
        Run(sm, "Parse Import Table")
        Dim sc = Rows("SELECT * FROM [SC_TREE]")
        Assert.Equal(1, sc.Rows.Count)
        Assert.Equal("OAK", CStr(sc.Rows(0)("SPECIES")))
        Assert.Equal(12.0, CDbl(sc.Rows(0)("HEIGHT")))
        ' The moved IMPORT row is marked with the table it went to, SC_TREE.
        Assert.Equal("SC_TREE", CStr(Rows("SELECT REFTABLE FROM [IMPORT]").Rows(0)(0)))
        Assert.Contains(_boxes, Function(b) b.Contains("Parse Successful!"))
    End Sub
    ' A parcel the centerline leaves and enters again gets one location per stretch inside it.
    <Fact>
    Public Sub ScanOwnership_AParcelCrossedFourTimesGetsTwoStretches()
        ' Worked: the parcel is a box from x 20 to 80 with a notch from x 40 to 60 cut from the
        ' top edge down to y -5. The centerline on y 0 is inside from 20 to 40 and again from 60
        ' to 80: four crossings, two PropLocation rows.
        Exec("INSERT INTO [Property] (PARCEL_ID, ProjID, OwnerName) VALUES (8, 1, 'JONES')")
        LinkedArea("Property", 8, New Point2d(20, -10), New Point2d(80, -10), New Point2d(80, 10), New Point2d(60, 10),
                   New Point2d(60, -5), New Point2d(40, -5), New Point2d(40, 10), New Point2d(20, 10))
        Dim sm = Switchboard()
        Run(sm, "Scan Ownership")
        Dim loc = Rows("SELECT Station1, Station2 FROM [PropLocation] ORDER BY Station1")
        Assert.Equal(New Double() {20, 40, 60, 80}, loc.Rows.Cast(Of DataRow)().SelectMany(Function(r) {Math.Round(CDbl(r(0)), 3), Math.Round(CDbl(r(1)), 3)}).ToArray())
    End Sub
    ' Wetlands that meet at a shared edge each get their own stretches.
    <Fact>
    Public Sub ScanEnvironmental_WetlandsMeetingAtAnEdgeEachGetTheirStretches()
        Exec("INSERT INTO [Wetlands] (WETLANDID, Name, ProjID, Wet_TypeID) VALUES (3, 'W-3', 1, 0), (4, 'W-4', 1, 0)")
        ' Each wetland has the same notched shape, wetland 3 starting at x 20 and wetland 4 at x
        ' 80, so the two share the edge at x 80. Expected stretches: 20 to 40 and 60 to 80 for
        ' wetland 3, then 80 to 100 and 120 to 140 for wetland 4.
        For Each w In {3, 4}
            Dim x = 20 + (w - 3) * 60
            LinkedArea("Wetlands", w, New Point2d(x, -10), New Point2d(x + 60, -10), New Point2d(x + 60, 10), New Point2d(x + 40, 10),
                       New Point2d(x + 40, -5), New Point2d(x + 20, -5), New Point2d(x + 20, 10), New Point2d(x, 10))
        Next
        Run(Switchboard(), "Scan Environmental")
        Dim loc = Rows("SELECT Station1, Station2 FROM [WetLocation] ORDER BY WETLANDID, Station1")
        Assert.Equal(New Double() {20, 40, 60, 80, 80, 100, 120, 140}, loc.Rows.Cast(Of DataRow)().SelectMany(Function(r) {Math.Round(CDbl(r(0)), 3), Math.Round(CDbl(r(1)), 3)}).ToArray())
    End Sub

    ' The crossing scans flatten a crossing line only to intersect it: the drawing's line keeps its elevation.
    <Fact>
    Public Sub CrossingScans_KeepTheElevationOfACrossingLine()
        ' A line at elevation 7; after each of the two jobs, both of its endpoints must still be
        ' at z 7.
        Dim id = Add(New Line(New Point3d(50, -10, 7), New Point3d(50, 10, 7)), "ROADS")
        Dim sm = Switchboard()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        For Each job In {"Scan Crossings 2D", "Scan Crossings 3D"}
            Run(sm, job)
            Using tr = doc.TransactionManager.StartTransaction()
                Dim l = CType(tr.GetObject(id, OpenMode.ForRead), Line)
                Assert.Equal({7.0, 7.0}, {l.StartPoint.Z, l.EndPoint.Z})
            End Using
        Next
    End Sub

    ' A user point block without the description tag stores no description, not the previous block's.
    <Fact>
    Public Sub ScanUserPoints_ABlockWithoutTheDescriptionTagStoresNone()
        ' Both references use VALVEPT's first definition, with tags P, D and E, but the second
        ' reference is given only P and E attributes. Ordered by station, the row at 40 holds
        ' VALVE and the row at 60 holds NULL.
        Exec("INSERT INTO [UserPoint] (Name, DESCTAG, ELEVTAG, POINTTAG) VALUES ('VALVEPT', 'D', 'E', 'P')")
        AddBlock("VALVEPT", 40, 2, "SURVEY", {"P", "D", "E"}, {"5", "VALVE", "3.5"})
        AddBlock("VALVEPT", 60, 2, "SURVEY", {"P", "E"}, {"6", "1"})
        Run(Switchboard(), "Scan User Points")
        Dim pts = Rows("SELECT Code FROM [Point] WHERE AID = 1 AND Type <> 0 ORDER BY Station")
        Assert.Equal({"VALVE", Nothing}, pts.Rows.Cast(Of DataRow)().Select(Function(r) If(IsDBNull(r(0)), Nothing, CStr(r(0)))).ToArray())
    End Sub

    ' A failure on the way (here a layer's base width that is not a number) ends each crossing scan with its error,
    ' not with success.
    <Fact>
    Public Sub CrossingScans_AFailureOnTheWayIsNotReportedAsSuccess()
        ' A base width that is not a number, on the ROADS layer the crossing line uses.
        Exec("UPDATE [Layer] SET BaseWidth = '20 ft'")
        Add(New Line(New Point3d(50, -10, 0), New Point3d(50, 10, 0)), "ROADS")
        Dim sm = Switchboard()
        For Each job In {"Scan Crossings 2D", "Scan Crossings 3D"}
            ' Cleared before each job, so the assertion sees only that job's boxes.
            _boxes.Clear()
            Run(sm, job)
            Assert.Contains(_boxes, Function(b) b.Contains("Scan error") AndAlso b.Contains("0 crossings imported"))
        Next
    End Sub

    ' readPILoc gives 1 when it has read the centerline's PIs, and 0 when it cannot open the database.
    <Fact>
    Public Sub ReadPILoc_TellsAFailedReadFromARead()
        ' Centerline 1 has the two seeded vertices, so the filled array's second dimension ends at
        ' 1, covering indices 0 and 1.
        G("alignID") = 1L
        Dim lst As Object = Nothing
        ' readPILoc returns a Short and fills lst through its argument.
        Assert.Equal(1S, New Skyline.glbUtils().readPILoc(lst))
        Assert.Equal(1, UBound(lst, 2))
        ' With a database file that does not exist, the result is 0.
        G("DwgDB") = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/missing.mdb"
        Assert.Equal(0S, New Skyline.glbUtils().readPILoc(lst))
    End Sub

    ' A point row the database refuses (as a locked database does) ends the point block scan as a scan error, not a
    ' success, and writes no defpoints row for another point's PID.
    <Fact>
    Public Sub ScanPointBlocks_APointTheDatabaseRefusesEndsTheScanAsAnError()
        ' The trigger aborts every insert into Point with a locked-database message, so no point
        ' row can be written.
        Exec("CREATE TRIGGER [refuse] BEFORE INSERT ON [Point] BEGIN SELECT RAISE(ABORT, 'Could not update; currently locked.'); END")
        AddBlock("POINT", 90, -3, "SURVEY", {"POINT", "DESC", "ELEV"}, {"17", "FENCE", "12.5"})
        Run(Switchboard(), "Scan Point Blocks")
        Assert.Contains(_boxes, Function(b) b.Contains("Scan error! 0 points imported!"))
        ' No defpoints row is left behind for the refused point.
        Assert.Empty(Rows("SELECT * FROM [defpoints]").Rows)
    End Sub
End Class
