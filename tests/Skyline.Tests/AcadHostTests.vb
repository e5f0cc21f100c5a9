Imports AcadHost
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

' The Skyline commands run through the host stand-in (acad.exe) with Skyline.dll loaded as NETLOAD loads it.
<Xunit.CollectionAttribute("AutoCAD host")>
Public Class AcadHostTests
    ''' <summary>
    ''' Registered application name that HowmanyLD counts and LD hover reads. The other name used
    ''' below (ending 072804) is a separate application, and the tests expect its xdata to be
    ''' ignored.
    ''' </summary>
    Private Const LdApp As String = "MELVOVO_LD_052412"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts in a fresh host session with
    ''' the Skyline assembly loaded. The collection attribute keeps these tests from running in
    ''' parallel with each other while they share that static session.
    ''' </summary>
    Public Sub New()
        HostSession.EchoToConsole = False
        HostSession.NewSession()
        HostSession.LoadPlugin(GetType(Global.Skyline.BSD_HoverTips).Assembly)
    End Sub

    ''' <summary>
    ''' Each line is committed in its own transaction, so later transactions and commands in the
    ''' same test can open it by the returned id.
    ''' </summary>
    Private Shared Function AddLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As ObjectId
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ln As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            ln.SetDatabaseDefaults()
            Dim id = ms.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            tr.Commit()
            Return id
        End Using
    End Function

    ' Tags entities the way Skyline does (registers the application, writes app + three values).
    Private Shared Function Tag(app As String, ParamArray ids As ObjectId()) As Boolean
        ' The type-code and value arrays are parallel: one application-name entry followed by
        ' three ASCII strings. The Boolean result is what the erased-entity test relies on to
        ' detect a failed tagging.
        Return Global.Skyline.BSD_Acad_Utilities.SetXdata_NET(New Short() {DxfCode.ExtendedDataRegAppName, DxfCode.ExtendedDataAsciiString, DxfCode.ExtendedDataAsciiString, DxfCode.ExtendedDataAsciiString}, New Object() {app, "1", "T", "130130"}, New ObjectIdCollection(ids))
    End Function

    ''' <summary>
    ''' Tests read a command's printed result as the newest entry in the host's command-line
    ''' history.
    ''' </summary>
    Private Shared Function LastLine() As String
        Return HostSession.History.Last()
    End Function

    <Fact>
    Public Sub LoadingSkyline_RegistersEachOfItsCommands()
        For Each name In {"skyline", "AutoLoadSkyline", "UnAutoLoadSkyline", "HowmanyLD", "StartLDHover", "StopLDHover"}
            Assert.True(HostSession.HasCommand(name), name)
        Next
    End Sub

    <Fact>
    Public Sub HowmanyLD_CountsOnlyEntitiesCarryingTheLDXData()
        ' Two lines carry LdApp, one carries the other application's xdata, and the fourth carries
        ' none, so the expected count is 2.
        Dim a = AddLine(0, 0, 10, 0), b = AddLine(0, 5, 10, 5), c = AddLine(0, 9, 10, 9)
        AddLine(0, 20, 10, 20)
        Assert.True(Tag(LdApp, a, b))
        Assert.True(Tag("MELVOVO_LD_072804", c))

        Assert.True(HostSession.RunLine("HowmanyLD"))
        Assert.Equal("** There are 2 Linear Descriptions", LastLine())
    End Sub

    <Fact>
    Public Sub HowmanyLD_ReportsNoneWhenNothingCarriesIt()
        Tag("MELVOVO_LD_072804", AddLine(0, 0, 10, 0))

        Assert.True(HostSession.RunCommand("HowmanyLD"))
        Assert.Equal("** There are None (0) Linear Descriptions", LastLine())
    End Sub

    <Fact>
    Public Sub HowmanyLD_SkipsErasedEntitiesAndXDataOfAFailedTagging()
        ' Both lines are tagged before one is erased. The count drops from 2 to 1, which shows
        ' that erased entities are skipped even though their xdata was written.
        Dim kept = AddLine(0, 0, 10, 0), gone = AddLine(0, 5, 10, 5)
        Assert.True(Tag(LdApp, kept, gone))
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            tr.GetObject(gone, OpenMode.ForWrite).Erase()
            tr.Commit()
        End Using
        HostSession.RunCommand("HowmanyLD")
        Assert.Equal("** There are 1 Linear Descriptions", LastLine())

        ' Tagging that meets an erased entity fails and commits nothing, so the fresh line stays untagged.
        Dim fresh = AddLine(0, 9, 10, 9)
        Assert.False(Tag(LdApp, fresh, gone))
        HostSession.RunCommand("HowmanyLD")
        Assert.Equal("** There are 1 Linear Descriptions", LastLine())
    End Sub

    <Fact>
    Public Sub LDHover_TipShowsTheDescriptionOverATaggedEntityUntilStopLDHover()
        Dim id = AddLine(0, 0, 10, 0)
        AddLine(0, 50, 10, 50)
        ' The application name must be in the RegApp table before xdata can name it. Xdata is
        ' written directly here because Tag writes only three values and this test needs a fifth.
        Global.Skyline.BSD_Acad_Utilities.AddRegAppTableRec(LdApp)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            ' The fifth value is the description text the hover tip is expected to contain.
            tr.GetObject(id, OpenMode.ForWrite).XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, LdApp), New TypedValue(DxfCode.ExtendedDataAsciiString, "1"),
                New TypedValue(DxfCode.ExtendedDataAsciiString, "T"), New TypedValue(DxfCode.ExtendedDataAsciiString, "130130"), New TypedValue(DxfCode.ExtendedDataAsciiString, "Creek crossing"))
            tr.Commit()
        End Using

        Assert.True(HostSession.RunLine("StartLDHover"))
        ' StartLDHover is expected to switch the editor's forced pick on, and StopLDHover to
        ' switch it off again.
        Assert.True(doc.Editor.ForcedPick)
        ' The point (5,0) lies on the tagged line from (0,0) to (10,0). The point (5,50) lies on
        ' the untagged line, which must give an empty tip.
        HostSession.RunLine("5,0")
        Assert.Contains("BSD Linear Description:", HostSession.LastToolTip)
        Assert.Contains("Creek crossing", HostSession.LastToolTip)
        HostSession.RunLine("5,50")
        Assert.Equal("", HostSession.LastToolTip)

        Assert.True(HostSession.RunLine("StopLDHover"))
        Assert.False(doc.Editor.ForcedPick)
        ' The same point on the tagged line gives no tip once hovering has stopped.
        HostSession.RunLine("5,0")
        Assert.Equal("", HostSession.LastToolTip)
    End Sub

    <Fact>
    Public Sub LDHover_NoTipWhenTheLDXDataHasNoFifthValue()
        Dim id = AddLine(0, 0, 10, 0)
        ' Tag writes only the application name and three values, so the description slot is
        ' absent. The hover must then show nothing and must leave no recorded exception.
        Assert.True(Tag(LdApp, id))

        HostSession.RunCommand("StartLDHover")
        Assert.True(HostSession.RunLine("5,0"))
        Assert.Equal("", HostSession.LastToolTip)
        Assert.Null(HostSession.LastException)
        HostSession.RunCommand("StopLDHover")
    End Sub

    <Fact>
    Public Sub AutoLoadSkyline_WritesTheDemandLoadKey_UnAutoLoadSkylineRemovesIt()
        ' The demand-load entry lives in the current user's registry, in the Applications key
        ' under the product root.
        Dim appsPath = HostApplicationServices.Current.UserRegistryProductRootKey & "\Applications"
        ' Clears any entry left by an earlier run, so the assertions that follow see only what
        ' this test writes.
        HostSession.RunCommand("UnAutoLoadSkyline")

        Assert.True(HostSession.RunCommand("AutoLoadSkyline"))
        Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(appsPath & "\Skyline")
            Assert.NotNull(k)
            Assert.Equal(GetType(Global.Skyline.BSD_DemandLoad).Assembly.Location, CStr(k.GetValue("LOADER")))
            ' The test pins the exact LOADER path and LOADCTRLS value that AutoLoadSkyline writes.
            Assert.Equal(14, CInt(k.GetValue("LOADCTRLS")))
        End Using

        Assert.True(HostSession.RunCommand("UnAutoLoadSkyline"))
        Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(appsPath & "\Skyline")
            Assert.Null(k)
        End Using
        ' With nothing registered, unregistering again ends without an error.
        Assert.True(HostSession.RunCommand("UnAutoLoadSkyline"))
    End Sub
End Class
