Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry

' Own code: the Json export of imported rows, the designers'
' resources, and AcadUtil's Point2d angle.
Public Class OwnCodeTests

    <Fact>
    Public Sub ExportToJson_WritesOnlyTheProjectsRowsOfThatFile()
        ' A GUID in "N" format (32 hex digits, no hyphens) gives each run its own folder, and the
        ' Finally below removes it whatever the asserts do.
        Dim dir = Path.Combine(Path.GetTempPath(), "skyline_json_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' The path MakeSeed returns becomes the ACE Data Source, and the same string is later
            ' handed to the export.
            Dim cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & DataTests.MakeSeed(Path.Combine(dir, "Skyline.mdb")) & ";"
            Dim cn As New ADODB.Connection
            cn.Open(cs)
            ' In VB a doubled quote is one quote, so desc holds EP "A"\1, and the export has to
            ' escape both the quotes and the backslash.
            cn.Execute("INSERT INTO [IMPORT] ([ProjID],[PT],[x],[Y],[z],[desc],[FileName]) VALUES (7,'1',10.5,20,3,'EP ""A""\1','a.csv')")
            ' No z is given here, so that column stays NULL.
            cn.Execute("INSERT INTO [IMPORT] ([ProjID],[PT],[x],[Y],[desc],[FileName]) VALUES (7,'2',11,21,'TREE','a.csv')")
            ' This row differs from the wanted ones only in FileName, and the next row only in
            ' ProjID, so neither may reach the export.
            cn.Execute("INSERT INTO [IMPORT] ([ProjID],[PT],[x],[Y],[FileName]) VALUES (7,'3',12,22,'b.csv')")
            cn.Execute("INSERT INTO [IMPORT] ([ProjID],[PT],[x],[Y],[FileName]) VALUES (8,'4',13,23,'a.csv')")
            ' The connection is closed before the export call.
            cn.Close()

            Dim jsonFile = Path.Combine(dir, "out.json")
            ' BSD_ManageImportedData's "Export to Json" with a closed shared connection, as after a save.
            Call New Skyline.PMLJson.UtilityFunctions().ExportDataJson(cn, cs, "a.csv", jsonFile, 7, 3)

            Dim json = File.ReadAllText(jsonFile)
            Assert.StartsWith("{""ProjectID"":7,""AlignmentID"":3,""FileName"":""a.csv"",""Rows"":[{", json)
            ' Splitting on the "IMPORTID": key gives one more piece than there are occurrences, so
            ' 2 means exactly two rows: PT 1 and PT 2.
            Assert.Equal(2, json.Split({"""IMPORTID"":"}, StringSplitOptions.None).Length - 1)
            Assert.Contains("""PT"":""1""", json)
            Assert.Contains("""x"":10.5", json)
            ' The quote comes out as \" and the backslash as \\.
            Assert.Contains("""desc"":""EP \""A\""\\1""", json)
            Assert.Contains("""z"":null", json)
            Assert.DoesNotContain("""PT"":""3""", json)
            Assert.DoesNotContain("""PT"":""4""", json)
        Finally
            Try
                ' Delete errors, such as a file still held open, are swallowed.
                Directory.Delete(dir, True)
            Catch
            End Try
        End Try
    End Sub

    <Fact>
    Public Sub FormsOpenWithTheImagesAndIconsTheirDesignersRead()
        ' An icon, a button image, an ImageList stream, an icon cast as Drawing.Icon, status images, a splash picture.
        For Each name In {"NewProject", "NewAlignment", "NewCenterlineTelecom", "NewSmartGroup", "frmStatus", "splashSkyline", "frmSymbols"}
            ' With throwOnError set to True, a missing form type fails the test instead of
            ' returning Nothing.
            Dim t = GetType(Skyline.clsMain).Assembly.GetType("Skyline." & name, True)
            ' Constructing each form runs its designer code, which loads the resources; Using
            ' disposes the form again.
            Using f = CType(Activator.CreateInstance(t), Form)
                If name = "NewProject" Then Assert.Equal(16, f.Icon.Width)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub MidwayBetweenPoints_UsesThePoint2dAngle()
        ' The midpoint of (0,0) and (4,2) is (2,1).
        Dim mid = Skyline.AcadUtil.GetMidwayBetweenPoints(New Point2d(0, 0), New Point2d(4, 2))
        Assert.Equal(2.0, mid.X, 9)
        Assert.Equal(1.0, mid.Y, 9)
        ' The vector from (1,1) to (0,2) is (-1,1), which lies at 135 degrees from the +X axis,
        ' that is 3π/4; every value is compared to 9 decimals.
        Assert.Equal(Math.PI * 3 / 4, Skyline.AcadUtil.AngleFromXAxis(New Point2d(1, 1), New Point2d(0, 2)), 9)
    End Sub
End Class
