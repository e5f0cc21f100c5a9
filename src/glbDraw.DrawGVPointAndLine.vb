Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Globals

Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32
Imports System.Runtime
Partial Public Class glbDraw

    Public Function DrawGVPT(ByVal lyr As String, ByVal stSta As Double, ByVal i As Long, ByVal GVLst As Object, ByVal BandY As Double, ByVal bandht As Double, Optional ByVal SmoothVal As Boolean = False) As String
        '--------------------------------------------------------------------------
        ' Description:  Routine to draw the points of a graph view as circles
        '               on the sheet band.
        '
        ' Parameters: lyr - layer name used for the graph view points
        '             GVLst - values needed to produce the graph view points
        '--------------------------------------------------------------------------
        ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)
        Dim ssPoint As Autodesk.AutoCAD.Interop.Common.AcadPoint
        Dim ssCircle, ssCircle2 As Autodesk.AutoCAD.Interop.Common.AcadCircle

        Dim ss As Object
        Dim ipt1 As Long

        Dim p1(2), p2(2), p3(2) As Double

        Dim GlbTrue As Double, GlbEast As Double
        Dim Col1 As Object

        Dim j As Long

        Dim sfdir As Boolean
        Dim node As Autodesk.AutoCAD.Interop.Common.AcadHyperlinks
        Dim entx As Autodesk.AutoCAD.Interop.Common.AcadHyperlink
        Dim sfx As String

        Dim TextSize As Double

        Dim pt_X_off As Double

        Dim VertOff As Double, TxtAngle As Double, VerticalGridIncrmnt As String

        Dim TxtAlignFlag As Boolean

        ' Example: GroupScale 20 and bandht 6 give 10. The call below then receives 12/bandht = 2.
        VertOff = GroupScale * (CDbl(bandht) / 12)

        ' Group code 1001 names the application and 1000 codes hold strings. Every entity drawn
        ' here carries this tag.
        XDataType = New Short() {1001, 1000, 1000, 1000} 'sets up Xrecord array
        XDataValue = New Object() {"AD_SHT032404USERBAND", DwgDB, alignID, i} 'sets the Xrecord Values

        sfdir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        TxtAngle = GVLst(13, 0)
        TextSize = 1.0#
        pt_X_off = GVLst(22, 0)
        VerticalGridIncrmnt = GVLst(14, 0)
        TxtAlignFlag = CBool(GVLst(27, 0))

        ipt1 = ConvertShtProfile3PtGV(1 / (VertOff / GroupScale))
        Col1 = ThisDrawing.Layers.Add(Trim(lyr))

        ' Fewer than three elements means not even one X,Y,Z triple. The function returns "0" with
        ' nothing drawn, though the layer already exists.
        If UBound(plinepts) <= 1 Then
            Dim cstatus As New frmStatus
            cstatus.Text = GVLst(1, 0) & " Not enough Data for Graph View Build!"
            cstatus.Show()
            glbu1.Write_Error_Log(GVLst(1, 0) & " Not enough Data for Graph View Build!", 0.0, 0.0)
            Return "0"
        End If
        Dim j3 = UBound(shtProfPts, 2)
        j = 0
        p1(0) = plinepts(0)  ' X1,Y1,Z1 placed along the Datum elevation line (Blue line)
        p1(1) = plinepts(1)
        p1(2) = 0

        GlbTrue = p1(0) - stSta  'distance of the first point from profile startpoint

        ' Rounds the minimum elevation down to a grid line. Example: 1234.5 gives 1200 by hundreds
        ' or 1230 by tens. Int floors, so -15 gives -20.
        If CDbl(VerticalGridIncrmnt) >= 60 Then 'set up for miles instead of feet and inches
            GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.01)) * 100)
        Else 'set up for feet and inches
            GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.1)) * 10)
        End If

        ' For ProjUnits 1 or 4 the hundreds threshold is 1000 rather than 60, and this overrides
        ' the result above.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If CDbl(VerticalGridIncrmnt) >= 1000 Then 'set up for miles instead of feet and inches
                GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.01)) * 100)
            Else 'set up for feet and inches
                GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.1)) * 10)
            End If
        End If
        ' When sfdir is False, stations run right to left, so X is measured back from the right
        ' end of the band. p3 takes the X of the last triple.
        If sfdir <> True Then
            p2(0) = shtProfWidth + shtProfStPt(0) - GlbTrue  'end of band stationing position
            p3(0) = (shtProfWidth + shtProfStPt(0)) - (plinepts(UBound(plinepts) - 2) - stSta)
        Else

            p2(0) = shtProfStPt(0) + GlbTrue  'end of band stationing position
            p3(0) = (shtProfStPt(0)) + (plinepts(UBound(plinepts) - 2) - stSta)
        End If

        p2(1) = shtProfStPt(1) + (GlbEast * VertOff)  'end of band stationing position
        ' p3 shares p2's Y, so p2-p3 is horizontal and mirroring flips the graph vertically.
        p3(1) = p2(1)
        p2(2) = 0
        p3(2) = 0

        If sfdir <> True Then 'start to the right

            ss = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth)  'right end of band

        Else

            ss = BSD_Acad_Utilities.PolarPoint(shtProfStPt, D2R(180), TextSize * CDbl(GroupScale) * 0.25)  'left end of band
        End If

        Dim points(2) As Double
        ' plinepts is read in triples, so it must hold at least 3*j3 values.
        For ipt1 = 0 To j3 - 1
            j = ipt1 * 3
            points(0) = plinepts(j)
            points(1) = plinepts(j + 1)
            points(2) = plinepts(j + 2)

            'Draw GV point on the band
            If ipt1 > 0 Then

                ssPoint = ThisDrawing.PaperSpace.AddPoint(points)

                ' GVLst(10) acts as a diameter in plotted units. Example: 0.1 * 20 / 2 gives a
                ' radius of 1.0.
                ssCircle = ThisDrawing.PaperSpace.AddCircle(points,
                                                            ((CDbl(GVLst(10, 0)) * CDbl(GroupScale)) / 2))


                ' Translating by p2-p1 puts the first graph value on the band at p2.
                ssCircle.Move(p1, p2)
                If TxtAlignFlag = True Then
                    ' The mirror is a new entity, so layer, tags and hatch go on the copy and the
                    ' original is deleted.
                    ssCircle2 = ssCircle.Mirror(p2, p3)
                    ssCircle2.Layer = lyr
                    ssCircle2.SetXData(XDataType, XDataValue)
                    hatchobject(ssCircle2, "AD_SHT032404USERBAND", lyr, CStr(plinepts(j + 1)), i)

                    ssCircle.Delete()
                    ssCircle = ssCircle2
                Else
                    ssCircle.Layer = lyr
                    ssCircle.SetXData(XDataType, XDataValue)
                    hatchobject(ssCircle, "AD_SHT032404USERBAND", lyr, CStr(plinepts(j + 1)), i)
                End If


                ' From here to the end of the function, any error skips to the next statement
                ' instead of stopping the loop.
                On Error Resume Next
                node = ssCircle.Hyperlinks
                ' The point's X value becomes the hyperlink text, so hovering the cursor shows it.
                sfx = plinepts(j)
                entx = node.Add(sfx)
                'Call out GV Value at Datum band when using Cursor
                entx.URL = sfx
                entx.URLDescription = sfx
                entx.URLNamedLocation = sfx
                entx = Nothing
                node = Nothing
                ssCircle = Nothing

                ssPoint.Layer = Trim(lyr)
                ssPoint.Move(p1, p2)
                ssPoint.SetXData(XDataType, XDataValue)
                If TxtAlignFlag = True Then
                    ssPoint.Mirror(p2, p3)
                    ssPoint.Delete()
                End If

                ssPoint = Nothing

            End If


        Next
        Return "OK"
    End Function

    Public Sub DrawGVLine(ByVal lyr As String, ByVal stSta As Double, ByVal i As Long, ByVal GVLst As Object, ByVal sf As Double, ByVal BandY As Double, ByVal bandht As Double, ByVal Datm As Double, Optional ByVal SmoothVal As Boolean = False)
        '--------------------------------------------------------------------------
        'This is for drawing Graph Views on Sheets
        '
        ' Description: Routine to draw the line in graph view that moves in vertical band
        '
        ' Parameters: lyr - string  Layer name of the graph view line
        '             GVLst - Array to communicate the values needed to produce the graphview lines
        '--------------------------------------------------------------------------

        Dim plineObj, plineObj2 As Autodesk.AutoCAD.Interop.Common.AcadPolyline
        Dim Col1 As Object, ipt1 As Long
        Dim p1(2), p2(2), p3(2) As Double
        Dim GlbTrue As Double, GlbEast As Double, Gsc As Double
        Dim TextScale As String, GrpScale As String, GVLayer As String, str1 As String

        Dim ss, ssObj As Object

        ' Without an active drawing the user is told and nothing is drawn.
        Try
            ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbOKOnly + vbInformation, "Information")
            Exit Sub
        End Try

        Dim sfdir As Boolean
        Dim TextSize As Double, MText_Scale As Double, pt_X_off As Double
        Dim XDataType(3) As Short
        Dim XDataValue(3) As Object
        Dim GVFindValue As String
        Dim ScaledLinesFlag As Boolean
        Dim vscale As Double

        ScaledLinesFlag = CBool(GVLst(27, 0))

        'sets up Xrecord array and the Xrecord Values
        XDataType(0) = 1001
        XDataValue(0) = "AD_SHT032404USERBAND"
        XDataType(1) = 1000
        XDataValue(1) = DwgDB
        XDataType(2) = 1000
        XDataValue(2) = alignID
        XDataType(3) = 1000
        XDataValue(3) = i

        TextScale = GVLst(14, 0)
        GrpScale = CStr(GroupScale)

        ' A value of 0 draws one polyline through plinepts; any other value is handed to
        ' DrawLineFromPlPoints as the maximum distance.
        Dim UseSmoothLineFr_DB As Double = CDbl(US.GetSettings("AlignmentDB", "GraphExtract",
                                                  "LinegraphMaxDistance", "0",
                                                  "<DEFAULT>",
                                                  "<NA>"))

        GVLayer = GVLst(18, 0)
        GVFindValue = GVLayer & "_Value"

        sfdir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        TextSize = GVLst(13, 0)
        MText_Scale = GVLst(21, 0)
        pt_X_off = GVLst(22, 0)

        'X, Y, and Z coordinate settings for a draw a line
        If CDbl(TextScale) > 0 Then
            ' Example: GroupScale 40 and TextScale 10 give Gsc 4. A TextScale of 0 or less leaves
            ' Gsc at 0, which becomes 1 below.
            Gsc = CDbl(GrpScale) / CDbl(TextScale)
        End If
        If Gsc <= 0 Then
            Gsc = 1.0
        End If
        Col1 = ThisDrawing.Layers.Add(Trim(lyr))
        ThisDrawing.Layers.Add(Trim(GVFindValue))
        Col1 = Nothing
        Col1 = ThisDrawing.Layers.Add(Trim(GVLayer))

        ipt1 = ConvertShtProfile3PtGV(GVLst(14, 0))    'Text Size

        If UBound(plinepts) <= 1 Then
            Dim cstatus As New frmStatus
            cstatus.Text = GVLst(1, 0) & " Not enough Data for Graph View Build!"
            cstatus.Show()
            glbu1.Write_Error_Log(GVLst(1, 0) & " Not enough Data for Graph View Build!", 0.0, 0.0)

            Exit Sub

        End If
        If UseSmoothLineFr_DB = 0 Then
            plineObj = ThisDrawing.PaperSpace.AddPolyline(plinepts)

            plineObj.Layer = Trim(lyr)
        End If

        p1(0) = plinepts(0)  ' X1,Y1,Z1 placed along the Datum elevation line (Blue line)
        p1(1) = plinepts(1)
        p1(2) = 0


        GlbTrue = p1(0) - stSta 'distance of the first point from profile startpoint

        ' There are three brackets: 60 and above rounds by hundreds, over 5 by tens, and 5 or less
        ' uses the minimum elevation unrounded.
        If CDbl(TextScale) >= 60 Then 'set up for miles instead of feet and inches
            GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.01)) * 100)

        ElseIf CDbl(TextScale) > 5 And CDbl(TextScale) < 60 Then 'set up for 10 foot increments on vertical
            GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.1)) * 10)

        Else 'set up for feet and inches
            GlbEast = shtProfPts(1, 0) - glbShtMinEl

        End If

        If ProjUnits = 1 Or ProjUnits = 4 Then  'feet

            If CDbl(TextScale) >= 1000 Then 'set up for miles instead of feet and inches
                GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.01)) * 100)
            Else 'set up for feet and inches
                GlbEast = shtProfPts(1, 0) - (Int((glbShtMinEl) * (0.1)) * 10)
            End If
        End If

        If sfdir <> True Then
            p2(0) = shtProfWidth + shtProfStPt(0) - GlbTrue  'end of band stationing position
            p3(0) = (shtProfWidth + shtProfStPt(0)) - (plinepts(UBound(plinepts) - 2) - stSta)
        Else
            p2(0) = shtProfStPt(0) + GlbTrue  'end of band stationing position
            p3(0) = (shtProfStPt(0)) + (plinepts(UBound(plinepts) - 2) - stSta)
        End If

        vscale = bandht * sf

        Dim plocate, plocation As Int32
        Dim p_temp As Double
        'This calculates the location point in which the vertical text scaled to the graph view can be projected onto the bandlines.
        plocation = CInt(Math.Round(Fix(vscale / Gsc) * 0.1) * 10)
        plocate = (plocation - GlbEast)
        ' The line base sits half of plocate below the rounded minimum elevation, snapped to tens.
        ' Example: glbShtMinEl 1234 and plocate 140 give 1234 - 70 = 1164, so 1160.
        p_temp = Math.Round(((Math.Round(glbShtMinEl)) - (plocate * 0.5)) * 0.1) * 10
        ' This cap keeps the base at or below the minimum elevation, floored to tens, so no graph
        ' point plots beneath the band line.
        If p_temp > glbShtMinEl Then
            p_temp = (Math.Floor(glbShtMinEl * 0.1) * 10)
        End If
        ' Small text scales take the base elevation directly from GVLst(8).
        If CDbl(TextScale) <= 5 Then
            p_temp = GVLst(8, 0)
        End If

        ScaledLinesFlag = CBool(GVLst(27, 0))
        ' A Datm of -9999 or less selects the Datum band branch; any other value is subtracted as
        ' that band's datum.
        If Datm > -9999 Then   'Separate logic for all User Bands other Than Datum Band

            p2(1) = shtProfStPt(1) + (((shtProfPts(1, 0) - p_temp) - Datm) * Gsc) 'Relative Location on the band in terms of  which has has an actual datum below  zero.


            ' The sign is reversed because the polyline is later mirrored about the horizontal
            ' line through p2. p3(1) is set only here, since it is used only by that mirror.
            If ScaledLinesFlag = True Then
                p2(1) = shtProfStPt(1) + ((p_temp - shtProfPts(1, 0))) * (Gsc)
                p3(1) = p2(1)
            End If
        Else   'Separate logic for Datum Band

            p2(1) = shtProfStPt(1) + ((shtProfPts(1, 0) - p_temp) * (Gsc))  'Relative Location on the band as a function of drawing scale.


            If ScaledLinesFlag = True Then
                p2(1) = shtProfStPt(1) + ((p_temp - shtProfPts(1, 0))) * (Gsc)
                p3(1) = p2(1)
            End If
        End If

        p2(2) = 0
        p3(2) = 0

        ' In this branch plineObj is never created, so the Move and Mirror below must stay in the
        ' Else.
        If UseSmoothLineFr_DB <> 0 Then
            'If the width of a band is <= xxx feet in total length horiz use a multi-point discontinious line type otherwise us a continious line type
            DrawLineFromPlPoints(UseSmoothLineFr_DB, plinepts, XDataType, XDataValue, p1, p2, lyr)

        Else
            plineObj.Move(p1, p2)
            If ScaledLinesFlag = True Then
                plineObj2 = plineObj.Mirror(p2, p3)
                plineObj2.SetXData(XDataType, XDataValue)

                If SmoothVal = True Then
                    ' Fits a quadratic B-spline through the vertices; Update redraws it.
                    plineObj2.Type = AcPolylineType.acQuadSplinePoly
                End If
                plineObj2.Update()
                plineObj2 = Nothing
                ' Only the mirrored copy remains.
                plineObj.Delete()
            Else
                plineObj.SetXData(XDataType, XDataValue)

                If SmoothVal = True Then
                    plineObj.Type = AcPolylineType.acQuadSplinePoly
                End If
                plineObj.Update()
                plineObj = Nothing
            End If
        End If
        If sfdir <> True Then 'start to the right
            ss = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth)  'right end of band
        Else
            ss = BSD_Acad_Utilities.PolarPoint(shtProfStPt, D2R(180), TextSize * CDbl(GrpScale) * 0.25)  'left end of band
        End If

        ssObj = Nothing

        ss = BSD_Acad_Utilities.PolarPoint(shtProfStPt, D2R(90), 0)
        ' The label is the first profile elevation to two decimals, placed at p2 on the "_Value"
        ' layer.
        str1 = Format(shtProfPts(1, 0), "####0.00")



        ssObj = ThisDrawing.PaperSpace.AddText(str1, p2, TextSize * CDbl(GrpScale))
        ssObj.layer = Trim(GVFindValue)
        ssObj.SetXData(XDataType, XDataValue)

    End Sub

End Class
