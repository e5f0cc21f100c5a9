' Plots a ground profile in the active drawing's paper space as one circle per sheet profile
' point. Each circle is placed horizontally by station and vertically by elevation above a
' computed band floor. DrawGVTruePT reads its styling from column 0 of GVLst and its point data
' from the shared shtProfPts array, the sheet origin shtProfStPt, shtProfWidth and glbShtMinEl, so
' these must be filled before it is called. Every circle and the label carry the same extended
' data naming the band, drawing database, alignment and band index i. The Direction setting
' chooses whether stations run rightward from the sheet start or leftward from its far edge.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Public Class glbDraw

#Region "Ground Profile Techniques"

    ''' <summary>
    ''' Returns "OK" on every path that completes; every GVLst entry it reads is taken from column
    ''' 0.
    ''' </summary>
    Function DrawGVTruePT(ByVal lyr As String, ByVal stSta As Double, ByVal i As Long, ByVal GVLst As Object,
                 ByVal Datm As Double, Optional ByVal bandht As Double = 0.0#, Optional ByVal Y As Double = 0.0#,
                 Optional ByVal titletext As String = "") As String
        ' Draws true profile
        Dim oPt(2) As Double, scrCrclObj As AcadCircle
        Dim alObj As Object
        Dim Ndspcel As Double, Units As String, cS As String
        Dim maxEl As Double, pSta As Double
        Dim gVala As String, twHt As String
        Dim pt1(2) As Double, ptax(2) As Double, del As Double
        Dim titdist As Double, Nsp As Double, TMI As Double
        Dim Coord As Boolean, LoopStart As Boolean, Ndsign As Boolean
        Dim PtScaleY As Long, ptnum As Long, ptrevers As Object
        Dim xdatatype(3) As Short, xdatavalue(3) As Object
        Dim oText As AcadText

        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)


        ' Group code 1001 names the registered application and the three 1000 codes hold strings,
        ' pairing index by index with the four values set on the next line.
        xdatatype(0) = 1001 : xdatatype(1) = 1000 : xdatatype(2) = 1000 : xdatatype(3) = 1000

        xdatavalue(0) = "AD_SHT032404USERBAND" : xdatavalue(1) = DwgDB : xdatavalue(2) = alignID : xdatavalue(3) = i


        Units = GVLst(14, 0)
        cS = GroupScale
        ' A datum of -10000 means no datum and becomes 0.
        If Datm = -10000 Then Datm = 0

        gVala = GVLst(18, 0)

        Dim aldesc As String = "AlignmentDB"
        Dim finsf As String = "SheetExtract"
        Dim skey As String = "Direction"
        Coord = US.GetSettings(aldesc, finsf, skey, (True), "<DEFAULT>", "<NA>")

        titdist = GVLst(13, 0)
        Nsp = GVLst(21, 0)
        TMI = GVLst(22, 0)
        Ndsign = GVLst(27, 0)

        ' Ndspcel is drawing units per elevation unit, e.g. GroupScale 100 and Units 10 give 10;
        ' zero or negative results fall back to 1.
        If Units > 0 Then Ndspcel = (GroupScale / Units)
        If Ndspcel <= 0 Then Ndspcel = 1

        alObj = ThisDrawing.Layers.Add(Trim(lyr))
        ThisDrawing.Layers.Add(Trim(gVala) & "_Value")

        PtScaleY = UBound(shtProfPts, 2)
        ' Subtracting the value from itself makes ptax(0) zero, so del is simply -stSta.
        ptax(0) = shtProfPts(0, 0) - shtProfPts(0, 0)
        ptax(1) = Y * GroupScale
        ptax(2) = 0

        del = ptax(0) - stSta
        'build elevations
        If Units >= 60 Then
            ' maxEl is the first elevation measured above the sheet minimum rounded down to a 100
            ' or 10 step; ProjUnits 1 or 4 overrides this below with a 1000 threshold.
            maxEl = shtProfPts(1, 0) - Int(glbShtMinEl / 100) * 100
        ElseIf Units > 5 And Units < 60 Then
            maxEl = shtProfPts(1, 0) - Int(glbShtMinEl / 10) * 10
        Else
            maxEl = shtProfPts(1, 0) - glbShtMinEl
        End If

        If ProjUnits = 1 Or ProjUnits = 4 Then
            If Units >= 1000 Then
                maxEl = shtProfPts(1, 0) - Int(glbShtMinEl / 100) * 100
            Else
                maxEl = shtProfPts(1, 0) - Int(glbShtMinEl / 10) * 10
            End If
        End If


        Dim bandhtscale As Double
        bandhtscale = bandht * GroupScale
        Dim lowerrange As Integer
        lowerrange = System.Math.Round(VB.Fix(bandhtscale / Ndspcel) / 10) * 10
        Dim lowerorig As Integer
        lowerorig = lowerrange - maxEl
        Dim booty As Double
        ' booty is the elevation at the band bottom. Example: bandht 2, GroupScale 100 and Units
        ' 10 give bandhtscale 200 and lowerrange 20; first elevation 125 and minimum 103 give
        ' maxEl 25 and lowerorig -5; Round(10.55)*10 is 110, above 103, so booty falls back to
        ' Floor(10.3)*10 = 100.
        booty = System.Math.Round((System.Math.Round(glbShtMinEl) - (lowerorig * 0.5)) / 10) * 10
        If booty > glbShtMinEl Then
            booty = Math.Floor(glbShtMinEl / 10) * 10
        End If
        Dim bandRatio As Double
        bandRatio = VB.Fix(bandhtscale / (Nsp * Ndspcel))
        bandRatio = (bandhtscale / (Nsp * Ndspcel))

        'The above sequence assigns Ymin through booty for the lower end of the profile band scale range; nothing
        'else defines the Ymin..max range, which otherwise relies entirely on the TrueProfile tool upon selection of
        'imported spot elevations.  Therefore the minimum elevation is set here, based on the differences between metric and
        'English units

        If Coord = False Then
            ' Plotting then starts at the sheet's right edge, e.g. start x 10, width 400 and stSta
            ' 0 give 410.
            oPt(0) = shtProfWidth + shtProfStPt(0) - del
        Else
            oPt(0) = shtProfStPt(0) + del
        End If
        oPt(2) = 0
        Dim ppt1(2) As Double

        ' A list with only one point has an upper bound of 0 and draws that single point. A sheet
        ' without points keeps one blank slot, and its minimum elevation stays at the sentinel.
        If PtScaleY = 0 And shtMinEl = 1000000.0# Then PtScaleY = -1
        If PtScaleY >= 0 Then
            'begin draw all file circle points/cir - plan ms
            pSta = shtProfPts(0, 0)

            For ptnum = 0 To PtScaleY
                ' Because -10000 already became 0, the else branch runs only for other datums at
                ' or below -9999. Example: start y 50, elevation 112, booty 100, datum 0 and
                ' Ndspcel 10 give 170; with Ndsign set the datum is dropped and 50 + (100-112)*10
                ' gives -70.
                If Datm > -9999 Then
                    oPt(1) = shtProfStPt(1) + ((shtProfPts(1, ptnum) - booty - Datm) * Ndspcel)
                    If Ndsign = True Then
                        oPt(1) = shtProfStPt(1) + ((booty - shtProfPts(1, ptnum)) * Ndspcel)
                    End If
                Else
                    oPt(1) = shtProfStPt(1) + ((shtProfPts(1, ptnum) - booty) * Ndspcel)
                    If Ndsign = True Then
                        oPt(1) = shtProfStPt(1) + ((booty - shtProfPts(1, ptnum)) * Ndspcel)
                    End If
                End If
                If Coord = True Then
                    ' Stations here add to the sheet start less stSta; otherwise x steps left by
                    ' the distance from the first station, e.g. 410 - 30 = 380.
                    ppt1(0) = oPt(0) + (shtProfPts(0, ptnum))
                Else
                    If ptnum = 0 Then
                        ppt1(0) = oPt(0)
                    Else
                        ppt1(0) = oPt(0) - (shtProfPts(0, ptnum) - shtProfPts(0, 0))
                    End If
                End If


                ppt1(1) = oPt(1)
                ppt1(2) = 0

                'Draw circle for data point value
                scrCrclObj = ThisDrawing.PaperSpace.AddCircle(ppt1, (GVLst(10, 0) * CDbl(cS)) / 2)
                With scrCrclObj
                    .Layer = Trim(lyr)
                    .SetXData(xdatatype, xdatavalue)
                End With

                hatchobject(scrCrclObj, "AD_SHT032404USERBAND", Trim(lyr), titletext & " " & CStr(shtProfPts(1, ptnum)), i)

                Dim ohead As Autodesk.AutoCAD.Interop.Common.AcadHyperlinks
                Dim hyperln As Autodesk.AutoCAD.Interop.Common.AcadHyperlink
                ohead = scrCrclObj.Hyperlinks
                ' The elevation text serves as hyperlink name, URL and named location, so each
                ' circle carries its own value.
                hyperln = ohead.Add(CStr(shtProfPts(1, ptnum)))
                hyperln.URL = CStr(shtProfPts(1, ptnum))
                hyperln.URLDescription = titletext & " " & CStr(shtProfPts(1, ptnum))
                hyperln.URLNamedLocation = CStr(shtProfPts(1, ptnum))
                scrCrclObj = Nothing
                ohead = Nothing
                hyperln = Nothing


                ' The label is written only at the first point and shows the first elevation with
                ' two decimals, offset up and right by a third and a quarter of GVLst(19,0)
                ' scaled.
                If ptnum = 0 Or LoopStart = True Then
                    oText = Nothing
                    twHt = Format(shtProfPts(1, 0), "####.00")
                    pt1(0) = ppt1(0) + (GVLst(19, 0) * GroupScale / 4)
                    pt1(1) = ppt1(1) + (GVLst(19, 0) * GroupScale / 3)
                    pt1(2) = 0

                    oText = ThisDrawing.PaperSpace.AddText(twHt, pt1, titdist * CDbl(cS))
                    ' If the "_Value" layer cannot be assigned, the label goes on a layer named by
                    ' gVala alone, created first; error trapping is reset right after.
                    On Error Resume Next
                    oText.Layer = Trim(gVala) & "_Value"
                    If Err.Number <> 0 Then
                        ThisDrawing.Layers.Add(Trim(gVala))
                        oText.Layer = Trim(gVala)
                    End If
                    On Error GoTo 0
                    oText.SetXData(xdatatype, xdatavalue)
                End If



            Next ptnum
        End If

        If Coord = False Then
            ptrevers = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth)
        Else
            ptrevers = BSD_Acad_Utilities.PolarPoint(shtProfStPt, BSD_Cmath.D2R(180), titdist * CDbl(cS) * 0.25)
        End If

        Return "OK"

    End Function

#End Region

End Class
