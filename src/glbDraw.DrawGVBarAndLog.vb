' Draws user-defined graph bands into the paper space of the active drawing, using sheet profile
' data held in shared class state. DrawGVBar walks shtProfPts and adds one vertical bar polyline
' per point, with optional step bars and a value label, and tags each one with xdata and a
' hyperlink. DrawGVLog has ConvertShtProfile3PtGV fill plinepts, rescales each vertex height on a
' log-of-log scale, then draws and moves a single polyline. Both read settings from fixed rows of
' column 0 of GVLst and set ThisDrawing from the active document before drawing.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw


    ''' <summary>
    ''' Returns "OK" once drawing finishes; i tags the xdata and picks the shtStas column used to
    ''' end the last step bar.
    ''' </summary>
    Public Function DrawGVBar(ByVal lyr As String, ByVal stSta As Double, ByVal i As Long, ByVal GVLst As Object, ByVal Datm As Double,
                                    Optional bandht As Double = 0, Optional Y As Double = 0, Optional maxdatm As Boolean = False, Optional stepgraph As Boolean = False,
                                    Optional stepcolor As ACAD_COLOR = ACAD_COLOR.acByLayer, Optional titletext As String = "", Optional SmoothVal As Boolean = False) As String


        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()

        Dim pt1(2), pt2(2), dpt3(2) As Double, txtPt As Object
        Dim b_layer As Object, pline As AcadPolyline, PT3(2) As Double, pt1a(2) As Double
        Dim scl As String, startsta As Double, valtxtlyr As String, vScale As String
        Dim vtext As AcadText, txtSta As Double, titlebox As String
        Dim Direction As Boolean

        ' Define the Xdata that we want to attach to our line entity.
        ' Attach Xdata to line entity. 
        Dim xDataTypes(0 To 3) As Short
        Dim xdataValues(0 To 3) As Object

        ' Group code 1001 holds the registered application name and each 1000 holds a string, so
        ' every entity drawn below carries DwgDB, alignID and i.
        xDataTypes(0) = 1001 : xdataValues(0) = "AD_SHT032404USERBAND"
        xDataTypes(1) = 1000 : xdataValues(1) = DwgDB
        xDataTypes(2) = 1000 : xdataValues(2) = alignID
        xDataTypes(3) = 1000 : xdataValues(3) = i

        scl = GVLst(14, 0)
        vScale = GroupScale
        ' A datum of -10000 is replaced by zero before any height is computed.
        If Datm = -10000 Then Datm = 0

        valtxtlyr = GVLst(18, 0)

        Direction = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)

        Dim TxtHt As Double = GVLst(13, 0)
        Dim Xscl As Double = GVLst(21, 0)
        Dim vtxtAng As Double = GVLst(22, 0)
        Dim XstretchScale As Double
        ' scl is a string that is converted for the comparison; GroupScale 50 and scl "10" give a
        ' vertical stretch of 5, and a zero result falls back to 1.
        If scl > 0 Then
            XstretchScale = GroupScale / scl
        End If

        If XstretchScale <= 0 Then XstretchScale = 1
        b_layer = ThisDrawing.Layers.Add(Trim(lyr))
        ThisDrawing.Layers.Add(Trim(valtxtlyr) & "_Value")

        If stepgraph = True Then
            ThisDrawing.Layers.Add(Trim(lyr) & "_Step")
        End If

        Dim ptcnt As Long = UBound(shtProfPts, 2)

        ' The x term is always zero, so pt1(0) becomes minus stSta, and the baseline sits at Y in
        ' drawing units.
        pt1a(0) = shtProfPts(0, 0) - shtProfPts(0, 0)
        pt1a(1) = Y * GroupScale
        pt1a(2) = 0
        pt1(0) = pt1a(0) - stSta
        ' The minimum elevation is rounded down to hundreds or tens depending on scale and
        ' ProjUnits; with glbShtMinEl 1234.2, first elevation 1250 and scale 10, startsta is 1250
        ' - 1230 = 20.
        If scl >= 60 Then
            startsta = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.01)) * 100
        ElseIf scl > 5 And scl < 60 Then
            startsta = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.1)) * 10
        Else
            startsta = shtProfPts(1, 0) - glbShtMinEl
        End If

        If ProjUnits = 1 Or ProjUnits = 4 Then
            If scl >= 1000 Then
                startsta = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.01)) * 100
            Else
                startsta = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.1)) * 10
            End If
        End If

        Dim hnum As Double, hdenom As Integer
        Dim tht As Double

        tht = bandht * GroupScale

        ' bandht 2, GroupScale 50 and stretch 5 give tht 100 and ht 20.
        Dim ht As Integer = Round(Fix(tht / XstretchScale) * 0.1) * 10

        hdenom = (ht - startsta)
        ' ht2 is the base elevation subtracted from every bar, capped at the minimum rounded down
        ' to tens; with hdenom 0 and minimum 1234.2 it is 1230, so elevation 1250 draws a bar 100
        ' units tall at stretch 5.
        Dim ht2 As Double = Round((Round(glbShtMinEl) - hdenom * 0.5) * 0.1) * 10
        If ht2 > glbShtMinEl Then
            ht2 = Floor(glbShtMinEl * 0.1) * 10
        End If
        hnum = Fix(tht / (Xscl * XstretchScale))
        hnum = tht / (Xscl * XstretchScale)

        ' When Direction is False, bars are mirrored from the right edge of the profile window and
        ' later stations run leftward.
        If Direction = False Then
            pt2(0) = shtProfWidth + shtProfStPt(0) - pt1(0)
        Else
            pt2(0) = shtProfStPt(0) + pt1(0)
        End If


        pt2(2) = 0
        ReDim dpt3(5)
        Dim boxClr As Boolean
        Dim lblClr As Boolean

        If ptcnt > 0 Then
            txtSta = shtProfPts(0, 0)
            Dim cnt As Long
            For cnt = 0 To ptcnt
                If Datm > -9999 Then
                    pt2(1) = shtProfStPt(1) + (shtProfPts(1, cnt) - ht2 - Datm) * XstretchScale
                Else
                    pt2(1) = shtProfStPt(1) + (shtProfPts(1, cnt) - ht2) * XstretchScale
                End If

                If Direction = True Then
                    dpt3(0) = pt2(0) + shtProfPts(0, cnt)
                Else
                    If cnt = 0 Then
                        dpt3(0) = pt2(0)
                    Else
                        dpt3(0) = pt2(0) - (shtProfPts(0, cnt) - shtProfPts(0, 0))
                    End If

                End If

                ' If the bar top passes the band height, it is raised by another tht and the bar
                ' is coloured red.
                If maxdatm = True Then
                    If pt2(1) > tht Then
                        dpt3(1) = pt2(1) + tht
                        boxClr = True
                    Else
                        dpt3(1) = pt2(1)
                        boxClr = False
                    End If
                Else
                    dpt3(1) = pt2(1)
                    boxClr = False
                End If
                dpt3(2) = 0
                ' The second vertex drops straight down to the baseline, so each bar is a
                ' two-point vertical polyline whose thickness comes from its width.
                dpt3(3) = dpt3(0)
                dpt3(4) = pt1a(1)
                dpt3(5) = 0
                pline = ThisDrawing.PaperSpace.AddPolyline(dpt3)
                pline.Layer = Trim(lyr)
                pline.Update()

                Dim hyplinks As AcadHyperlinks = pline.Hyperlinks
                ' The elevation is stored as the hyperlink address and named location, and after
                ' the title in its description.
                Dim hypxt As AcadHyperlink = hyplinks.Add(shtProfPts(1, cnt))
                hypxt.URL = shtProfPts(1, cnt)
                hypxt.URLDescription = (titletext) & " " & shtProfPts(1, cnt)
                hypxt.URLNamedLocation = shtProfPts(1, cnt)


                pline.SetXData(xDataTypes, xdataValues)
                pline.SetWidth(0, GVLst(10, 0) * CDbl(vScale), GVLst(10, 0) * CDbl(vScale))
                If boxClr = True Then
                    pline.color = ACAD_COLOR.acRed
                End If
                pline.Update()
                pline = Nothing
                hyplinks = Nothing
                hypxt = Nothing

                If cnt <= ptcnt And stepgraph = True Then
                    Dim pline2 As AcadPolyline
                    Dim ptdim2(5) As Double

                    ptdim2(2) = 0 : ptdim2(5) = 0
                    ' The step bar runs horizontally from half a bar width past this bar to half a
                    ' width before the next station, or to shtStas for the last point. Its width
                    ' is proportional to elevation minus datum, and its centre is lowered by half
                    ' that width.
                    ptdim2(0) = dpt3(0) + (GVLst(10, 0) * CDbl(vScale)) / 2
                    ptdim2(1) = dpt3(1) - ((tht / hnum) / Xscl * (shtProfPts(1, cnt) - (Datm))) / 2
                    ptdim2(3) = (pt2(0) + shtProfPts(0, cnt + 1)) - ((GVLst(10, 0) * CDbl(vScale)) / 2)
                    If ptcnt = cnt Then
                        ptdim2(3) = (pt2(0) + shtStas(1, i)) - ((GVLst(10, 0) * CDbl(vScale)) / 2)
                    End If
                    ptdim2(4) = ptdim2(1)
                    pline2 = ThisDrawing.PaperSpace.AddPolyline(ptdim2)
                    pline2.SetWidth(0, (tht / hnum) / Xscl * (shtProfPts(1, cnt) - (Datm)),
                                    (tht / hnum) / Xscl * (shtProfPts(1, cnt) - (Datm)))
                    pline2.Layer = Trim(lyr) & "_Step"
                    pline2.SetXData(xDataTypes, xdataValues)
                    pline2 = Nothing
                End If

                ' The label shows the first point's elevation to two decimals, offset by fractions
                ' of the GVLst row 19 value.
                If cnt = 0 Or lblClr = True Then


                    vtext = Nothing

                    titlebox = Format(shtProfPts(1, 0), "####.00")
                    PT3(0) = dpt3(0) + GVLst(19, 0) * GroupScale / 4
                    PT3(1) = dpt3(1) + GVLst(19, 0) * GroupScale / 3

                    PT3(2) = 0

                    vtext = ThisDrawing.PaperSpace.AddText(titlebox, PT3, TxtHt * CDbl(vScale))
                    ' If the "_Value" layer cannot be assigned, the label uses the plain value
                    ' text layer, which is added first.
                    On Error Resume Next
                    vtext.Layer = Trim(valtxtlyr) & "_Value"
                    If Err.Number Then
                        ThisDrawing.Layers.Add(Trim(valtxtlyr))
                        vtext.Layer = Trim(valtxtlyr)
                    End If

                    vtext.SetXData(xDataTypes, xdataValues)

                End If

            Next

        End If
        If Direction = False Then
            txtPt = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth)
        Else
            txtPt = BSD_Acad_Utilities.PolarPoint(shtProfStPt, BSD_Cmath.D2R(180), TxtHt * CDbl(vScale) * 0.25)
        End If
        Return "OK"


    End Function
    ''' <summary>
    ''' pt2 gives the placement and, in its third element, a log-space offset; writing pt2(1)
    ''' changes the caller's array because arrays are reference types.
    ''' </summary>
    Public Sub DrawGVLog(ByVal lyr As String, ByVal stSta As Double, ByVal i As Long, ByVal GVLst As Object, ByVal pt2 As Object, ByVal bandht As Double,
                        Optional SmoothVal As Boolean = False)

        ' With no active document, the user is told and nothing is drawn.
        Try
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbOKOnly + MsgBoxStyle.Information, "Information")
            Exit Sub
        End Try

        Dim pt1(2) As Double, cxt_layer As Object, pline As AcadPolyline
        Dim i2, ptCnt As Long, scl As String
        Dim valtxtlyr As String, vScale As String, Direction As Boolean
        Dim TxtHt As Double, vtxtAng As Double, lblang As Double, xScale As Double, barhht As Double
        ' Define the Xdata that we want to attach to our line entity.
        ' Attach Xdata to line entity. 
        Dim xDataTypes(0 To 3) As Short
        Dim xdataValues(0 To 3) As Object

        xDataTypes(0) = 1001 : xdataValues(0) = "AD_SHT032404USERBAND"
        xDataTypes(1) = 1000 : xdataValues(1) = DwgDB
        xDataTypes(2) = 1000 : xdataValues(2) = alignID
        xDataTypes(3) = 1000 : xdataValues(3) = i

        scl = GVLst(14, 0)
        vScale = GroupScale
        xScale = GroupScale
        valtxtlyr = GVLst(18, 0)

        Direction = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)
        TxtHt = GVLst(13, 0)
        ' Minimum 100 and maximum 1e10 give exponents 0 and 1, so one unit of log-log height spans
        ' bandht times GroupScale.
        Dim minExp As Integer = Int(Log(Log(shtMinEl, 10), 10))
        Dim maxExp As Integer = Int(Log(Log(shtMaxEl, 10), 10) + 0.99999)
        barhht = Round(bandht / (maxExp - minExp) * xScale, 2)
        vtxtAng = GVLst(22, 0)
        lblang = 1
        cxt_layer = ThisDrawing.Layers.Add(Trim(lyr))
        cxt_layer = Nothing
        cxt_layer = ThisDrawing.Layers.Add(Trim(valtxtlyr))

        ptCnt = ConvertShtProfile3PtGV(0)
        ' plinepts holds x, y, z triples, so an upper bound of 1 or less means there is not one
        ' whole vertex.
        If UBound(plinepts) <= 1 Then
            MsgBox("Not enough Data for Graph View Build!", vbCritical, "The Alignment Database")
        Else
            For i2 = 0 To UBound(plinepts) Step 3
                ' Only each y is transformed, and it must exceed 1 for the double logarithm to be
                ' finite.
                plinepts((i2) + 1) = (Log(Log((plinepts(i2 + 1)), 10), 10) - pt2(2)) * barhht

            Next i2

            pline = ThisDrawing.PaperSpace.AddPolyline(plinepts)
            pline.Layer = Trim(lyr)
            pt1(0) = plinepts(0)
            pt1(1) = plinepts(1)
            pt1(2) = 0
            ' Moving the first vertex to pt2 aligns x to pt2(0), shifts y by the caller's original
            ' pt2(1) and shifts z by pt2(2).
            pt2(1) = pt2(1) + pt1(1)
            pline.Move(pt1, pt2)
            pline.SetXData(xDataTypes, xdataValues)
            pline = Nothing
        End If

    End Sub
End Class
