Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors

' The switchboard: the start shows it with the login; behind the licence gate (the test plays the
' check-out) it picks a project and a centerline, and the forms it opens call back into it.
<Collection("Skyline globals")>
Public Class SwitchboardTests
    Implements IDisposable

    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.SkylineMain).Assembly
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_sm_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String
    Private ReadOnly _cs As String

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
        _file = DataTests.MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (AID, Type, Station, x, Y, z, Bulge) VALUES (1, 0, 0, 0, 0, 0, 0), (1, 0, 100, 100, 0, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '50', 0, 0, 0, 0)",
             "INSERT INTO [TSYMTable] (TSYMID, Name, Class) VALUES (1, 'Standard', 0)",
             "INSERT INTO [Wet_Type] (Description, ProjID) VALUES ('Marsh', 1)")
        CloseDb()
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = _cs
        G("SeedDB") = _cs
        G("DwgDB") = _cs
        G("licenseType") = CShort(0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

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

    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> 0 Then db.Close()
    End Sub

    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Shared Function Ctl(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Button(sm As Skyline.SkylineMain, caption As String) As SimpleButton
        Return All(sm).OfType(Of SimpleButton)().Single(Function(b) b.Text = caption)
    End Function

    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grand In All(child) : Yield grand : Next
        Next
    End Function

    Private Shared Sub Click(b As Control)
        CallByName(b, "PerformClick", CallType.Method)
    End Sub

    ' What ValidateLicense does after a successful check-out; the licence stand-in always refuses.
    Private Shared Function BehindTheGate() As Skyline.SkylineMain
        Dim sm As New Skyline.SkylineMain
        sm.Show()
        Dim login = Opened(Of Skyline.LoginForm)()
        Assert.Same(sm, login.MainForm)
        login.Close()
        Assert.False(sm.CboProj.Enabled)
        sm.LicenseAction()
        sm.CboProj.Enabled = True
        sm.LoadingUP1(0)
        Return sm
    End Function

    ' Picks the seeded project and centerline as a user does, through the two lookups.
    Private Shared Sub PickProjectAndCenterline(sm As Skyline.SkylineMain)
        sm.CboProj.EditValue = CType(G("Projects"), DataSet).Tables("Project").Rows(0)("ProjID")
        Ctl(Of LookUpEdit)(sm, "cboAlign").EditValue = CType(G("Alignments"), DataSet).Tables("Alignment").Rows(0)("AID")
    End Sub

    <Fact>
    Public Sub Start_ShowsSwitchboardAndLogin()
        SaveSetting("AlignmentDB", "Startup", "ConType", CInt(Skyline.BSD_DataTypes.ConnectionType.MSAccess).ToString())
        SaveSetting("AlignmentDB", "Startup", "DbaseDir", _dir & "/")
        SaveSetting("AlignmentDB", "Startup", "DbaseFile", "Skyline.mdb")
        G("DwgDB") = "" : G("SeedDB") = ""
        Call New Skyline.classMain().InitSkyline()

        Dim sm = Opened(Of Skyline.SkylineMain)()
        Assert.NotNull(sm)
        Assert.True(sm.Visible)
        Assert.Same(sm, Opened(Of Skyline.LoginForm)().MainForm)
        Assert.False(sm.CboProj.Enabled)
        Assert.False(Button(sm, "New Project").Enabled)
    End Sub

    <Fact>
    Public Sub CheckOut_UnlocksProjects_PickLoadsProjectAndCenterline()
        Dim sm = BehindTheGate()
        Assert.True(Button(sm, "New Project").Enabled)
        Assert.False(Button(sm, "Manage Imported Data").Enabled)
        Assert.Equal(1, CType(G("Prj"), BindingSource).Count)
        Assert.Equal(0L, CLng(G("ProjectID")))

        PickProjectAndCenterline(sm)
        Assert.Equal(1L, CLng(G("ProjectID")))
        Assert.Equal("first line", G("ProjDesc"))
        Assert.Equal(_cs, G("DwgDB"))
        Assert.Equal(1, CType(G("Al"), BindingSource).Count)
        Assert.Equal(1L, CLng(G("alignID")))
        Assert.Equal("A1", G("AlignHandle"))
        Assert.Equal(100.0, CType(G("alignSTAs"), Double())(1))
        Assert.Equal(1, CType(Ctl(Of LookUpEdit)(sm, "cboGroup").Properties.DataSource, DataTable).Rows.Count)
        Assert.True(Button(sm, "Draw Centerline 2D").Enabled)

        ' NewProject closed without saving hands back 0: the list is reloaded with nothing chosen.
        Click(Button(sm, "New Project"))
        Dim np = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "NewProject")
        Assert.Same(sm, np.GetType().GetField("Mainform").GetValue(np))
        np.Close()
        Assert.Equal(0L, CLng(G("ProjectID")))
        Assert.Null(sm.CboProj.EditValue)
        Assert.False(Button(sm, "Manage Imported Data").Enabled)
    End Sub

    <Fact>
    Public Sub CenterlineAndGroupForms_HideSwitchboardAndCallBack()
        Dim sm = BehindTheGate()
        PickProjectAndCenterline(sm)

        Click(Button(sm, "New Centerline"))
        Assert.False(sm.Visible)
        Dim na = Opened(Of Skyline.NewAlignment)()
        Assert.Same(sm, na.MainForm)
        na.Close()
        Assert.True(sm.Visible)

        For Each caption In {"Edit Centerline", "Code Report"}
            Click(Button(sm, caption))
            Assert.False(sm.Visible)
            Application.OpenForms.Cast(Of Form)().Last().Close()
            Assert.True(sm.Visible)
        Next

        ' A group form closes with GroupID set to the group it wrote: the switchboard reloads and selects it.
        Click(Button(sm, "New Group"))
        Dim ng = Opened(Of Skyline.NewGroup)()
        Exec("INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (2, 1, 'G-2', 'second', '100', 0, 0, 0, 0)")
        G("GroupID") = 2L
        ng.Close()
        Assert.True(sm.Visible)
        Assert.Equal("2", CStr(Ctl(Of LookUpEdit)(sm, "cboGroup").EditValue))
        Assert.Equal("G-2", CType(G("Group"), Skyline.BSD_Group).GroupName)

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

        Click(Button(sm, "PI Table"))
        Dim pi = Opened(Of Skyline.PI_table_Form)()
        Assert.Same(sm, pi.MdiParent)
        Assert.Equal(1L, pi.AlignID)
        Assert.Equal(_cs, pi.ConnectionString)

        Click(Button(sm, "Bearing Table Settings"))
        Dim bt = Opened(Of Skyline.frmBearingTableOptions)()
        Assert.Same(sm, bt.Parent)
        Assert.Same(sm.cbMetesBounds.Properties.DataSource, Ctl(Of LookUpEdit)(bt, "cboitemstyle").Properties.DataSource)

        Click(Button(sm, "Wet Types"))
        Exec("INSERT INTO [Wet_Type] (Description, ProjID) VALUES ('Bog', 1)")
        Opened(Of Skyline.BSD_EnvironmentalTypeListForm)().Close()
        Assert.Equal(2, CType(Ctl(Of LookUpEdit)(sm, "cboWetType").Properties.DataSource, DataTable).Rows.Count)

        ' Layer_Ctrl's "new layer" turns the switchboard to its layers page.
        sm.navMain.SelectedPageIndex = 0
        Click(Ctl(Of Control)(Ctl(Of Control)(sm, "lyrCenterline"), "CmdNewlayer"))
        Assert.Equal(1, sm.navMain.SelectedPageIndex)
        Assert.Equal(2, sm.navProject.SelectedPageIndex)
        Assert.True(CBool(G("bCreateLayer")))
    End Sub
End Class
