Imports System.Reflection
Imports Mono.Data.Sqlite
Imports DevExpress.XtraEditors
Imports AcadHost

' frmSymbols ("Create / Update Sheets") behind the licence gate: a project, a centerline with points and a group of
' two sheets; the form draws the chosen bands into the host stand-in's drawing and keeps its settings.
<Collection("Skyline globals")>
Public Class SheetsTests
    Implements IDisposable

    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.frmSymbols).Assembly
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_sheets_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _file As String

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
        System.IO.File.WriteAllText(Path.Combine(_dir, "PLANBORDER.dwg"), "")
        Exec("INSERT INTO [Project] (ProjID, Name, Description, Units, ProjType, Path) VALUES (1, 'Line 1', 'first line', 0, 1, '')",
             "INSERT INTO [Alignment] (AID, ProjID, Name, Description, Handle, EType, Beg_Station, Active) VALUES (1, 1, 'CL-1', 'main', 'A1', 'AcDb2dPolyline', 0, -1)",
             "INSERT INTO [Point] (AID, Type, Station, EQStation, slopestation, StaDisplay, desc, Code, x, Y, z, offset, Bulge) VALUES " &
             "(1, 0, 0, 0, 0, 1, 'BEGIN STA.', 'PI', 0, 0, 0, 0, 0), (1, 1, 50, 50, 50, 1, 'FENCE', 'FN', 50, 0, 0, 0, 0), " &
             "(1, 1, 150, 150, 150, 1, 'ROAD', 'RD', 150, 0, 0, 0, 0), (1, 0, 200, 200, 200, 1, 'END STA.', 'PI', 200, 0, 0, 0, 0)",
             "INSERT INTO [Group] (GroupID, AID, Gr_name, Gr_Description, scale, BorderID, statype, Overlap, Perp2Line) VALUES (1, 1, 'G-1', 'first', '10', 1, 0, 0, 0)",
             "INSERT INTO [Sheet] (SID, SheetNo, GroupID, AID, Beg_Sta, End_Sta, Beg_StaEQ, End_StaEQ, DWGName, dwgno, VOffset, Modified) VALUES " &
             "(1, 1, 1, 1, 0, 100, 0, 100, 'SHT-1', '1', 0, 0), (2, 2, 1, 1, 100, 200, 100, 200, 'SHT-2', '2', 0, 0)",
             "INSERT INTO [Border] (BID, BorderName, Path, Layer, ProjID, InsertX, InsertY, LenDrawArea, HgtDrawArea, XDistDrawArea, YDistDrawArea, " &
             "HeightStaBnd, YDistStaBnd, XDistKeyPlan, YDistKeyPlan, LenKeyPlan, HgtKeyPlan) VALUES " &
             "(1, 'PLANBORDER', '" & _dir & "/', 'BORDER', 1, 0, 0, 10, 4, 1, 3, 2, 1, 0, 0, 0, 0)",
             "INSERT INTO [TSYMTable] (TSYMID, Name, ProjID, Class, Height, Heightacad, Angle, Font, Fontacad, Width, Widthacad, Color, Style, Oblique, Layer, Justification) " &
             "VALUES (1, 'Stations', 1, 0, 0.08, 0.08, 90, 'romans.shx', 'romans.shx', 1, 1, '7', 'Stations', 0, 'STATIONTEXT', 'BottomLeft')")
        CloseDb()
        Dim cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = cs : G("SeedDB") = cs : G("DwgDB") = cs
        ' What the switchboard holds after a check-out, a project, a centerline and a group.
        G("licenseType") = CShort(0) : G("_isLicensed") = True
        G("ProjectID") = 1L : G("alignID") = 1L : G("GroupID") = 1L : G("BorderID") = 1 : G("GroupScale") = 10.0 : G("MastDWG") = "CL-1.dwg"
        HostSession.EchoToConsole = False
        HostSession.NewSession()
        ' The form keeps its choices (the border among them) in the registry, which outlives another test's database.
        Try
            DeleteSetting("AlignmentDB", "SheetExtract")
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        CloseDb()
        G("DwgDB") = "" : G("AlignDB") = "" : G("SeedDB") = ""
        G("ProjectID") = -1L : G("alignID") = 0L : G("GroupID") = 0L : G("_isLicensed") = False
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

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

    Private Shared Sub CloseDb()
        Dim db = CType(G("globalDbs"), ADODB.Connection)
        If db.State <> ADODB.ObjectStateEnum.adStateClosed Then db.Close()
    End Sub

    Private Shared Function Open() As Skyline.frmSymbols
        Dim f As New Skyline.frmSymbols
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function C(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ' Only the named switches of the Draw page stay on.
    Private Shared Sub DrawOnly(f As Form, ParamArray names() As String)
        For Each ce In C(Of Control)(f, "DrawTab").Controls.OfType(Of CheckEdit)()
            If TypeOf ce.Tag Is String Then ce.Checked = names.Contains(ce.Name)
        Next
    End Sub

    Private Shared Function Drawn(layer As String) As List(Of String)
        Return HostSession.History.Where(Function(l) l.IndexOf(layer, StringComparison.OrdinalIgnoreCase) >= 0 AndAlso Not l.StartsWith("Command")).ToList()
    End Function

    ' The x of an echoed text's insertion point.
    Private Shared Function X(line As String) As Double
        Dim at = line.Substring(line.IndexOf(" at (") + 5)
        Return Double.Parse(at.Substring(0, at.IndexOf(","c)), Globalization.CultureInfo.InvariantCulture)
    End Function

    ' The points of an echoed entity, as x, y pairs.
    Private Shared Function Pts(line As String) As List(Of Double())
        Return System.Text.RegularExpressions.Regex.Matches(line, "\((-?[\d.]+),(-?[\d.]+)").Cast(Of System.Text.RegularExpressions.Match)().
            Select(Function(m) {Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)}).ToList()
    End Function

    ' The error log's entries.
    Private Function Logged() As List(Of String)
        Dim l As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & _file), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = "SELECT [Error] FROM [ErrorLog]"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    l.Add(r.GetString(0))
                End While
            End Using
        End Using
        Return l
    End Function

    ' The ownership band of sheet 1 (0 to 100 at 1:10) over one parcel from 0+00 to 0+10 (equation stations 10+00 to 10+10)
    ' owned by owner, its stations in the Stations style; settings are the band's settings, as key, value. The band's settings are also kept in the
    ' registry, which outlives the test's database, so none are left there before or after.
    Private Sub DrawOwnerBand(owner As String, ParamArray settings() As String)
        Exec("INSERT INTO [Property] (PARCEL_ID, OwnerName, ShowPlanView) VALUES (1, '" & owner & "', 0)",
             "INSERT INTO [PropLocation] (PARCEL_ID, AID, Station1, Station2, EQStation1, EQStation2, SlopeStation1, SlopeStation2) VALUES (1, 1, 0, 10, 1000, 1010, 0, 10)")
        Dim forget = Sub()
                         For Each section In {"PropertyBand", "PropertyStations"}
                             Try
                                 DeleteSetting("AlignmentDB", section)
                             Catch
                             End Try
                         Next
                     End Sub
        forget()
        Try
            Dim us As New Skyline.BSD_Settings
            us.SaveSettings("AlignmentDB", "PropertyStations", "OwnershipStationTextStyle", "1")
            For s = 0 To settings.Length - 1 Step 2
                us.SaveSettings("AlignmentDB", "PropertyBand", settings(s), settings(s + 1))
            Next
            Dim sheets As New DataTable
            For Each col In {"Beg_Sta", "End_Sta", "Beg_StaEQ", "End_StaEQ", "SheetNo", "Scale"}
                sheets.Columns.Add(col, GetType(Double))
            Next
            HostSession.ClearHistory()
            Dim drw As New Skyline.glbDraw
            drw.DrawPSOwnerPipe_Old(0, 0, 10, 0, 1, sheets.Rows.Add(0, 100, 0, 100, 1, 10))
        Finally
            forget()
        End Try
    End Sub

    <Fact>
    Public Sub CreateUpdateSheetsDrawsTheChosenBandsOfEachSheet()
        ' A second fence and a sign just past 0+50 fold into its label.
        Exec("INSERT INTO [Point] (AID, Type, Station, EQStation, slopestation, StaDisplay, desc, Code, x, Y, z, offset, Bulge) VALUES " &
             "(1, 1, 50.1, 50.1, 50.1, 1, 'FENCE', 'FN', 50.1, 0, 0, 0, 0), (1, 1, 50.15, 50.15, 50.15, 1, 'SIGN', 'SG', 50.15, 0, 0, 0, 0)")
        Dim f = Open()
        Assert.Equal(2, f.Sheets.Rows.Count)
        DrawOnly(f, "CbBorderDraw", "CbPlanViewDraw", "CbMatchLinesDraw", "CBStationingDraw")
        C(Of LookUpEdit)(f, "LookUpEdit2").EditValue = 1L
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        ' Per sheet, side by side in paper space: its border, its plan view, its two matchlines with their stations, and
        ' the station labels of its own points inside its drawing area.
        Assert.Equal(2, Drawn("INSERT").Count)
        Assert.Equal(2, HostSession.History.Where(Function(l) l.StartsWith("VIEWPORT") AndAlso l.Contains("10x4")).Count())
        Assert.Equal(4, Drawn("LWPOLYLINE").Count)
        Assert.Contains(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("1+00"))
        Assert.Contains(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("2+00"))
        Assert.Single(HostSession.History, Function(l) l.Contains("0+50FENCE & SIGN") AndAlso X(l) > 1 AndAlso X(l) < 11)
        Assert.Single(HostSession.History, Function(l) l.Contains("1+50ROAD"))
        ' Switched off: no PI band.
        Assert.Empty(Drawn("TEXT_PI"))
        ' The station band looks up its text layer for each label; every lookup lets go of the drawing again.
        Assert.Equal(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockMode())
    End Sub

    <Fact>
    Public Sub OnlyChosenSheetsAndTheUpdatePagesSwitchesAreUsedOnUpdate()
        Dim f = Open()
        DrawOnly(f, "CBStationingDraw")
        C(Of CheckEdit)(f, "cbborder").Checked = True
        C(Of CheckEdit)(f, "CbStation").Checked = False
        C(Of DevExpress.XtraTab.XtraTabControl)(f, "XtraTabControl2").SelectedTabPage = C(Of DevExpress.XtraTab.XtraTabPage)(f, "UpdateTab")
        f.Sheets.Rows(1)("Draw") = False
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Single(Drawn("BORDER"))
        Assert.DoesNotContain(HostSession.History, Function(l) l.Contains("FENCE"))
        Assert.Contains(HostSession.History, Function(l) l.Contains("SHT-1") OrElse l.Contains("BORDER"))
    End Sub

    <Fact>
    Public Sub AChangedSettingSurvivesClosingAndReopeningTheForm()
        Dim f = Open()
        C(Of CheckEdit)(f, "CbMatchLinesDraw").Checked = True
        C(Of TextEdit)(f, "tbMLPrefix").EditValue = "KP "
        C(Of SpinEdit)(f, "SpMaxLeft").EditValue = 25D
        f.Close()

        ' The drawing routines read the same keys.
        Dim us As New Skyline.BSD_Settings
        Assert.Equal("KP ", us.GetSettings("AlignmentDB", "SheetExtract", "MLPrefix", "STA. ", "<DEFAULT>", "<NA>"))
        Assert.Equal(25.0, CDbl(us.GetSettings("AlignmentDB", "SheetExtract", "MaxOff", "10", "<DEFAULT>", "<NA>")))

        Dim again = Open()
        Assert.Equal("KP ", CStr(C(Of TextEdit)(again, "tbMLPrefix").EditValue))
        Assert.True(C(Of CheckEdit)(again, "CbMatchLinesDraw").Checked)
        Assert.Equal(25D, CDec(C(Of SpinEdit)(again, "SpMaxLeft").EditValue))
    End Sub

    ' With units shown, each BOM row's quantity carries its own material's unit, and none where the material has none.
    <Fact>
    Public Sub BOMTableShowsEachQuantityWithItsOwnUnit()
        Exec("INSERT INTO [MatDesc] (MatDesc, MatCategory, ProjID, BOMOrder, MatUOM) VALUES ('PIPE', 'PIPE', 1, 1, 'LF'), ('VALVE', 'PIPE', 1, 2, NULL)",
             "INSERT INTO [MatBySheet] (SID, AID, MatDesc, MatItem, MatNum, Qty) VALUES (1, 1, 'PIPE', '1', 'P1', 12), (1, 1, 'VALVE', '1', 'V1', 3)")
        SaveSetting("AlignmentDB", "MatTable1", "UOM", "True")
        SaveSetting("AlignmentDB", "SheetExtract", "MatBOMTextTextStyle", "1")
        Try
            Dim f = Open()
            DrawOnly(f, "CbEventFeaturesDraw")
            C(Of CheckEdit)(f, "Cbbom").Checked = True
            HostSession.ClearHistory()
            C(Of SimpleButton)(f, "CmdExecute").PerformClick()
            Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'12LF'"))
            Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'3'"))
        Finally
            DeleteSetting("AlignmentDB", "MatTable1")
        End Try
    End Sub

    ' With no text style chosen for the BOM table, its rows are written in the table's own BOMTABLETEXT style.
    <Fact>
    Public Sub BOMTableWithNoChosenStyleWritesItsRows()
        Exec("INSERT INTO [MatDesc] (MatDesc, MatCategory, ProjID, BOMOrder) VALUES ('PIPE', 'PIPE', 1, 1)",
             "INSERT INTO [MatBySheet] (SID, AID, MatDesc, MatItem, MatNum, Qty) VALUES (1, 1, 'PIPE', '1', 'P1', 12)")
        Dim f = Open()
        DrawOnly(f, "CbEventFeaturesDraw")
        C(Of CheckEdit)(f, "Cbbom").Checked = True
        f.Sheets.Rows(1)("Draw") = False
        HostSession.ClearHistory()
        Using closer As New CenterlineTests.MessageBoxCloser()
            C(Of SimpleButton)(f, "CmdExecute").PerformClick()
            Assert.Empty(closer.Messages)
        End Using
        Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'12'"))
        Assert.Equal("BOMTABLETEXT", CType(G("ThisDrawing"), Autodesk.AutoCAD.Interop.AcadDocument).ActiveTextStyle.Name)
    End Sub

    ' A station style that wraps breaks a label longer than its MaxChar at the spaces into lines of at most MaxChar.
    <Fact>
    Public Sub ALongStationLabelWrapsAtTheStylesMaxChar()
        Exec("UPDATE [Point] SET desc = 'CHAIN LINK FENCE' WHERE desc = 'FENCE'", "UPDATE [TSYMTable] SET MaxChar = 10, WrapText = -1")
        Dim f = Open()
        DrawOnly(f, "CbBorderDraw", "CbPlanViewDraw", "CBStationingDraw")
        C(Of LookUpEdit)(f, "LookUpEdit2").EditValue = 1L
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()
        Assert.Empty(f.RunErrors)
        Dim texts = HostSession.History.Where(Function(l) l.StartsWith("TEXT")).ToList()
        Assert.Single(texts, Function(l) l.Contains("'0+50CHAIN'"))
        Assert.Single(texts, Function(l) l.Contains("'LINK FENCE'"))
    End Sub

    <Fact>
    Public Sub PITableNorthArrowAndKeyPlanAreDrawnOnEachSheet()
        Exec("UPDATE [Border] SET PiTableXDis = 2, PITableYDis = 9, NAXDis = 13, NAYDis = 9, XDistKeyPlan = 11, YDistKeyPlan = 5, LenKeyPlan = 3, HgtKeyPlan = 2")
        Dim north = Path.Combine(_dir, "NORTH.dwg")
        System.IO.File.WriteAllText(north, "")
        Dim f = Open()
        DrawOnly(f, "CbPIBandDraw", "CbNorthArrowDraw", "CbKeyPlanDraw")
        C(Of CheckEdit)(f, "cbInsertPITablepi").Checked = True
        C(Of TextEdit)(f, "TbNorthArrow").EditValue = north
        ' The table's columns, chosen on the PI table form that the PI page's Insert Table button opens.
        C(Of DevExpress.XtraTab.XtraTabControl)(f, "XtraTabControl1").SelectedTabPage = C(Of DevExpress.XtraTab.XtraTabPage)(f, "pagePI")
        C(Of SimpleButton)(f, "CmdInsertTablepi").PerformClick()
        Dim pit = Application.OpenForms.OfType(Of Skyline.PI_table_Form)().Single()
        C(Of ComboBoxEdit)(pit, "cbColumn2").Text = "Station"
        C(Of ComboBoxEdit)(pit, "cbColumn3").Text = "Description"
        C(Of SimpleButton)(pit, "cmdOk").PerformClick()
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        ' Sheet 2 lies 14 to the right: each sheet's own PIs at its table place, its north arrow (turned with the view, which
        ' runs right to left with Left to Right off) and its key plan.
        Dim texts = HostSession.History.Where(Function(l) l.StartsWith("TEXT")).ToList()
        Assert.Contains(texts, Function(l) l.Contains("'STATION'") AndAlso X(l) > 16 AndAlso X(l) < 17.5)
        Assert.Single(texts, Function(l) l.Contains("'BEGIN STA.'") AndAlso X(l) > 2 AndAlso X(l) < 3.5)
        Assert.Single(texts, Function(l) l.Contains("'2+00'") AndAlso X(l) > 16 AndAlso X(l) < 17.5)
        Assert.DoesNotContain(texts, Function(l) l.Contains("'END STA.'") AndAlso X(l) < 14)
        Assert.Single(HostSession.History, Function(l) l.StartsWith("INSERT") AndAlso l.Contains("'NORTH' at (13,9,0) rot=-3.1416"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("INSERT") AndAlso l.Contains("'NORTH' at (27,9,0)"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("VIEWPORT") AndAlso l.Contains("center=(12.5,6,0) 3x2"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("VIEWPORT") AndAlso l.Contains("center=(26.5,6,0) 3x2"))
    End Sub

    <Fact>
    Public Sub ChainageBandShowsASheetsOneCrossingAndNoStationPastItsEnd()
        ' Sheet 2 has no crossing to show, and one material station.
        Exec("UPDATE [Point] SET StaDisplay = 0 WHERE Desc = 'ROAD'", "INSERT INTO [MatDesc] (MatKey, MatDesc, ProjID) VALUES (1, 'PIPE', 1)",
             "INSERT INTO [Material] (AID, MatKey, BegSta, EndSta, BegEquationSta, EndEquationSta) VALUES (1, 1, 130, 140, 130, 140)")
        Dim f = Open()
        DrawOnly(f, "chkSurfacesDraw")
        C(Of CheckEdit)(f, "chkChainage").Checked = True
        C(Of CheckEdit)(f, "chkCrossing").Checked = True
        C(Of CheckEdit)(f, "chkMaterial").Checked = True
        C(Of CheckEdit)(f, "chkDesc").Checked = True
        C(Of ComboBoxEdit)(f, "cbChainageSelection").EditValue = "60"
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        ' Sheet 1 (0 to 100): 0+00, 0+60 and its crossing; sheet 2 (100 to 200): 1+00, 1+60 and its material.
        Dim texts = HostSession.History.Where(Function(l) l.StartsWith("TEXT")).ToList()
        Assert.Single(texts, Function(l) l.Contains("0+50 FENCE"))
        Assert.Single(texts, Function(l) l.Contains("0+00"))
        Assert.Single(texts, Function(l) l.Contains("1+60"))
        Assert.Single(texts, Function(l) l.Contains("1+30 PIPE"))
        Assert.DoesNotContain(texts, Function(l) l.Contains("1+20") OrElse l.Contains("2+20"))
    End Sub

    <Fact>
    Public Sub EnvironmentalBandDrawsTheCrossingsOfARowShowingAnotherWetlandsColumn()
        Exec("ALTER TABLE [Wetlands] ADD COLUMN [Crossing_Method] TEXT(255)",
             "INSERT INTO [Wet_Type] (Wet_TypeID, Description, ProjID) VALUES (1, 'Marsh', 1)",
             "INSERT INTO [Wetlands] (WETLANDID, Name, ProjID, Wet_TypeID, Crossing_Method) VALUES (1, 'W-1', 1, 1, 'Bore')",
             "INSERT INTO [WetLocation] (WETLANDID, AID, Station1, Station2, EQStation1, EQStation2) VALUES (1, 1, 40, 60, 40, 60)")
        ' One row, showing a Wetlands column its row on the band's page offers.
        Dim us As New Skyline.BSD_Settings
        us.SaveSettings("AlignmentDB", "EnvBand", "NoLines", "1")
        us.SaveSettings("AlignmentDB", "EnvBand", "Line1", "Crossing_Method")
        us.SaveSettings("AlignmentDB", "EnvBand", "EnvTextStyle1", "1")
        Dim f = Open()
        DrawOnly(f, "CbEnvironmentalDraw")
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        ' The crossing's ticks at stations 40 and 60 of sheet 1 (1:10 from x 1).
        Assert.Equal({"(5,0,0)", "(7,0,0)"}, HostSession.History.Where(Function(l) l.StartsWith("LINE")).Select(Function(l) l.Substring(l.LastIndexOf("("c))).OrderBy(Function(p) p).ToArray())
    End Sub

    ' A sheet scale of 100 at vertical scale 200 with sheets at 1:10 puts major lines 0.5 apart and one minor line
    ' between each; the band is 2.3 high, so after the last major at 2 a minor line still fits at 2.25.
    <Fact>
    Public Sub ProfileGridFillsTheSpaceAboveTheLastMajorLine()
        Exec("UPDATE [Border] SET HeightProfBnd = 2.3, YDistProfBnd = 0")
        Dim f = Open()
        DrawOnly(f, "CbProfileDraw")
        C(Of SpinEdit)(f, "tbHorScale").EditValue = 100D
        C(Of SpinEdit)(f, "tbMinorGridLn").EditValue = 1D
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        Assert.Single(HostSession.History, Function(l) l.StartsWith("LINE") AndAlso l.EndsWith(" (1,1.75,0)-(11,1.75,0)"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("LINE") AndAlso l.EndsWith(" (1,2.25,0)-(11,2.25,0)"))
    End Sub

    ' On a sheet whose stations an equation lowers (0 to 100 shown as 0 to 50), the grid, and the split grid drawn for the
    ' same sheet, still draw a station line every 20 to the sheet's end.
    <Fact>
    Public Sub ProfileGridRunsToTheEndOfASheetWithAnEquation()
        Exec("UPDATE [Border] SET HeightProfBnd = 2.3, YDistProfBnd = 0", "UPDATE [Sheet] SET End_StaEQ = 50 WHERE SID = 1")
        Dim us As New Skyline.BSD_Settings
        us.SaveSettings("AlignmentDB", "ProfExtract", "HSpace", "20")
        Dim f = Open()
        DrawOnly(f, "CbProfileDraw")
        C(Of CheckEdit)(f, "cbShowHorGrid").Checked = True
        f.Sheets.Rows(1)("Draw") = False
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'0+80'"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("LINE") AndAlso l.EndsWith(" (2,0,0)-(2,2.3,0)"))
        HostSession.ClearHistory()
        Call New Skyline.glbDraw().DrawPSSplitGrid(0, 0, 10, 0, 10, 0, 100, 0, 1, f.Sheets.Rows(0))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'0+80'"))
        Assert.Single(HostSession.History, Function(l) l.StartsWith("LINE") AndAlso l.EndsWith(" (-43,0,0)-(-43,2.3,0)"))
    End Sub

    ' A profile grid that cannot be drawn, here for a switch that is neither on nor off, is written to the error log.
    <Fact>
    Public Sub ProfileGridThatCannotBeDrawnIsWrittenToTheErrorLog()
        Dim us As New Skyline.BSD_Settings
        us.SaveSettings("AlignmentDB", "ProfExtract", "CBMLProfileEQ", "maybe")
        Try
            Dim f = Open()
            DrawOnly(f, "CbProfileDraw")
            C(Of SimpleButton)(f, "CmdExecute").PerformClick()
            Assert.Contains(Logged(), Function(e) e.StartsWith("Error drawing Profile Grid band") AndAlso e.Contains("maybe"))
        Finally
            DeleteSetting("AlignmentDB", "ProfExtract", "CBMLProfileEQ")
        End Try
    End Sub

    ' An event feature band that cannot be drawn, here for a bubble gap that is no number, says why.
    <Fact>
    Public Sub EventFeatureBandThatCannotBeDrawnSaysWhy()
        Dim us As New Skyline.BSD_Settings
        us.SaveSettings("AlignmentDB", "MatTable1", "BubbleGap", "wide")
        Dim drw As New Skyline.glbDraw
        Try
            Using closer As New CenterlineTests.MessageBoxCloser()
                drw.DrawMatCatBand(New Double(2) {}, True, "PIPE", "MATTEXT", 0.1, 1, 1.0, False, 0.08, 0S, 0S, New Double(2) {}, 0.0, 1S, 0.02, 1, True, New Double(2) {}, New Double(2) {}, 10.0, Nothing)
                Assert.Contains(closer.Messages, Function(m) m.StartsWith("Event Feature Band|") AndAlso m.Contains("wide"))
            End Using
        Finally
            DeleteSetting("AlignmentDB", "MatTable1", "BubbleGap")
        End Try
    End Sub

    ' An event feature band draws each pipe on its own stretch, the pipes without a linear style too, first and last.
    <Fact>
    Public Sub EventFeatureBandDrawsPipesWithoutALinearStyleOnTheirOwnStretch()
        Exec("INSERT INTO [LSYMTable] (LSYMID, Name, Layer, Color, Width, HatchScale, HatchPattern, LineType) VALUES (1, 'STEEL', 'PIPEBAND', '1', 0.1, 1, 'SOLID', 'Continuous')",
             "INSERT INTO [MatBySheet] (SID, AID, MatCat, MatItem, SymID, BegSta, EndSta, BegEQSta, EndEQSta, MATEvent) VALUES " &
             "(1, 1, 'PIPE', 'A', NULL, 0, 30, 0, 30, 0), (1, 1, 'PIPE', 'B', 1, 30, 60, 30, 60, 0), (1, 1, 'PIPE', 'C', NULL, 60, 100, 60, 100, 0)",
             "INSERT INTO [UBANDSYMS] (SID, AID, Station, XDist) VALUES (1, 1, 0, 0), (1, 1, 30, 30), (1, 1, 60, 60), (1, 1, 100, 100)")
        G("ThisDrawing") = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Call New Skyline.BSD_Settings().SaveSettings("AlignmentDB", "SheetExtract", "MatStationTextStyle", "1")
        Dim sheets As New DataTable
        For Each col In {"Beg_Sta", "End_Sta", "Beg_StaEQ", "End_StaEQ", "Scale"}
            sheets.Columns.Add(col, GetType(Double))
        Next
        HostSession.ClearHistory()
        Using closer As New CenterlineTests.MessageBoxCloser()
            Call New Skyline.glbDraw().DrawMatCatBand(New Double(2) {}, True, "PIPE", "MATTEXT", 0.1, 1, 1.0, False, 0.08, 0S, 0S, New Double(2) {}, 0.0, 0S, 0.02, 0, True, New Double(2) {}, New Double(2) {}, 10.0, sheets.Rows.Add(0, 100, 0, 100, 10))
            Assert.Empty(closer.Messages)
        End Using
        Dim spans = HostSession.History.Where(Function(l) l.StartsWith("LWPOLYLINE")).Select(Function(l) String.Join("-", Pts(l).Select(Function(p) p(0)))).ToArray()
        Assert.Equal({"0-3", "3-6", "6-10"}, spans)
    End Sub

    ' With no text styles chosen, the weld band labels sheet 1's weld with its station in the default text style, and the
    ' weld table writes in its own WELDTABLETEXT style.
    <Fact>
    Public Sub WeldBandAndTableWithNoChosenStylesUseTheirDefaultStyles()
        Exec("CREATE TABLE [SC_WELD] ([POINT_NO] TEXT(255), [Code] TEXT(255), [ProjId] LONG, [A] TEXT(255), [B] TEXT(255), [C] TEXT(255))",
             "INSERT INTO [SC_WELD] VALUES ('7', 'FN', 1, 'W7', 'J7', 'H7')",
             "INSERT INTO [defpoints] (pnt, PID, Layer, ProjID) SELECT '7', PID, 'FN', 1 FROM [Point] WHERE desc = 'FENCE'")
        Dim f = Open()
        DrawOnly(f, "CbWeldBandsDraw")
        f.Sheets.Rows(1)("Draw") = False
        HostSession.ClearHistory()
        C(Of SimpleButton)(f, "CmdExecute").PerformClick()

        Assert.Empty(f.RunErrors)
        Assert.Single(HostSession.History, Function(l) l.StartsWith("TEXT") AndAlso l.Contains("'0+50' at (6,0,0) h=0.08"))
        ' The weld table after it sets up its own style.
        Assert.Equal("WELDTABLETEXT", CType(G("ThisDrawing"), Autodesk.AutoCAD.Interop.AcadDocument).ActiveTextStyle.Name)
    End Sub

    ' A matchline turned square to the centerline with no set length takes its marker block along to its first end.
    <Fact>
    Public Sub PerpendicularMatchlineOfNoSetLengthTakesItsMarkerToItsEnd()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        G("ThisDrawing") = doc
        Call New Skyline.glbUtils().readAlign(1)
        doc.Blocks.Add(New Double() {0, 0, 0}, "MLMARK")
        Dim lin = doc.PaperSpace.AddLightWeightPolyline(New Double() {3, 1, 3, 3})
        Dim txt = doc.PaperSpace.AddText("MATCHLINE", New Double() {3, 1, 0}, 0.1)
        Dim mark = doc.PaperSpace.InsertBlock(New Double() {8, 8, 0}, "MLMARK", 1, 1, 1, 0)
        Call New Skyline.glbDraw().PerpML(50.0, lin, txt, 1.0, True, 0, Nothing, mark, Nothing, 0.0, True, False)
        Dim ins = CType(mark.InsertionPoint, Double()), first = CType(lin.Coordinate(0), Double())
        Assert.Equal(first(0), ins(0), 6)
        Assert.Equal(first(1), ins(1), 6)
    End Sub

    ' An owner name wider than its parcel wraps onto two level lines, the first on top; its circle takes in both lines.
    <Fact>
    Public Sub OwnershipBandCircleTakesInEveryLineOfAWrappedName()
        Exec("INSERT INTO [TSYMTable] (TSYMID, Name, ProjID, Class, Height, Heightacad, Angle, Font, Fontacad, Width, Widthacad, Color, Style, Oblique, Layer, Justification) " &
             "VALUES (2, 'Owners', 1, 0, 0.08, 0.08, 0, 'romans.shx', 'romans.shx', 1, 1, '7', 'Owners', 0, 'OWNERTEXT', 'BottomLeft')")
        DrawOwnerBand("JOHN SMITH AND MARY JONES", "NoLines", "1", "Line1", "OwnerName", "OwnershipTextStyle1", "2", "Circle1", "True", "WrapOwnerName", "True")
        Dim texts = HostSession.History.Where(Function(l) l.StartsWith("TEXT")).ToList()
        Dim top = Pts(texts.Single(Function(l) l.Contains("'JOHN SMITH'")))(0), low = Pts(texts.Single(Function(l) l.Contains("'AND MARY JONES'")))(0)
        Dim ys = Pts(HostSession.History.Single(Function(l) l.Contains("layer=OwnerBandCircle"))).Select(Function(p) p(1)).ToList()
        Assert.True(top(1) > low(1))
        Assert.InRange(top(1), ys.Min(), ys.Max())
        Assert.InRange(low(1), ys.Min(), ys.Max())
        ' Its margin is half a line high, not half the two lines' height.
        Assert.True(ys.Max() - ys.Min() < 2.5 * (top(1) - low(1)))
    End Sub

    ' With the Stations setting off, every station label of the band is an equation station, the parcel's start too.
    <Fact>
    Public Sub OwnershipBandLabelsEquationStationsWhenStationsAreOff()
        DrawOwnerBand("JOHN SMITH", "NoLines", "1", "Line1", "OwnerName", "DisplaySta", "True")
        Dim labels = HostSession.History.Where(Function(l) l.StartsWith("TEXT") AndAlso l.Contains("+")).ToList()
        Assert.Single(labels, Function(l) l.Contains("'10+00'"))
        Assert.Single(labels, Function(l) l.Contains("'10+10'"))
        Assert.Equal(2, labels.Count)
    End Sub

    ' A second band row whose bubble radius is no number stops the band after the first row's name was measured: the
    ' error is written to the error log, not thrown.
    <Fact>
    Public Sub OwnershipBandThatFailsAfterMeasuringANameIsWrittenToTheErrorLog()
        Dim err = Record.Exception(Sub() DrawOwnerBand("JOHN SMITH", "NoLines", "2", "Line1", "OwnerName", "Line2", "OwnerName",
                                                       "OwnershipTextStyle1", "1", "OwnershipTextStyle2", "1", "BubbleRadius2", "wide"))
        Assert.Null(err)
        Assert.Contains(Logged(), Function(e) e.StartsWith("Error drawing Ownership band") AndAlso e.Contains("wide"))
    End Sub
End Class
