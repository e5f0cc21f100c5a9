' Keeps alignment material records and station annotations in step with the drawing and its
' database. UpdateMatXY projects each Material record's begin and end stations onto the alignment
' through a temporary polyline. It writes the resulting coordinates, lat/long and slope stations
' back into the record and adds Point rows through WriteMat2Point. DeleteMatSegment removes one
' Material row by MID, and Delete2DMatReps erases drawing entities that carry XData under a given
' application name. StationAlignMajor draws major station ticks, with optional labels, at
' multiples of a configured spacing and tags them with XData naming the database and alignment.
' The routines share module state such as ThisDrawing, DwgDB, alignID and the ptCalc values that
' the station calculators fill in.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils

    ''' <summary>
    ''' Record selection depends on the optional arguments: with neither matid nor matcategory it
    ''' selects every Material row of alignment Aid, with matid it selects one row, and with
    ''' matcategory it joins MatDesc to filter by category. Elevation replaces a zero Z. The return
    ''' value is the number of records updated.
    ''' </summary>
    Public Function UpdateMatXY(ByRef Aid As Integer, Optional ByRef matid As Integer = 0, Optional ByRef matcategory As String = "", Optional ByRef Elevation As Integer = -40000, Optional ByRef ALL As Boolean = False) As Integer

        '' *****************************************************************************************************
        '' THIS ROUTINE UPDATES THE XY and LL location of the MATERIAL Feature
        '' TAKING INTO ACCOUNT DIFFERENT STATIONS/OFFSET TO REFERENCE 
        '' COVERING COGO POINTS & EVENT ROUTINE
        '' WITH FEET OR METER COORDINATES ALSO CONVERTING THE STA VALUE (if in NRMF or rev) TO THE REGULAR DB CONFIGURATION
        '' *****************************************************************************************************

        Dim rstmat As New Recordset, StrX As String, rcnt As Integer

        ' Model space is made active so that the temporary polyline below is created there.
        ThisDrawing.ActiveSpace = AcActiveSpace.acModelSpace
        ' From here a failing statement stops the update at L0, which reports the error and
        ' returns the number of material records already updated.
        On Error GoTo L0

        '' *****************************************
        '' add a temporary layer/lwpolyline
        '' *****************************************

        Dim ptarray() As Double = plinepts

        Dim bulgeArray() As Double = alignBulg

        ' Temporary copy of the alignment as a lightweight polyline, so closest-point queries can
        ' run against it; it is deleted on both the normal and the error path.
        Dim acLwPoly As AcadLWPolyline = ThisDrawing.ModelSpace.AddLightWeightPolyline(ptarray)

        Dim int1 As Integer
        ' One bulge is read per vertex across the second dimension of alignPTs; zero means a
        ' straight segment, the polyline default, so only nonzero bulges are set.
        For int1 = 0 To UBound(alignPTs, 2)
            If bulgeArray(int1) <> 0 Then
                acLwPoly.SetBulge(int1, bulgeArray(int1))
            End If
        Next int1
        acLwPoly.Layer = "0"
        acLwPoly.Update()

        Dim doc As Document
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = doc.Database
        ' The COM handle is a hexadecimal string, so it is parsed base 16 (for example "2A"
        ' becomes 42) to build a managed Handle and ObjectId for the same entity.
        Dim lngID As Long = Convert.ToInt64(acLwPoly.Handle, 16)
        Dim aname As Handle = New Handle(lngID)
        Dim lwpolyID As ObjectId = acCurDb.GetObjectId(False, aname, 0)

        Dim acPly As Polyline
        ' The transaction stays open through the whole record loop and is committed before the COM
        ' entity is deleted.
        Dim tr As Transaction = acCurDb.TransactionManager.StartTransaction()
        acPly = tr.GetObject(lwpolyID, OpenMode.ForRead)

        rcnt = 0

        Dim WhereClause As String
        Dim DBtrans As ADODB.Connection

        WhereClause = " "

        DBtrans = New ADODB.Connection

        ' A newly created connection reports state 0 (closed), so it is opened on DwgDB here.
        If DBtrans.State = 0 Then
            DBtrans.Open(DwgDB)
        End If

        If matid = 0 And matcategory = "" Then
            StrX = "select * from [Material] where ([AID] = " & Aid & ") order by [BegSta]"
        ElseIf matid > 0 And matcategory = "" Then
            StrX = "SELECT Material.* FROM Material where (((Material.AID) = " & Aid & " ) And ((Material.MID) = " & matid & ")) ORDER BY Material.BegSta"
        ElseIf matid = 0 And matcategory <> "" Then
            ' Single quotes in the category are doubled so that a name containing an apostrophe
            ' stays inside the SQL literal.
            StrX = "SELECT Material.* FROM MatDesc INNER JOIN Material ON MatDesc.MatKey = Material.MatKey where (((matDesc.matcategory) = '" & Replace(matcategory, "'", "''") & "') And ((Material.AID) = " & Aid & "))ORDER BY Material.BegSta"
        End If

        ' A keyset cursor with optimistic locking lets the loop assign fields and write each row
        ' back with Update.
        rstmat.Open(StrX, DBtrans, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        Dim BSta As Double, ESta As Double
        Dim pslopesta As Double
        Dim X As Double, Y As Double, Z As Double, lat As Double, lng As Double

        Dim fldCode As String
        Dim i As Integer
        Dim tmpptpt As Bsd_Point = New Bsd_Point

        Dim xe As Double, ye As Double, ze As Double
        Dim Esslopesta As Double
        Dim beglllat As Double, beglllng As Double

        With rstmat
            Do While Not .EOF
                BSta = rstmat.Fields("begsta").Value
                ESta = rstmat.Fields("endsta").Value

                Dim matkey As Integer = rstmat.Fields("matkey").Value
                ' The material description becomes the Desc of every point written for this
                ' record.
                fldCode = readMatdesc(matkey)


                ' The horizontal begin station is turned into a plan point in ptCalcX and ptCalcY,
                ' which is snapped onto the temporary polyline. getPIindex gives the vertex index,
                ' calcsta converts the point to a slope station in ptSlopeSta, and calc_ptFromSSta
                ' returns X, Y and Z at that slope station.
                calc_ptFromHSta(BSta, 10)
                X = ptCalcX : Y = ptCalcY : Z = 0
                Dim pt00 As Point3d = New Point3d(ptCalcX, ptCalcY, 0)
                Dim rtpt As Point3d = acPly.GetClosestPointTo(pt00, False)
                acPly.GetDistAtPoint(rtpt)
                i = getPIindex(acLwPoly, rtpt)
                i = calcsta(X, Y, Z, i, False)
                pslopesta = ptSlopeSta
                calc_ptFromSSta(pslopesta, 10)
                X = ptCalcX : Y = ptCalcY : Z = ptCalcZ
                ' calc_LL takes the plan X and Y and returns a Bsd_Point whose latitude and
                ' longitude are kept for the record.
                tmpptpt = calc_LL(X, Y, lat, lng)
                lat = tmpptpt.latitude
                lng = tmpptpt.Longitude
                ' A zero Z is replaced by Elevation (default -40000) before the begin point is
                ' written.
                If Z = 0 Then Z = Elevation

                ' Each record adds a point at its begin station only; the end station gets a point
                ' once, after the loop.
                WriteMat2Point(X, Y, Z, tmpptpt.latitude, tmpptpt.Longitude, fldCode, BSta, pslopesta)

                ' The end station goes through the same steps as the begin station; despite their
                ' names, beglllat and beglllng end up holding the end latitude and longitude.
                Call calc_ptFromHSta(ESta, 10)
                xe = ptCalcX : ye = ptCalcY : ze = 0
                pt00 = New Point3d(ptCalcX, ptCalcY, 0)
                rtpt = acPly.GetClosestPointTo(pt00, False)
                acPly.GetDistAtPoint(rtpt)
                i = getPIindex(acLwPoly, rtpt)
                i = calcsta(xe, ye, ze, i, False)
                Esslopesta = ptSlopeSta

                calc_ptFromSSta(Esslopesta, 10)
                xe = ptCalcX : ye = ptCalcY : ze = ptCalcZ
                tmpptpt = calc_LL(xe, ye, beglllat, beglllng)
                beglllat = tmpptpt.latitude
                beglllng = tmpptpt.Longitude

                ' x, y, z, lat, long and the beg fields all take begin-station values, while the
                ' end fields receive only the end lat/long and slope station.
                .Fields("x").Value = X
                .Fields("y").Value = Y
                If Z = 0 Then Z = Elevation
                .Fields("z").Value = Z
                .Fields("lat").Value = lat
                .Fields("long").Value = lng
                .Fields("beglat").Value = lat
                .Fields("beglng").Value = lng
                .Fields("endlat").Value = beglllat
                .Fields("endlng").Value = beglllng
                .Fields("begslopesta").Value = pslopesta
                .Fields("endslopesta").Value = Esslopesta
                .Update()

                .MoveNext()
                rcnt += 1
                If .EOF Then
                    Exit Do
                End If
            Loop

            ' After the loop one extra point is written for the end of the last record, using that
            ' record's description. For example, segments 0-100, 100-250 and 250-400 yield points
            ' at 0, 100, 250 and 400. No point is added when no record was read.
            If rcnt > 0 Then
                If ze = 0 Then ze = Elevation
                WriteMat2Point(xe, ye, ze, beglllat, beglllng, fldCode, ESta, Esslopesta)
            End If


        End With

        ' The transaction is committed and disposed before the temporary polyline is deleted
        ' through COM.
        tr.Commit()
        tr.Dispose()
        acLwPoly.Delete()

        rstmat.Close()
        ' State 1 is the open state, so the connection is closed only when it is open.
        If DBtrans.State = 1 Then DBtrans.Close()
        rstmat = Nothing

        Return (rcnt)
' After the message, Resume Next lets each cleanup call run even if its object was never created.
' The count of rows already updated is returned.
L0:
        MsgBox("Error updating the material locations!" & vbLf & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        On Error Resume Next
        tr.Dispose()
        acLwPoly.Delete()
        rstmat.Close()
        DBtrans.Close()
        Return (rcnt)

    End Function

    ''' <summary>
    ''' Returns 1 once the delete statement has run, or 0 if opening the connection or executing
    ''' fails.
    ''' </summary>
    Public Function DeleteMatSegment(ByRef matid As Integer) As Integer

        '' *****************************************************************************************************
        '' THIS ROUTINE DELETE MATSEG IN DB
        '' *****************************************************************************************************

        On Error GoTo L0

        Dim strsql As String

        ' "delete *" is Access syntax; for SQL Server the asterisk is replaced by a space, leaving
        ' a plain "delete from".
        strsql = "delete * from [Material] WHERE [MID] = " & matid

        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            strsql = strsql.Replace("*", " ")
        End If

        ' Uses the shared globalDbs connection, which is opened only when closed and is left open
        ' afterwards.
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        globalDbs.Execute(strsql)

        Return (1)
L0:
        On Error Resume Next

        Return (0)

    End Function
    ''' <summary>
    ''' Appends one Point row on the current alignment (alignID), coded EVNTFEAT with type 5 and
    ''' offset zero, and stores Sta as both Station and Eqstation. Because errors resume next, any
    ''' failure is skipped silently and the function still returns 1.
    ''' </summary>
    Public Function WriteMat2Point(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef lat As Double,
                                  ByRef lng As Double, ByRef Desc As String, ByRef Sta As Double, ByRef SSta As Double) As Integer

        Dim rst As New Recordset
        Dim DBTable As New Connection

        On Error Resume Next

        If DBTable.State = 0 Then DBTable.Open(DwgDB)
        ' "top 1" limits what is read; the recordset serves only as an updatable cursor for
        ' AddNew.
        rst.Open("select top 1 * from [Point]", DBTable, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rst
            .AddNew()
            .Fields("AID").Value = alignID
            .Fields("x").Value = X
            .Fields("y").Value = Y
            .Fields("z").Value = Z
            .Fields("lat").Value = lat
            .Fields("long").Value = lng
            .Fields("Desc").Value = Desc
            .Fields("code").Value = "EVNTFEAT"
            .Fields("type").Value = 5
            .Fields("Event_ID").Value = 0
            .Fields("Station").Value = Sta
            .Fields("Eqstation").Value = Sta
            .Fields("SlopeStation").Value = SSta
            .Fields("Stadisplay").Value = 1
            .Fields("Offset").Value = 0       '' RESET HERE, FEATURES RESIDES ON THE PLine
            .Update()
        End With

        rst.Close()
        rst = Nothing

        If DBTable.State = 1 Then DBTable.Close()
        DBTable = Nothing

        Return (1)

    End Function

    ''' <summary>
    ''' Finds entities carrying XData registered under appnm, erases each one that returns data, and
    ''' returns how many were erased.
    ''' </summary>
    Public Function Delete2DMatReps(ByRef appnm As String) As Integer

        '' *****************************************************************************************************
        '' THIS ROUTINE DELETE 2D REPS

        Dim cnt As Integer = 0

        Dim ss1, ent1

        Dim data, value

        Dim ftyp(0) As Short, fdata(0) As Object

        '*****************************************************

        ss1 = ThisDrawing.SelectionSets.Add("SS1")
        '' icad part of app name in XDATA
        ftyp(0) = 1001 : fdata(0) = appnm

        ' Group code 1001 with appnm filters the whole-drawing selection to entities with XData
        ' under that application name.
        ss1.Select(AcSelect.acSelectionSetAll, , , ftyp, fdata)

        For Each ent1 In ss1
            ent1.GetXData(appnm, data, value)
            ' VarType is zero (empty) when GetXData assigned nothing, so only entities that
            ' returned data are erased.
            If VarType(data) Then
                ent1.Erase()
                cnt += 1
            End If
        Next ent1

        ' The named set is deleted so that "SS1" can be added again on the next call.
        ThisDrawing.SelectionSets.Item("SS1").Delete()

        Return (cnt)

    End Function
    ''' <summary>
    ''' Returns 0 on success and 1 when an exception occurs in drawing. withText = 1 adds labels, SF
    ''' scales the label height and gap, perp turns labels perpendicular to the alignment, and
    ''' Eqstation shifts label values by station equations.
    ''' </summary>
    Public Function StationAlignMajor(ByRef withText As Integer, ByRef SF As Double, ByRef grpid As Integer,
                               Optional ByRef perp As Boolean = False, Optional ByRef Eqstation As Boolean = False) As Integer

        '' *****************************************************************************************************
        '' Called from  SSTA.FRM 
        ''               CMD=STAALIGN defined in acmnu.MNU                                          
        ''               
        '' THIS routine STATIONS the aligmnent routines and checks for Dimstyle 
        '' The routine obtained coordinates by calling the main PSTA SUB based of the PLINE ALIGNMENT
        '' 
        '' *****************************************************************************************************

        Dim result As Integer
        Dim opt1 As Boolean, opt2 As Boolean

        Dim cList As EquationList = New EquationList()

        Dim eqList As List(Of EquationList) = New List(Of EquationList)()

        Try
            ' ThisDrawing is bound to the active document; without one, a message is shown and the
            ' routine returns.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            GoTo endZ
        End Try

        Try
            ' Equations are loaded up to the alignment's end station only when labels must show
            ' equated stations.
            If Eqstation Then cList.GetEquationList(eqList, AlignBegSta + AlignHlength)

            Dim si As String, sh As Double, sw As Double
            Dim taf As Boolean, lr As Object, tlayer As String

            Dim tl As Object

            Dim tn As String, tf As String, th As Double, tw As Double, tos As Double, tms As Double

            ' Stored settings supply the tick layer, tick height, spacing (default 100), label gap
            ' and the horizontal-versus-slope choice.
            si = US.GetSettings("AlignmentDB", "StationAlign", "MajorTicLayer", "MAJORTIC", "<DEFAULT>", "<NA>")
            sh = US.GetSettings("AlignmentDB", "StationAlign", "MajorTicHt", "0.06", "<DEFAULT>", "<NA>")
            sw = US.GetSettings("AlignmentDB", "StationAlign", "MajorTicSpacing", "100.0", "<DEFAULT>", "<NA>")
            tms = US.GetSettings("AlignmentDB", "StationAlign", "Gap", "0.0", "<DEFAULT>", "<NA>")
            taf = US.GetSettings("AlignmentDB", "StationAlign", "Horizontal", True, "<DEFAULT>", "<NA>")

            '' fix
            '' should have called get text style here 8.23.2016

            Dim newTextstyle As BSD_TextStyle
            Dim stylenum As Integer

            stylenum = US.GetSettings("AlignmentDB", "StationAlign", "MajorTextStyle", -1, "<DEFAULT>", "<NA>")

            ' The text style record gives the name, layer, height, font, width and oblique angle
            ' used for labels.
            newTextstyle = GetTextStyle(stylenum)

            tn = newTextstyle.Name
            tlayer = newTextstyle.Layer
            th = newTextstyle.Height
            tf = newTextstyle.Font
            tw = newTextstyle.Width
            tos = newTextstyle.Offset

            Dim texts1 As AcadTextStyle
            ' Adding a text style by name gives the drawing a style with that name, whose font
            ' file is set below.
            texts1 = ThisDrawing.TextStyles.Add(Trim(tn))
            ' A font with no extension is treated as a shape font (.shx). A bare TrueType name
            ' such as "arial.ttf" is prefixed with the Windows Fonts folder taken from windir.
            If InStr(1, tf, ".", CompareMethod.Text) = 0 Then
                tf = tf & ".shx"
            End If
            tf = StrConv(tf, vbLowerCase)
            If tf.EndsWith(".ttf") Then
                If Not tf.Contains("\") Then tf = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & tf
            End If

            Try
                texts1.fontFile = tf
                ThisDrawing.ActiveTextStyle = texts1
            Catch ex As System.Runtime.InteropServices.COMException
                MsgBox(ex.Message & "! Please check Font of Text Style '" & tn & "'",
                       MsgBoxStyle.Information, "Station Alignment Major")
                GoTo endz
            End Try

            ThisDrawing.ActiveTextStyle = texts1

            lr = US.GetSettings("AlignmentDB", "StationAlign", "LeftToRight", True, "<DEFAULT>", "<NA>")

            If IsDBNull(lr) Then lr = True
            If IsDBNull(opt1) Then opt1 = True
            If IsDBNull(opt2) Then opt2 = True
            If IsDBNull(taf) Then taf = True

            '' SET UP ATTRIBUTES
            Dim intgocod(2) As Short   'SETS UP THE GROUP CODE ARRAY
            ' Every tick and label gets the same XData: the application name under code 1001, then
            ' the database path and alignment ID as strings.
            Dim xdat1(2)         'SETS UP THE XDATA CODE ARRAY
            intgocod(0) = 1001 : xdat1(0) = "ALIGNDB_STA022202"
            intgocod(1) = 1000 : xdat1(1) = DwgDB
            intgocod(2) = 1000 : xdat1(2) = alignID
            Dim fmtsta As String

            ' staprec sets the number of decimals; with staprec 1, station 1234.5 formats as
            ' "12+34.5".
            If staprec = 1 Then
                fmtsta = "##0+00.0"
            ElseIf staprec = 2 Then
                fmtsta = "##0+00.00"
            ElseIf staprec = 3 Then
                fmtsta = "##0+00.000"
            ElseIf staprec = 4 Then
                fmtsta = "##0+00.0000"
            ElseIf staprec = 5 Then
                fmtsta = "##0+00.00000"
            Else
                fmtsta = "##0+00"
            End If

            ' For ProjUnits 1 or 4 the plus sign groups thousands instead, so 12345.6 with staprec
            ' 1 formats as "12+345.6".
            If ProjUnits = 1 Or ProjUnits = 4 Then     '' METER
                If staprec = 1 Then
                    fmtsta = "##0+000.0"
                ElseIf staprec = 2 Then
                    fmtsta = "##0+000.00"
                ElseIf staprec = 3 Then
                    fmtsta = "##0+000.000"
                ElseIf staprec = 4 Then
                    fmtsta = "##0+000.0000"
                ElseIf staprec = 5 Then
                    fmtsta = "##0+000.00000"
                Else
                    fmtsta = "##0+000"
                End If
            End If


            Dim sbegX0 As Double, sendX0 As Double

            ' taf selects horizontal stations (alignSTAs) or slope stations (alignSSTAs), taking
            ' the range from the first and last entries.
            If taf Then
                sbegX0 = alignSTAs(LBound(alignSTAs))
                sendX0 = alignSTAs(UBound(alignSTAs))
            Else
                sbegX0 = alignSSTAs(LBound(alignSSTAs))
                sendX0 = alignSSTAs(UBound(alignSSTAs))
            End If

            Dim tmpcusfmt As String = ""
            ' Number of ticks is the count of multiples of sw after the begin station up to the
            ' end station, and the first
            ' tick is rounded up to the next multiple of sw. With begin 1234, end 1750 and sw 100,
            ' ot is 5 and dif0 is (1 - (12.34 - 12)) * 100 = 66, so ticks fall at 1300 through
            ' 1700. A begin on an exact multiple, such as 1200, gives dif0 = sw, so the first tick
            ' is 1300 and none is drawn at the begin station.
            Dim dif0 As Double = (1 - (((sbegX0 / sw) - Fix(sbegX0 / sw)))) * sw
            Dim sta0 As Double = sbegX0 + dif0
            Dim ot As Integer = CInt(Math.Floor((sendX0 - sta0) / sw)) + 1
            Dim intc As Integer, pxa As Integer

            ' Adding a layer that already exists returns it, so both layers are ensured before
            ' drawing.
            Dim layxx As AcadLayer = ThisDrawing.Layers.Add(si)
            Dim laytext As AcadLayer = ThisDrawing.Layers.Add(tlayer)
            Dim ln As AcadLine
            Dim coordP(2) As Double

            For intc = 1 To ot
                Dim center As Object, m As AcadText
                Dim RR As Object, cpan As Double
                Dim newpt As Object

                If taf Then
                    ' The tick point comes from the horizontal or slope station calculator,
                    ' matching the station type chosen above.
                    pxa = calc_ptFromHSta(sta0, 10)
                Else
                    pxa = calc_ptFromSSta(sta0, 1)
                End If

                coordP(0) = ptCalcX : coordP(1) = ptCalcY : coordP(2) = 0
                ' cpan is the direction perpendicular to the alignment; lr picks which side of the
                ' alignment it points to.
                If lr = True Then
                    cpan = ptCalcAng + BSD_Cmath.D2R(90)
                Else
                    cpan = ptCalcAng - BSD_Cmath.D2R(90)
                End If

                ' The tick runs sh/2 to each side of the alignment point along cpan, for a total
                ' length of sh; unlike the label, sh is not scaled by SF.
                center = BSD_Acad_Utilities.PolarPoint(coordP, cpan, sh * 0.5)
                RR = BSD_Acad_Utilities.PolarPoint(coordP, cpan, -sh * 0.5)

                ln = ThisDrawing.ModelSpace.AddLine(center, RR)
                ln.SetXData(intgocod, xdat1)
                ln.Layer = si
                ln.Update()

                If withText = 1 Then

                    tmpcusfmt = "Error Creating Text for Stationing Alignment!"

                    Dim sta1 As String

                    If Eqstation = False Then
                        sta1 = Format(sta0, fmtsta)
                    Else
                        ' With equations, the label shows the station plus the equation bump at
                        ' that point, while the tick stays at the unadjusted station.
                        sta1 = Format(sta0 + cList.GetCurrentBump(sta0, eqList), fmtsta)
                    End If

                    ' The label sits tms*SF from the alignment along cpan, and center alignment
                    ' with TextAlignmentPoint centers the text on that point.
                    newpt = BSD_Acad_Utilities.PolarPoint(coordP, cpan, tms * SF)
                    m = ThisDrawing.ModelSpace.AddText(sta1, newpt, th * SF)
                    m.ObliqueAngle = BSD_Cmath.D2R(newTextstyle.Oblique)
                    m.SetXData(intgocod, xdat1)

                    m.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                    m.TextAlignmentPoint = newpt

                    '' FIX 01.27.2016
                    If lr = False Then
                        If perp = False Then
                            ' When labels go to the other side and are not perpendicular, they are
                            ' turned 180 degrees from the alignment direction.
                            m.Rotation = ptCalcAng + BSD_Cmath.D2R(180)
                        Else
                            m.Rotation = cpan
                        End If
                    Else
                        If perp = False Then
                            m.Rotation = ptCalcAng
                        Else
                            m.Rotation = cpan
                        End If
                    End If

                    m.ScaleFactor = tw
                    m.Layer = Trim(tlayer)
                    m.Update()

                End If

                ' Ticks advance by exactly one spacing, so with a spacing of 100 they fall on
                ' 1300, 1400 and so on.
                sta0 = sta0 + sw

                ln = Nothing

            Next intc

            result = 0

        Catch ex As Exception
            ' Any exception while drawing shows a message and makes the routine return 1.
            MsgBox("Error in Stationing Alignment!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            result = 1
            GoTo Startz
        End Try

Startz:
endz:
        Return result

    End Function

End Class
