Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors
Imports AcadHost

' Groups, sheets and plats behind the licence gate: the switchboard with a project, a 1300 ft centerline along X and a
' border whose draw area is 30 long; the group and plat forms it opens, their settings forms and the plat page controls.
<Collection("Skyline globals")>
Public Class GroupTests
    Implements IDisposable

    ''' <summary>
    ''' Types in Skyline, including the Friend module behind G, are resolved against this assembly.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    ''' <summary>
    ''' Each test instance gets its own folder holding the seed file and the border drawing.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_grp_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The SQLite seed file that Exec and Rows open directly, apart from the application's ADODB
    ''' connection.
    ''' </summary>
    Private ReadOnly _file As String
    Private ReadOnly _cs As String
    ''' <summary>
    ''' Passing Nothing as the ParamArray makes this the safety-net instance; Dispose asserts it
    ''' caught no box.
    ''' </summary>
    Private ReadOnly _unexpected As New Boxes(Nothing)

    ''' <summary>
    ''' Same field-then-property lookup as DataTests' G.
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
        ' The border row's Path is this folder and its name is PLANBORDER, so an empty
        ' PLANBORDER.dwg is written where the border is looked up.
        System.IO.File.WriteAllText(Path.Combine(_dir, "PLANBORDER.dwg"), "")
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' CL-1 runs along y = 0 and CL-2 runs 700 long along y = 500; both are active (-1). The
        ' border's draw area is 30 by 10; the seed also adds two text styles, one code and one
        ' symbol for project 1.
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (2, 1, 'CL-2', 'spur', 'A2', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, slopestation, x, Y, z, Bulge) VALUES (1, 0, 0, 0, 0, 0, 0, 0, 0), (1, 0, 1300, 1300, 1300, 1300, 0, 0, 0)," &
             " (2, 0, 0, 0, 0, 0, 500, 0, 0), (2, 0, 700, 700, 700, 700, 500, 0, 0)",
             "INSERT INTO [Border] (BID, BorderName, Path, Layer, ProjID, InsertX, InsertY, LenDrawArea, HgtDrawArea, XDistDrawArea, YDistDrawArea, " &
             "HeightStaBnd, YDistStaBnd, XDistKeyPlan, YDistKeyPlan, LenKeyPlan, HgtKeyPlan) VALUES (1, 'PLANBORDER', '" & _dir & "/', 'BORDER', 1, 0, 0, 30, 10, 1, 3, 2, 1, 0, 0, 0, 0)",
             "INSERT INTO [TSYMTable] (TSYMID, Name, Class) VALUES (1, 'Standard', 0), (2, 'Bold', 0)",
             "INSERT INTO [Code] (Code, Description, ProjID) VALUES ('IRONPIN', 'Iron pin', 1)",
             "INSERT INTO [Symbol] (SymID, SYM_Name, ProjID) VALUES (1, 'PIN', 1)")
        ' The rows went in through a separate SQLite connection; the shared ADODB connection may
        ' still be open from an earlier test in the collection.
        CloseDb()
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = _cs : G("SeedDB") = _cs : G("DwgDB") = _cs
        Skyline.Globals.ProjectConnectionString = _cs
        ' FieldInfo.SetValue does not widen types, so the value is given as Short; the Long values
        ' in Dispose follow the same rule.
        G("licenseType") = CShort(0)
        ' Each test gets a new host session with empty drawing history and no console echo.
        HostSession.EchoToConsole = False
        HostSession.NewSession()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The safety net's timer is stopped before the forms it watches are disposed.
        _unexpected.Dispose()
        ' OpenForms is copied with ToList because disposing a form removes it from the collection.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        ' Project, alignment and group selections are reset to their unselected values so the next
        ' switchboard starts from none.
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L : G("ProjectionParam") = ""
        Skyline.Globals.UseUpperCaseForAttributes = False
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
        ' Checked last so all cleanup has run even when a stray message box fails the test.
        Assert.Empty(_unexpected.Texts)
    End Sub

    ''' <summary>
    ''' Every statement gets its own command on one connection; the constructor relies on this for
    ''' multi-row VALUES lists.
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
    ''' Reads straight from the seed file, so assertions see only what the application has
    ''' committed.
    ''' </summary>
    Private Function Rows(sql As String) As DataTable
        Dim dt As New DataTable
        Using cn As New SqliteConnection("Data Source=" & _file)
            cn.Open()
            Using da As New SqliteDataAdapter(sql, cn)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    ''' <summary>
    ''' LastOrDefault returns the most recently opened form of that type, or Nothing once it has
    ''' closed, which is how the tests check that a form went away.
    ''' </summary>
    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>
    ''' Searches all descendants; First throws when no control has the name, so a renamed control
    ''' fails loudly.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>
    ''' Depth-first, each control before its children.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    ' A user turns the navigation panes to the page that holds the button, then clicks it.
    Private Shared Sub Click(sm As Control, caption As String)
        ' Single throws unless exactly one SimpleButton anywhere on the switchboard has this
        ' caption.
        Dim btn = All(sm).OfType(Of SimpleButton)().Single(Function(b) b.Text = caption)
        ShowPage(btn)
        btn.PerformClick()
        ' DoEvents lets the timers and handlers queued by the click run before the caller asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Walks from the control up to the top, selecting each navigation page in its parent, so
    ''' nested panes are turned from the innermost outwards.
    ''' </summary>
    Private Shared Sub ShowPage(ctrl As Control)
        Dim c As Control = ctrl
        Do Until c Is Nothing
            Dim page = TryCast(c, DevExpress.XtraBars.Navigation.NavigationPageBase)
            ' Late-bound through Object because the page's parent can be any DevExpress pane type
            ' that has SelectedPage.
            If page IsNot Nothing Then CType(page.Parent, Object).SelectedPage = page
            c = c.Parent
        Loop
        Application.DoEvents()
    End Sub

    ' Answers each message box shown while it runs (Mono's MessageBoxForm) with the first of the given buttons it has,
    ' and records its text. The fixture's own instance (no answers given) only acts while no other one runs, so an
    ' unexpected box fails the test instead of hanging the run.
    Private NotInheritable Class Boxes
        Implements IDisposable
        ''' <summary>
        ''' Shared count of answering instances alive now; while it is above 0 the safety net stays
        ''' idle.
        ''' </summary>
        Private Shared _live As Integer
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly _answers() As String
        Private ReadOnly _net As Boolean
        ''' <summary>
        ''' A WinForms timer ticks on the UI thread whenever messages are pumped, including inside a
        ''' modal box's own loop.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 50}
        Public Sub New(ParamArray answers() As String)
            _net = answers Is Nothing
            ' No answers given means "OK" is the button looked for.
            _answers = If(answers Is Nothing OrElse answers.Length = 0, {"OK"}, answers)
            If Not _net Then _live += 1
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        Private Sub Tick(sender As Object, e As EventArgs)
            ' The safety net stands down while any answering instance exists, so the expected
            ' boxes of a test go to that instance.
            If _net AndAlso _live > 0 Then Return
            ' Boxes are matched by type name; the list is copied because clicking closes the box
            ' and changes OpenForms.
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                ' Every private String field of the box is joined with "|", so assertions can
                ' match caption or message text with Contains.
                Texts.Add(String.Join("|", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                ' The "&" mnemonic markers are removed before a button's text is compared with the
                ' answers.
                Dim b = All(f).OfType(Of Button)().FirstOrDefault(Function(x) _answers.Contains(x.Text.Replace("&", "")))
                ' A box with none of the given buttons is closed instead, so it never blocks the
                ' run.
                If b IsNot Nothing Then b.PerformClick() Else f.Close()
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Must run for the safety net to act again, which is why answering instances are
            ' always used in Using blocks.
            If Not _net Then _live -= 1
            _timer.Dispose()
        End Sub
    End Class

    ' A closed parcel boundary in the host's drawing, as the property scan finds it; returns its handle.
    Private Shared Function AddParcel(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As String
        ' Draws a closed four-vertex polyline in the current space, walking the rectangle's
        ' corners in order.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim pl As New Autodesk.AutoCAD.DatabaseServices.Polyline()
            For Each p In {New Autodesk.AutoCAD.Geometry.Point2d(x1, y1), New Autodesk.AutoCAD.Geometry.Point2d(x2, y1), New Autodesk.AutoCAD.Geometry.Point2d(x2, y2), New Autodesk.AutoCAD.Geometry.Point2d(x1, y2)}
                pl.AddVertexAt(pl.NumberOfVertices, p, 0, 0, 0)
            Next
            pl.Closed = True
            ms.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
            ' The handle is what the Event_Crossing rows written by the plat tests point to.
            Return pl.Handle.ToString()
        End Using
    End Function

    ' What ValidateLicense does after a check-out, then the project and centerline picked in the two lookups.
    Private Shared Function Switchboard() As Skyline.SkylineMain
        ' Showing the switchboard also shows the login form, which is closed here; if none opened,
        ' Opened returns Nothing and Close throws.
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        Opened(Of Skyline.LoginForm)().Close()
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        ' Project 1 and CL-1 are picked as Long values, matching the key type of the lookups.
        sm.CboProj.EditValue = 1L
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = 1L
        Application.DoEvents()
        Return sm
    End Function

    <Fact>
    Public Sub NewGroup_WritesGroupAndSheetsAlongTheCenterline_SwitchboardSelectsIt()
        Dim sm = Switchboard()
        Using boxes As New Boxes()
            Click(sm, "New Group")
            Dim ng = Opened(Of Skyline.NewGroup)()
            Assert.NotNull(ng)
            ' The default length in inches is the border's draw-area length of 30; at scale 20 a
            ' sheet covers 600 ft.
            Assert.Equal("30", Ctl(Of TextEdit)(ng, "tbinches").Text)
            Ctl(Of TextEdit)(ng, "tbScale").Text = "20"
            Ctl(Of TextEdit)(ng, "tbName").Text = "G-20"
            ' A start number too large for an Integer, or not a number, stops before the group is written.
            For Each bad In {"99999999999", "1A"}
                Ctl(Of TextEdit)(ng, "tbDWGNo").Text = bad
                Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
            Next
            ' Each bad start number produces exactly one box, and no group row is written for
            ' either.
            Assert.Equal(2, boxes.Texts.Count)
            Assert.All(boxes.Texts, Sub(t) Assert.Contains("Start Drawing No.", t))
            Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
            boxes.Texts.Clear()
            ' A three-digit start number gives names SHT001 and numbers ending 001.
            Ctl(Of TextEdit)(ng, "tbDWGNo").Text = "001"
            Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
            Application.DoEvents()
            Assert.Empty(boxes.Texts)
        End Using

        Dim grp = Rows("SELECT * FROM [Group]")
        Assert.Equal(1, grp.Rows.Count)
        Assert.Equal("G-20", grp.Rows(0)("Gr_name"))
        Assert.Equal(1L, CLng(grp.Rows(0)("BorderID")))
        Dim sheets = Rows("SELECT * FROM [Sheet] ORDER BY Beg_Sta")
        ' Sheets of 600 ft cut 1300 ft into 0–600, 600–1200 and 1200–1300, so the last sheet is
        ' shorter.
        Assert.Equal({0.0, 600.0, 1200.0}, sheets.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Beg_Sta"))))
        Assert.Equal({600.0, 1200.0, 1300.0}, sheets.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("End_Sta"))))
        Assert.Equal("SHT001", sheets.Rows(0)("DWGName"))
        Assert.Equal("P1-003", sheets.Rows(2)("dwgno"))
        ' No output folder was chosen, so no sheet has a built file.
        Assert.All(sheets.Rows.Cast(Of DataRow), Sub(r) Assert.True(IsDBNull(r("BuiltFile"))))
        ' The chosen border's BID, 1, is kept in the registry setting.
        Assert.Equal("1", GetSetting("AlignmentDB", "SheetExtract", "Border"))
        ' Closed after the write: the switchboard is back with the new group chosen.
        Assert.Null(Opened(Of Skyline.NewGroup)())
        Assert.True(sm.Visible)
        ' Compared as strings because the lookup's value and the table column can differ in
        ' numeric type.
        Assert.Equal(CStr(grp.Rows(0)("GroupID")), CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))
        Assert.Equal("G-20", CType(G("Group"), Skyline.BSD_Group).GroupName)
    End Sub

    <Fact>
    Public Sub NewSmartGroup_GeneratesTemplatesAndSheets_ThenDeletesTheGroup()
        Dim sm = Switchboard()
        Click(sm, "New Smart Group")
        Dim sg = Opened(Of Skyline.NewSmartGroup)()
        Ctl(Of TextEdit)(sg, "tbScale").Text = "20"
        ' Without viewports to the edge, the overlap box is emptied and left so: the group gets no overlap.
        Ctl(Of CheckEdit)(sg, "cbToEdge").Checked = False
        ' Focus and then clearing the inner text box mimics typing, instead of setting the spin
        ' editor's value directly.
        Ctl(Of SpinEdit)(sg, "tbOverlap").Focus()
        Ctl(Of SpinEdit)(sg, "tbOverlap").Controls(0).Text = ""
        ' Clearing history leaves only the drawing done by this generation for the asserts below.
        HostSession.ClearHistory()
        Try
            Using boxes As New Boxes()
                Ctl(Of SimpleButton)(sg, "cmdGenerateTemp").PerformClick()
                Application.DoEvents()
                Assert.Equal(1, boxes.Texts.Count)
                Assert.Contains("Create new smart group done!", boxes.Texts(0))
            End Using
        Finally
            ' The form stores these options in the registry; resetting them keeps later tests
            ' starting with edges on and no overlap.
            SaveSetting("AlignmentDB", "SheetExtract", "ToEdgeOption", "True")
            SaveSetting("AlignmentDB", "SheetExtract", "Overlap", "0.00")
        End Try
        ' A temporary template (its frame 30 x 10 at scale 20, route piece, edges) per sheet, each erased again; the status form ran to the centerline's length.
        Dim h = HostSession.History
        ' The 30 by 10 frame at scale 20 is 600 by 200 ft, centered on CL-1 at y = 0, so each
        ' frame spans y -100 to 100.
        Assert.Contains(h, Function(l) l.EndsWith("(0,-100) (600,-100) (600,100) (0,100)"))
        Assert.Contains(h, Function(l) l.EndsWith("(600,-100) (1200,-100) (1200,100) (600,100)"))
        Assert.Contains(h, Function(l) l.EndsWith("(1200,-100) (1300,-100) (1300,100) (1200,100)"))
        ' Every polyline drawn has a matching ERASED entry, so no temporary geometry is left in
        ' the drawing.
        Assert.Equal(h.Where(Function(l) l.StartsWith("LWPOLYLINE")).Count(), h.Where(Function(l) l.StartsWith("ERASED")).Count())
        Assert.Equal(1300, Ctl(Of DevExpress.XtraEditors.ProgressBarControl)(sg.FrmStatus, "ProgressBarControl1").Properties.Maximum)
        Assert.False(sg.FrmStatus.Visible)
        Dim gid = CLng(Rows("SELECT GroupID FROM [Group]").Rows(0)(0))
        Dim sheets = Rows("SELECT * FROM [Sheet] WHERE GroupID = " & gid & " ORDER BY Beg_Sta")
        Assert.Equal({0.0, 600.0, 1200.0}, sheets.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Beg_Sta"))))
        Assert.Equal(1300.0, CDbl(sheets.Rows(2)("End_Sta")))

        ' The group lookup offers it; deleting it (confirmed) removes the group and its sheets.
        Dim pick = Ctl(Of LookUpEdit)(sg, "dbGroup")
        pick.EditValue = gid
        ' The three sheets of the new group fill the grid once the lookup selects it.
        Assert.Equal(3, CType(Ctl(Of DevExpress.XtraGrid.GridControl)(sg, "GroupGrid").DataSource, DataTable).Rows.Count)
        ' The delete asks for confirmation exactly once, and "Yes" answers it.
        Using boxes As New Boxes("Yes")
            Ctl(Of SimpleButton)(sg, "cmdDeleteGroup").PerformClick()
            Assert.Single(boxes.Texts)
        End Using
        Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
        Assert.Equal(0, Rows("SELECT * FROM [Sheet]").Rows.Count)
        sg.Close()
        Assert.True(sm.Visible)
    End Sub

    ' A five-digit start number gives five-digit sheet names and numbers.
    <Fact>
    Public Sub NewSmartGroup_FiveDigitStartNumberKeepsFiveDigits()
        Dim sm = Switchboard()
        Click(sm, "New Smart Group")
        Dim sg = Opened(Of Skyline.NewSmartGroup)()
        Ctl(Of TextEdit)(sg, "tbScale").Text = "20"
        Try
            ' A start number too large for an Integer, or not a number, stops before the group is written.
            Using boxes As New Boxes()
                For Each bad In {"99999999999", "1A"}
                    Ctl(Of TextEdit)(sg, "tbDWGNo").Text = bad
                    Ctl(Of SimpleButton)(sg, "cmdGenerateTemp").PerformClick()
                Next
                Assert.All(boxes.Texts, Sub(t) Assert.Contains("Start Drawing No.", t))
                Assert.Equal(2, boxes.Texts.Count)
            End Using
            Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
            Ctl(Of TextEdit)(sg, "tbDWGNo").Text = "00001"
            Using boxes As New Boxes()
                Ctl(Of SimpleButton)(sg, "cmdGenerateTemp").PerformClick()
                Application.DoEvents()
                Assert.Contains("Create new smart group done!", Assert.Single(boxes.Texts))
            End Using
        Finally
            ' The five-digit number is saved as the next default; putting back 001 keeps other
            ' tests' expectations.
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNo", "001")
        End Try
        Dim sheets = Rows("SELECT DWGName, dwgno FROM [Sheet] ORDER BY Beg_Sta")
        ' The digit count of the start number is kept: the first sheet is SHT00001 and the third
        ' is numbered 00003.
        Assert.Equal({"SHT00001", "P1-00003"}, {CStr(sheets.Rows(0)("DWGName")), CStr(sheets.Rows(2)("dwgno"))})
    End Sub

    ' The user empties the inches box and leaves it: the length is reset to 10 and the sheets recounted.
    <Fact>
    Public Sub GroupForms_EmptiedInchesBoxIsResetOnLeave()
        Dim sm = Switchboard()
        For Each caption In {"New Group", "New Smart Group"}
            Click(sm, caption)
            Dim f = Opened(Of Form)()
            Ctl(Of TextEdit)(f, "tbScale").Text = "20"
            Dim inches = Ctl(Of SpinEdit)(f, "tbinches")
            inches.Focus()
            inches.Controls(0).Text = ""
            ' The protected OnLeave is invoked by reflection, as leaving the box would call it.
            GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(inches, {EventArgs.Empty})
            Assert.Equal(10D, inches.Value)
            ' With the reset, 10 inches at scale 20 gives 200 ft sheets, and 1300 / 200 = 6.5
            ' rounds up to 7 sheets.
            Assert.Equal("7", Ctl(Of Control)(f, "lblNoShts").Text)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub NewVerticalGroup_WritesOneGroupWithSheetsOnEachChosenCenterline()
        Dim sm = Switchboard()
        Click(sm, "New Vertical Group")
        Dim vg = Opened(Of Skyline.NewVerticalGroup)()
        Dim lst = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(vg, "lstCenterlines").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Both centerlines of project 1 are listed with the picked CL-1 already checked; setting 1
        ' checks CL-2.
        Assert.Equal(2, lst.RowCount)
        Assert.Equal("Checked", lst.GetRowCellDisplayText(0, "Selected"))
        lst.SetRowCellValue(1, "Selected", 1)
        Ctl(Of TextEdit)(vg, "tbScale").Text = "20"
        ' Without viewports to the edge, the overlap box is emptied and left so: the group gets no overlap.
        Ctl(Of CheckEdit)(vg, "cbToEdge").Checked = False
        Ctl(Of SpinEdit)(vg, "tbOverlap").Focus()
        Ctl(Of SpinEdit)(vg, "tbOverlap").Controls(0).Text = ""
        ' The form's starting number is kept, so it can be typed back after the bad ones and saved
        ' again in the Finally.
        Dim start = Ctl(Of TextEdit)(vg, "tbDWGNo").Text
        Try
            ' A start number too large for an Integer, or not a number, stops before the group is written.
            Using boxes As New Boxes()
                For Each bad In {"99999999999", "1A"}
                    Ctl(Of TextEdit)(vg, "tbDWGNo").Text = bad
                    Ctl(Of SimpleButton)(vg, "cmdGenerateTemp").PerformClick()
                Next
                Assert.Equal(2, boxes.Texts.Count)
            End Using
            Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
            Ctl(Of TextEdit)(vg, "tbDWGNo").Text = start
            Using boxes As New Boxes()
                Ctl(Of SimpleButton)(vg, "cmdGenerateTemp").PerformClick()
                Application.DoEvents()
                Assert.Equal(1, boxes.Texts.Count)
                Assert.Contains("Create new vertical group done!", boxes.Texts(0))
            End Using
        Finally
            SaveSetting("AlignmentDB", "SheetExtract", "ToEdgeOption", "True")
            SaveSetting("AlignmentDB", "SheetExtract", "Overlap", "0.00")
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNo", start)
        End Try

        Dim grp = Rows("SELECT * FROM [Group]")
        Assert.Equal(1, grp.Rows.Count)
        ' A vertical group is stored with GR_Type 20 and lists the chosen alignment ids as "1,2".
        Assert.Equal(20L, CLng(grp.Rows(0)("GR_Type")))
        Assert.Equal("1,2", grp.Rows(0)("SelectedAIDs"))
        Dim sheets = Rows("SELECT * FROM [Sheet] ORDER BY SheetNo")
        Dim onFirst = sheets.Rows.Cast(Of DataRow).Where(Function(r) CLng(r("AID")) = 1).ToList()
        Dim onSecond = sheets.Rows.Cast(Of DataRow).Where(Function(r) CLng(r("AID")) = 2).ToList()
        Assert.NotEmpty(onFirst)
        Assert.NotEmpty(onSecond)
        Assert.Equal(0.0, CDbl(onFirst(0)("Beg_Sta")))
        ' End stations are compared to 3 decimal places; each centerline's last sheet ends at its
        ' own length.
        Assert.Equal(1300.0, CDbl(onFirst.Last()("End_Sta")), 3)
        Assert.Equal(700.0, CDbl(onSecond.Last()("End_Sta")), 3)
        ' Numbers run on from one centerline to the next.
        Assert.Equal(Enumerable.Range(1, sheets.Rows.Count), sheets.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("SheetNo"))))
        Assert.Null(Opened(Of Skyline.NewVerticalGroup)())
        Assert.Equal(CStr(grp.Rows(0)("GroupID")), CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))
        ' Station Major then labels the chosen CL-1 (to 13+00), not CL-2 (to 7+00) the group read last.
        HostSession.ClearHistory()
        Click(sm, "Station Major")
        ' Station 1300 is labeled "13+00" at CL-1's end (1300,0,0); CL-2 would end at 7+00.
        Assert.Contains(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'13+00") AndAlso l.Contains("at (1300,0,0)"))
    End Sub

    <Fact>
    Public Sub PlatGroup_WritesAPlatRowPerScannedParcel_ErasesItsTiles()
        ' The parcel is 300 by 100 ft, centered at (250, 0) beside CL-1.
        Dim parcel = AddParcel(100, -50, 400, 50)
        ' PropLocation places parcel 7 on CL-1 from station 100 to 400, and the Event_Crossing row
        ' ties it to the drawn polyline's handle.
        Exec("INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, EQStation1, EQStation2) VALUES (7, 1, 100, 400, 100, 400)",
             "INSERT INTO [Event_Crossing] (REFTABLE, RefTable_ID, Handle, AID) VALUES ('Property', 7, '" & parcel & "', 1)")
        Dim sm = Switchboard()
        ' Its first showing saves the start number 001, which the next one reads back.
        Click(sm, "Plat Group")
        Opened(Of Skyline.frmPlatSheetSets)().Close()
        Click(sm, "Plat Group")
        Dim pg = Opened(Of Skyline.frmPlatSheetSets)()
        ' The plat form keeps the switchboard that opened it.
        Assert.Same(sm, pg.Mainform)
        ' Auto scale: the US list's smallest scale whose 30 x 10 tile holds the 300 x 100 parcel is 20.
        Ctl(Of CheckEdit)(pg, "chkAutoScale").Checked = True
        HostSession.ClearHistory()
        Using boxes As New Boxes()
            Ctl(Of SimpleButton)(pg, "cmdOK").PerformClick()
            Application.DoEvents()
            Assert.Equal(1, boxes.Texts.Count)
            Assert.Contains("1 Tiles created", boxes.Texts(0))
        End Using
        ' The tiles tried around the parcel's centroid are drawn, the one kept erased at the end.
        Dim tile = HostSession.History.Last(Function(l) l.StartsWith("LWPOLYLINE"))
        ' At scale 20 the 30 by 10 tile is 600 by 200 ft, centered on (250, 0), so its first
        ' corner is (-50,-100).
        Assert.Contains("(-50,-100)", tile)
        ' The second token of the history line is the tile's handle, and the same handle must
        ' appear as erased.
        Assert.Contains(HostSession.History, Function(l) l = "ERASED " & tile.Split(" "c)(1))
        ' The plat run must release its document lock when it ends.
        Assert.Equal(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockMode())

        Dim grp = Rows("SELECT * FROM [Group]")
        Assert.Equal(2L, CLng(grp.Rows(0)("GR_Type")))
        ' The group name is taken from CL-1's description "main", followed by "-Varies (Plat)".
        Assert.Equal("main-Varies (Plat)", grp.Rows(0)("Gr_name"))
        Dim plat = Rows("SELECT * FROM [Plat]")
        Assert.Equal(1, plat.Rows.Count)
        Assert.Equal(parcel, plat.Rows(0)("Handle"))
        Assert.Equal({"SHT001", "P1-001"}, {CStr(plat.Rows(0)("DWGName")), CStr(plat.Rows(0)("dwgno"))})
        Assert.Equal("20", CStr(plat.Rows(0)("scale")))
        Assert.Equal(250.0, CDbl(plat.Rows(0)("CentroidX")))
        ' The tile's middle-left and middle-right are 250 - 300 and 250 + 300.
        Assert.Equal({-50.0, 550.0}, {CDbl(plat.Rows(0)("MidLeftPtX")), CDbl(plat.Rows(0)("MidRightPtX"))})
        Assert.Equal({100.0, 400.0}, {CDbl(plat.Rows(0)("Beg_Sta")), CDbl(plat.Rows(0)("End_Sta"))})
        Assert.Equal(grp.Rows(0)("GroupID"), plat.Rows(0)("GroupID"))
        ' The switchboard's group list was refilled while the form stays open; closing it selects the new group.
        Assert.Equal(1, CType(Ctl(Of LookUpEdit)(sm, "cboGroup").Properties.DataSource, DataTable).Rows.Count)
        Assert.True(pg.Visible)
        pg.Close()
        Assert.True(sm.Visible)
        Assert.Equal(CStr(grp.Rows(0)("GroupID")), CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))
    End Sub

    Private Function PlatOption(setting As String) As String
        ' Returns Nothing unless exactly one row matches, so a duplicated option fails the
        ' equality asserts.
        Dim r = Rows("SELECT [Value] FROM [Defaults] WHERE Category = 'PlatOptions' AND Name = 'SkylinePlat' AND Setting = '" & setting & "'")
        Return If(r.Rows.Count = 1, CStr(r.Rows(0)(0)), Nothing)
    End Function

    <Fact>
    Public Sub BearingTableSettings_AreSavedAndReread_TableLocationIsPickedInTheBorderTemplate()
        Dim sm = Switchboard()
        ' The border must be chosen first, since the location pick opens that border's template.
        Ctl(Of LookUpEdit)(sm, "cboBorder").EditValue = 1L
        Click(sm, "Bearing Table Settings")
        Dim bt = Opened(Of Skyline.frmBearingTableOptions)()
        ' The line count is typed first, then Max. Lines is picked: the count is kept.
        Ctl(Of NumericUpDown)(bt, "nummaxlines").Value = 12
        Ctl(Of RadioButton)(bt, "radmaxlines").Checked = True
        Ctl(Of LookUpEdit)(bt, "cboitemstyle").EditValue = 2
        ' The options are written to Defaults as soon as the controls change, with no save button
        ' pressed.
        Assert.Equal("MaxLines", PlatOption("SegmentTableMaxLines"))
        Assert.Equal("12", PlatOption("SegmentTableMaxLinesNumber"))
        Assert.Equal("2", PlatOption("SegmentTableItemStyle"))

        ' The pick opens the border's template drawing, takes the point and closes the template unsaved.
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim before = docs.Count
        ' The queued text answers the host's point prompt.
        HostSession.QueueAnswers("120.4,30.2")
        Ctl(Of Button)(bt, "cmdsetbtloc").PerformClick()
        Assert.Contains(HostSession.History, Function(l) l.Contains("Select location for Bearing Table"))
        ' The picked coordinates are stored with two decimals.
        Assert.Equal("120.40", PlatOption("SegmentTableLocationX"))
        Assert.Equal("30.20", PlatOption("SegmentTableLocationY"))
        ' The template drawing is opened for the pick and closed again, so the document count is
        ' unchanged.
        Assert.Equal(before, docs.Count)
        Assert.True(bt.Visible)
        Ctl(Of Button)(bt, "cmdClose").PerformClick()

        Click(sm, "Bearing Table Settings")
        Dim again = Opened(Of Skyline.frmBearingTableOptions)()
        Assert.True(Ctl(Of RadioButton)(again, "radmaxlines").Checked)
        Assert.Equal(12D, Ctl(Of NumericUpDown)(again, "nummaxlines").Value)
        ' A second opening reads every saved option back into its control.
        Assert.Equal("120.40", Ctl(Of Control)(again, "btlocx").Text)
        Assert.Equal(2, CInt(Ctl(Of LookUpEdit)(again, "cboitemstyle").EditValue))
    End Sub

    <Fact>
    Public Sub MovementAdjustment_KeepsOneSheetsAdjustmentDefault()
        Dim sm = Switchboard()
        Click(sm, "Movement Adjustment")
        Dim mv = Opened(Of Skyline.frmPopUpMove)()
        Ctl(Of NumericUpDown)(mv, "numadj").Value = 7
        ' Two changes leave one row holding the last value, 9, so each change updates the default
        ' rather than adding a row.
        Ctl(Of NumericUpDown)(mv, "numadj").Value = 9
        Dim r = Rows("SELECT [Value] FROM [Defaults] WHERE Category = 'Sheets' AND Setting = 'Adjustment' AND Name = 'SkylinePlat'")
        Assert.Equal({"9"}, r.Rows.Cast(Of DataRow).Select(Function(x) CStr(x(0))))
        Ctl(Of Button)(mv, "Button1").PerformClick()
        Assert.Null(Opened(Of Skyline.frmPopUpMove)())
    End Sub

    <Fact>
    Public Sub MovementAdjustment_OpeningKeepsTheSavedAdjustment()
        ' A saved 7 exists before the form opens; opening must not overwrite it with the control's
        ' starting value.
        Exec("INSERT INTO [Defaults] (Category, Setting, [Value], Name, [User]) VALUES ('Sheets', 'Adjustment', '7', 'SkylinePlat', 'tester')")
        Dim sm = Switchboard()
        Click(sm, "Movement Adjustment")
        Assert.NotNull(Opened(Of Skyline.frmPopUpMove)())
        Dim r = Rows("SELECT [Value] FROM [Defaults] WHERE Category = 'Sheets' AND Setting = 'Adjustment' AND Name = 'SkylinePlat'")
        Assert.Equal({"7"}, r.Rows.Cast(Of DataRow).Select(Function(x) CStr(x(0))))
    End Sub

    <Fact>
    Public Sub PlatGroup_FixedScale_StoresTheTilesRailCenters()
        Dim parcel = AddParcel(100, -50, 400, 50)
        Exec("INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, EQStation1, EQStation2) VALUES (7, 1, 100, 400, 100, 400)",
             "INSERT INTO [Event_Crossing] (REFTABLE, RefTable_ID, Handle, AID) VALUES ('Property', 7, '" & parcel & "', 1)")
        Dim sm = Switchboard()
        Click(sm, "Plat Group")
        Dim pg = Opened(Of Skyline.frmPlatSheetSets)()
        ' Without auto scale, the typed scale of 20 fixes the tile at 600 ft wide.
        Ctl(Of TextEdit)(pg, "tbScale").Text = "20"
        Using boxes As New Boxes()
            Ctl(Of SimpleButton)(pg, "cmdOK").PerformClick()
            Application.DoEvents()
            Assert.Contains("1 Tiles created", Assert.Single(boxes.Texts))
        End Using
        ' Half the 30 long draw area at scale 20 either side of the parcel's centroid (250, 0).
        Dim plat = Rows("SELECT * FROM [Plat]").Rows(0)
        Assert.Equal({-50.0, 550.0}, {CDbl(plat("MidLeftPtX")), CDbl(plat("MidRightPtX"))})
    End Sub

    <Fact>
    Public Sub PlatPage_MonumentRowIsSavedOnLeaveAndReadBack_BorderPicksWriteTheChosenBorder()
        Dim sm = Switchboard()
        ' The monument row sits on a navigation page, which must be shown before its editors are
        ' used.
        Dim mon = Ctl(Of Skyline.Monument_Ctrl)(sm, "monRow1")
        ShowPage(mon)
        Dim code = Ctl(Of LookUpEdit)(mon, "cbMonumentCode")
        ' Only IRONPIN is seeded in Code for the project, so the code list holds one entry.
        Assert.Equal(1, CType(code.Properties.DataSource, BindingSource).Count)
        code.EditValue = "IRONPIN"
        Ctl(Of CheckEdit)(mon, "chkShowMonument").Checked = True
        Ctl(Of LookUpEdit)(mon, "CbMonumentSymbol").EditValue = 1
        Ctl(Of LookUpEdit)(mon, "cbMonumentTextStyle").EditValue = 2
        ' The row is saved when it loses focus, triggered here through the protected OnLeave.
        GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(mon, {EventArgs.Empty})
        ' A fresh switchboard's row (Tag 1) shows what was saved; row 2 has nothing saved and stays off.
        sm.Dispose()
        Dim sm2 = Switchboard()
        Dim mon2 = Ctl(Of Skyline.Monument_Ctrl)(sm2, "monRow1")
        ShowPage(mon2)
        Assert.Equal("IRONPIN", CStr(Ctl(Of LookUpEdit)(mon2, "cbMonumentCode").EditValue))
        Assert.True(Ctl(Of CheckEdit)(mon2, "chkShowMonument").Checked)
        Assert.Equal(1, CInt(Ctl(Of LookUpEdit)(mon2, "CbMonumentSymbol").EditValue))
        Assert.Equal(2, CInt(Ctl(Of LookUpEdit)(mon2, "cbMonumentTextStyle").EditValue))
        Assert.False(Ctl(Of CheckEdit)(Ctl(Of Skyline.Monument_Ctrl)(sm2, "monRow2"), "chkShowMonument").Enabled)

        ' The border editor's picks: an attribute of the border, a band's bottom and top, a table's corner and row height.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim attHandle As String
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            ' A loose attribute definition tagged OWNER in model space, picked below by its
            ' handle.
            Dim att As New Autodesk.AutoCAD.DatabaseServices.AttributeDefinition(New Autodesk.AutoCAD.Geometry.Point3d(5, 5, 0), "", "OWNER", "Owner?", Autodesk.AutoCAD.DatabaseServices.ObjectId.Null)
            ms.AppendEntity(att)
            tr.AddNewlyCreatedDBObject(att, True)
            tr.Commit()
            attHandle = att.Handle.ToString()
        End Using
        Ctl(Of LookUpEdit)(sm2, "cboBorder").EditValue = 1L
        ' Answers are taken in order: the attribute's handle, the band's bottom (y 2) and top (y
        ' 3.5), then the table's corner (20, 7) and a point 0.25 higher that gives the row height.
        HostSession.QueueAnswers(attHandle, "0,2", "0,3.5", "20,7", "20,7.25")
        Ctl(Of SimpleButton)(Ctl(Of Control)(sm2, "bdrAtt"), "CmdSelectAtt").PerformClick()
        Ctl(Of SimpleButton)(Ctl(Of Control)(sm2, "bdrBand"), "cmdSelect").PerformClick()
        Ctl(Of SimpleButton)(Ctl(Of Control)(sm2, "bdrTable"), "cmdSelect").PerformClick()
        Assert.Equal("OWNER", Ctl(Of Skyline.BorderAtts_Ctrl)(sm2, "bdrAtt").Text)
        ' The band height is 3.5 - 2 = 1.5.
        Assert.Equal(1.5, Ctl(Of Skyline.BorderBand_Ctrl)(sm2, "bdrBand").Band_Height)
        Dim b = Rows("SELECT NameTag, YDistPropBnd, HeightPropBnd, PiTableXDis, PITableYDis, PITableHt FROM [Border] WHERE BID = 1").Rows(0)
        ' Invariant culture fixes the decimal point, so 1.5 and 0.25 compare as text whatever the
        ' machine's locale.
        Assert.Equal({"OWNER", "2", "1.5", "20", "7", "0.25"}, b.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
    End Sub

    <Fact>
    Public Sub AttributeMatching_MapsATitleBlockTagToATableField()
        ' The border's block in the drawing, with two attribute definitions.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            ' A PLANBORDER block holding OWNER and TRACT definitions, which become the two rows of
            ' the tag grid.
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTable)
            Dim btr As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord With {.Name = "PLANBORDER"}
            bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            For Each tag In {"OWNER", "TRACT"}
                Dim att As New Autodesk.AutoCAD.DatabaseServices.AttributeDefinition(New Autodesk.AutoCAD.Geometry.Point3d(1, 1, 0), "", tag, tag & "?", Autodesk.AutoCAD.DatabaseServices.ObjectId.Null)
                btr.AppendEntity(att)
                tr.AddNewlyCreatedDBObject(att, True)
            Next
            tr.Commit()
        End Using
        Dim sm = Switchboard()
        Ctl(Of LookUpEdit)(sm, "cboBorder").EditValue = 1L
        Click(sm, "Attribute Matching")
        Dim am = Opened(Of Skyline.frmAttributeMatching)()
        Dim tags = Ctl(Of DataGridView)(am, "Gridlabeltags")
        Assert.Equal(2, tags.Rows.Count)

        Ctl(Of CheckBox)(am, "chkuseUpperCase").Checked = True
        ' Ticking the box sets the global at once.
        Assert.True(Skyline.Globals.UseUpperCaseForAttributes)

        ' No tag row selected: typing a table loads no fields, and choosing a plat item asks for the tag.
        tags.ClearSelection()
        Ctl(Of RadioButton)(am, "radTabular").Checked = True
        Ctl(Of ComboBox)(am, "cboTableSource").Text = "Event_Crossing"
        Assert.Null(Ctl(Of ComboBox)(am, "cbofield").DataSource)
        Ctl(Of RadioButton)(am, "radPlat").Checked = True
        Ctl(Of ComboBox)(am, "cboTableSource").SelectedIndex = 0
        Using boxes As New Boxes()
            ' SelectionChangeCommitted is not raised when the index is set in code, so the
            ' protected handler is invoked by reflection.
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctl(Of ComboBox)(am, "cboTableSource"), {EventArgs.Empty})
            Assert.Contains("Please select Attribute to Edit.", Assert.Single(boxes.Texts))
        End Using

        ' Table source: the tag's row, a table that carries entity handles, then one of its fields.
        Dim match = Sub(fieldName As String)
                        ' The tag row is selected first, because without one the table choice
                        ' loads no fields.
                        tags.Rows(0).Selected = True
                        Ctl(Of RadioButton)(am, "radTabular").Checked = True
                        Dim table = Ctl(Of ComboBox)(am, "cboTableSource")
                        Assert.Contains("Event_Crossing", CType(table.DataSource, IEnumerable(Of String)))
                        table.SelectedItem = "Event_Crossing"
                        Dim field = Ctl(Of ComboBox)(am, "cbofield")
                        Assert.True(field.Visible)
                        field.SelectedIndex = field.FindStringExact(fieldName)
                        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(field, {EventArgs.Empty})
                    End Sub
        match("Layer")

        ' The match is held in DwgAttributes by tag name, with the table and field chosen.
        Dim owner = Skyline.Globals.DwgAttributes.Single(Function(a) a.Name = "OWNER")
        Assert.Equal({"Event_Crossing", "Layer"}, {owner.TableSource, owner.FieldSource})
        Assert.True(Skyline.Globals.AttributeTags(0).isIncluded)
        ' Reads the saved matches, one "tag|table|field|included" string per row.
        Dim saved = Function() Rows("SELECT [Value] FROM [Defaults] WHERE Category = 'TemplateLabels' AND Setting = 'LabelData'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
        Assert.Equal({"OWNER|Event_Crossing|Layer|True"}, saved())
        Ctl(Of Button)(am, "btnrclose").PerformClick()
        Assert.Null(Opened(Of Skyline.frmAttributeMatching)())

        ' Opened again, the grid shows the saved match; matching the tag again replaces its row.
        Click(sm, "Attribute Matching")
        am = Opened(Of Skyline.frmAttributeMatching)()
        tags = Ctl(Of DataGridView)(am, "Gridlabeltags")
        ' The reopened grid shows OWNER ticked and matched to Layer.
        Assert.Equal({"True", "OWNER", "Layer"}, {"Selected", "DataGridViewTextBoxColumn2", "DataGridViewTextBoxColumn1"}.Select(Function(c) CStr(tags.Rows(0).Cells(c).Value)))
        match("Handle")
        ' Still one row after the second match, so matching a tag again replaces its row instead
        ' of adding one.
        Assert.Equal({"OWNER|Event_Crossing|Handle|True"}, saved())
    End Sub

    <Fact>
    Public Sub NewGroup_Rules_BeginPadStationNamesOverlapFilterSideAndSheetLatLong()
        ' CL-1 lies on y = 0 and the projection's y_0 is 0, which places every sheet middle near
        ' latitude 30.
        Exec("UPDATE [Project] SET Projection_Param = '+proj=tmerc +lat_0=30 +lon_0=-87.5 +k=0.999960 +x_0=200000 +y_0=0 +ellps=GRS80 +datum=NAD83 +units=us-ft +no_defs'")
        Dim sm = Switchboard()
        Click(sm, "New Group")
        Dim ng = Opened(Of Skyline.NewGroup)()
        Ctl(Of TextEdit)(ng, "tbScale").Text = "20"
        ' The 50 ft begin pad shortens only the first sheet: 600 - 50 = 550, then 1150, with the
        ' last sheet ending at 1300.
        Ctl(Of SpinEdit)(ng, "tbBegDis").EditValue = 50D
        Ctl(Of CheckEdit)(ng, "chkStaionRange").Checked = True
        Ctl(Of CheckEdit)(ng, "obOverlap").Checked = True
        Ctl(Of CheckEdit)(ng, "cbToEdge").Checked = False
        Ctl(Of SpinEdit)(ng, "tbOverlap").EditValue = 2.5D
        ' The filter needs a side: without one the group is not written and the form stays open.
        Ctl(Of CheckEdit)(ng, "chkEditApplyFilter").Checked = True
        Using boxes As New Boxes()
            Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
            Assert.Contains("Please select the Filter option!", Assert.Single(boxes.Texts))
        End Using
        Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
        Assert.True(ng.Visible)

        ' Choosing side 1 satisfies the filter, so the second OK writes the group.
        Ctl(Of RadioGroup)(ng, "radGrpLeftRightGroup").EditValue = CShort(1)
        Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
        Dim grp = Rows("SELECT * FROM [Group]").Rows(0)
        Assert.Equal({2.5, 1.0}, {CDbl(grp("Overlap")), CDbl(grp("LeftRight"))})
        ' The begin pad shortens the first sheet only; names and numbers carry the station range.
        Dim sheets = Rows("SELECT * FROM [Sheet] ORDER BY Beg_Sta")
        Assert.Equal({550.0, 1150.0, 1300.0}, sheets.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("End_Sta"))))
        ' With the station range on, the name carries the sheet's stations: 550 and 1150 become
        ' "5+50.00-11+50.00".
        Assert.Equal("SHT5+50.00-11+50.00", sheets.Rows(1)("DWGName"))
        Assert.Equal("P1-11+50.00-13+00.00", sheets.Rows(2)("dwgno"))
        ' Each sheet's middle is placed on the centerline and converted to latitude/longitude with the project's projection.
        Assert.All(sheets.Rows.Cast(Of DataRow), Sub(r) Assert.InRange(CDbl(r("MidLatitude")), 29.9, 30.1))
        ' CL-1 runs toward +X, so longitude grows from the first sheet to the last.
        Assert.True(CDbl(sheets.Rows(0)("MidLongitude")) < CDbl(sheets.Rows(2)("MidLongitude")))
    End Sub

    <Fact>
    Public Sub NewGroup_EmptiedOverlapBoxWritesNoOverlap()
        Dim sm = Switchboard()
        Click(sm, "New Group")
        Dim ng = Opened(Of Skyline.NewGroup)()
        Ctl(Of TextEdit)(ng, "tbScale").Text = "20"
        Ctl(Of CheckEdit)(ng, "cbToEdge").Checked = False
        ' The user empties the overlap box and presses OK while still in it.
        Dim overlap = Ctl(Of SpinEdit)(ng, "tbOverlap")
        overlap.Focus()
        ' Clearing the inner text box leaves the spin editor empty, and OK is pressed before any
        ' leave can reset it.
        overlap.Controls(0).Text = ""
        Assert.Equal("", overlap.Text)
        Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
        Assert.Equal(0.0, CDbl(Rows("SELECT Overlap FROM [Group]").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub GroupForms_ErrorPaths_ZeroDrawAreaClosesTheForm_NoParcelsWriteNoPlatGroup_CancelReturnsToTheSwitchboard()
        ' A draw area of length 0 makes opening either group form show a "Draw Area" box and leave
        ' no visible form.
        Exec("UPDATE [Border] SET LenDrawArea = 0")
        Dim sm = Switchboard()
        For Each caption In {"New Group", "New Smart Group"}
            Using boxes As New Boxes()
                Click(sm, caption)
                Assert.Contains("Draw Area", Assert.Single(boxes.Texts))
            End Using
            Assert.Empty(Application.OpenForms.OfType(Of Skyline.NewGroup)().Where(Function(f) f.Visible))
            Assert.Empty(Application.OpenForms.OfType(Of Skyline.NewSmartGroup)().Where(Function(f) f.Visible))
            Assert.True(sm.Visible, caption)
        Next

        ' The length is restored, but with no parcels scanned the plat form reports that and
        ' writes no group.
        Exec("UPDATE [Border] SET LenDrawArea = 30")
        Click(sm, "Plat Group")
        Dim pg = Opened(Of Skyline.frmPlatSheetSets)()
        Using boxes As New Boxes()
            Ctl(Of SimpleButton)(pg, "cmdOK").PerformClick()
            Assert.Contains("No scanned properties found", Assert.Single(boxes.Texts))
        End Using
        Assert.Equal(0, Rows("SELECT * FROM [Group]").Rows.Count)
        ' The plat form stays open after the message.
        Assert.True(pg.Visible)
        pg.Close()

        Click(sm, "New Vertical Group")
        ' Cancel closes the vertical form and returns to the switchboard with no group chosen.
        Ctl(Of SimpleButton)(Opened(Of Skyline.NewVerticalGroup)(), "cmdCancel").PerformClick()
        Assert.Null(Opened(Of Skyline.NewVerticalGroup)())
        Assert.True(sm.Visible)
        Assert.Null(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue)
    End Sub

    <Fact>
    Public Sub NewGroup_On3DCenterline_CutsSheetsBySlopeStation()
        ' CL-1 becomes a 3D polyline ending at z = 130; sqrt(1300² + 130²) ≈ 1306.48 is its slope
        ' length.
        Exec("UPDATE [Alignment] SET EType = 'AcDb3dPolyline' WHERE AID = 1", "UPDATE [Point] SET z = 130, slopestation = 1306.48 WHERE AID = 1 AND Station = 1300")
        Dim sm = Switchboard()
        Click(sm, "New Group")
        Dim ng = Opened(Of Skyline.NewGroup)()
        ' For a 3D centerline the slope-station option is checked by default.
        Assert.True(Ctl(Of CheckEdit)(ng, "obSlope").Checked)
        Ctl(Of TextEdit)(ng, "tbScale").Text = "20"
        Ctl(Of SimpleButton)(ng, "cmdOK").PerformClick()
        Assert.Equal(1L, CLng(Rows("SELECT statype FROM [Group]").Rows(0)(0)))
        Dim sheets = Rows("SELECT Beg_Sta, End_Sta FROM [Sheet] ORDER BY Beg_Sta")
        ' Sheets are cut every 600 slope stations, and the last one ends at 1306.48 instead of
        ' 1300.
        Assert.Equal({0.0, 600.0, 1200.0, 1306.48}, sheets.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Beg_Sta"))).Concat({CDbl(sheets.Rows(2)("End_Sta"))}))
    End Sub
End Class
