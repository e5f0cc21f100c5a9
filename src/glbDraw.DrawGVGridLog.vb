Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw


    ''' <summary>
    ''' This draws one sheet's log-scale grid band in paper space and tags every entity with this
    ''' sheet's XData. It returns Nothing when no drawing is open.
    ''' </summary>
    Public Function DrawGVGridLog(ByVal X As Double, ByVal Y As Double, ByVal dist As Double, ByVal i As Long,
                                  ByVal sf As Double, ByVal GVLst As Object, ByVal BandY As Double,
                                  ByVal bandht As Double, ByVal YAxis As String,
                                  ByVal Datm As Double) As Object
        'purpose: to draw gridlines on profile view and annotate them
        Dim StaBpt As Object        'bottom point of the station gridline
        Dim StaTpt As Object        'top point of the station gridline
        Dim StaVal As Double        'station value of the current gridline
        Dim vl() As Double = {0, 0, 0}        'array to hold point vertices
        Dim caliPt As Object        'calibration point
        Dim Bpt1 As Object        'bottom left point
        Dim Tpt As Object        'top left point
        Dim rpt As Object        'bottom right point
        Dim rgPt2 As Object        'top right point
        Dim tpta As Object        'point for the start label
        Dim Drp As Object        'point for the end label
        Dim bpt1a As Object        'bottom point of the half station line
        Dim bpt2a As Object        'top point of the half station line
        Dim LblPt As Object        'point for the station label
        Dim Bpt As Object        'left point of the log gridline
        Dim Bpt2 As Object        'right point of the log gridline
        Dim NID As Object        'left point of the subgridline
        Dim NIDEnd As Object        'right point of the subgridline
        Dim LineX As Object        'temporary Line Object
        Dim LineX1 As Object        'temporary Line Object
        Dim gridLayer As Object        'grid layer
        Dim StaGrdLayer As Object        'subgridline layer
        Dim NatGrdLayer As Object        'text layer
        Dim TxtObj As AcadText        'temporary Text Object
        Dim TxtObj1 As Object
        Dim Txt As String        'temporary Text String Variable
        Dim LName As String        'temporary Layer Variable for profile Grid Lines
        Dim TxtLay As String        'temporary Layer Variable for subgridlines
        Dim QType As String        'temporary Layer Variable for text
        Dim GrPrec As String
        Dim StaFmt As String
        Dim CurStyle As AcadTextStyle        'temporary Text Style variable
        Dim OldStyle As Object        'temporary variable for text style
        Dim CurTextStyle As String        'temporary String Variable for Text Style
        Dim prf1 As Double
        Dim prf2 As Double
        Dim GridHt As Double        'temporary Variable for the height of the Grid
        Dim prf3 As Double
        Dim SubDist As Double        'distance to the first station gridline
        Dim NumGridsHor As Long        'temporary Integer Variable for the number of grids
        Dim Cnt As Long
        Dim NumGridsVert As Long        'temporary Integer Variable for the number of grids
        Dim j As Long
        Dim LineCnt As Long        'temporary counter variable for lines
        Dim NumLines As Long        'temporary Integer Variable for the number of sub lines
        Dim STime As Double
        Dim BandStr As String
        Dim StaRev As Boolean
        Dim ppt As Double        'temporary Print Plot Text Height
        Dim TxtHt As Double        'temporary label Text Height
        Dim TextAng As Double
        Dim GridSt As Double
        Dim bl As Double
        Dim HoriDist As Double        'temporary Horizontal space between Grids
        Dim XLbls As Boolean        'true to draw the half station lines
        Dim namePtMult As Double
        Dim TPtStr As String
        Dim GroupScale As String
        Dim BPtStr As String        'temporary String Variable for Grid Scale number
        Dim Ang As Double
        Dim d As Double        'subgridline interval
        Dim SubGridNo As Long
        Dim NIDYShift As Double
        Dim TxtPt As Object        'point for the Grid Scale number
        Dim NewSc As Double        'temporary Variable for Grid Scale
        Dim appName(3) As Short
        Dim appVals(3) As Object
        Dim CBLog As Boolean
        Dim MinEq As Integer
        Dim maxEq As Integer

        'Make THISDRAWING the active document
        Try : ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Catch eUnknown As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Return Nothing
        End Try

        ' Group code 1001 carries the registered application name, and 1000 codes carry DwgDB,
        ' alignID and sheet index i. Every entity below gets this same set.
        appName(0) = 1001
        appVals(0) = "AD_SHT032404USERBAND"
        appName(1) = 1000
        appVals(1) = DwgDB
        appName(2) = 1000
        appVals(2) = alignID
        appName(3) = 1000
        appVals(3) = i

        StaRev = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")  'read-in the boolean for Direction Labels

        '* need to set the active text style so that the text sizing is correct
        OldStyle = ThisDrawing.GetVariable("textstyle")
        'Get profile grid info from arrays set during draw exist grid
        CurTextStyle = GVLst(17, 0)
        LName = GVLst(23, 0)
        TxtLay = GVLst(24, 0)
        QType = GVLst(18, 0)
        STime = GVLst(14, 0)
        BandStr = US.GetSettings("AlignmentDB", "SheetExtract", "MLPrefix", "SHT. ", "<DEFAULT>", "<NA>")
        NumLines = 1
        ppt = GVLst(13, 0)
        TxtHt = GVLst(19, 0)
        If IsDBNull(GVLst(20, 0)) Then TextAng = 0 Else TextAng = GVLst(20, 0)
        MinEq = Int(Math.Log(shtMinEl, 10))
        ' Adding 0.99999 before Int rounds up except on exact powers of ten. For example, 2000
        ' gives Int(4.30) = 4, but 1000 gives Int(3.99999) = 3. Both elevations must be positive
        ' for these logarithms.
        maxEq = Int(Math.Log(shtMaxEl, 10) + 0.99999)
        ' bl is the drawn height of one decade. For example, shtMinEl 50 and shtMaxEl 2000 give
        ' MinEq 1 and maxEq 4, so a band 3 high at sf 1 gives bl 1.00.
        bl = Math.Round(bandht / (maxEq - MinEq) * sf, 2)
        HoriDist = GVLst(22, 0)

        XLbls = True
        TPtStr = GVLst(14, 0)
        GroupScale = Skyline_Globals.GroupScale
        CBLog = US.GetSettings("AlignmentDB", "SheetExtract", "CBMLProfile", True, "<DEFAULT>", "<NA>")

        If IsDBNull(TextAng) Then TextAng = 0
        If IsDBNull(CBLog) Then CBLog = True
        If TextAng > 45 Then
            NIDYShift = 135
        Else : NIDYShift = 0
        End If
        namePtMult = 1

        'setup the textstyle for fixing up the text sizes after the fact...
        CurStyle = ThisDrawing.TextStyles.Add("GVTEXT")
        ' A font name with no extension is taken as a shape font. A bare .ttf name is looked up in
        ' the Windows Fonts folder.
        If InStr(1, CurTextStyle, ".", CompareMethod.Text) = 0 Then CurTextStyle = CurTextStyle + ".shx"
        CurTextStyle = StrConv(CurTextStyle, VbStrConv.Lowercase)
        If CurTextStyle.EndsWith(".ttf") Then 'its a true type font
            If Not (CurTextStyle.Contains("\")) Then CurTextStyle = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & CurTextStyle
        End If
        CurStyle.fontFile = CurTextStyle
        ' New text picks up this style's font. The previous style is restored at the end.
        ThisDrawing.ActiveTextStyle = CurStyle

        'find the start of the alignment, do not assume it is station zero
        GridSt = STime

        'set the precision string to be used for position labeling
        If OffPrec = 1 Then
            GrPrec = "####0.0'"
        ElseIf OffPrec = 2 Then
            GrPrec = "####0.00'"
        ElseIf OffPrec = 3 Then
            GrPrec = "####0.000'"
        ElseIf OffPrec = 4 Then
            GrPrec = "####0.0000'"
        ElseIf OffPrec = 5 Then
            GrPrec = "####0.00000'"
        Else
            GrPrec = "####0'"
        End If

        If staprec = 1 Then
            StaFmt = "##0+00.0"
        ElseIf staprec = 2 Then
            StaFmt = "##0+00.00"
        ElseIf staprec = 3 Then
            StaFmt = "##0+00.000"
        ElseIf staprec = 4 Then
            StaFmt = "##0+00.0000"
        ElseIf staprec = 5 Then
            StaFmt = "##0+00.00000"
        Else
            ' For example, 12345.6 with "##0+00" formats as "123+46". With the "##0+000" form
            ' below it becomes "12+346".
            StaFmt = "##0+00"
        End If

        If ProjUnits = 1 Or ProjUnits = 4 Then        'engineering units fix
            If staprec = 1 Then
                StaFmt = "##0+000.0"
            ElseIf staprec = 2 Then
                StaFmt = "##0+000.00"
            ElseIf staprec = 3 Then
                StaFmt = "##0+000.000"
            ElseIf staprec = 4 Then
                StaFmt = "##0+000.0000"
            ElseIf staprec = 5 Then
                StaFmt = "##0+000.00000"
            Else
                StaFmt = "##0+000"
            End If
        End If

        '---------------------------------------------------
        'draw the border of the band first
        '---------------------------------------------------
        vl(0) = X : vl(1) = Y : vl(2) = 0
        'calibration point for setting the label placement along the grid line and by default the Right side border is the default point for drawing
        caliPt = TORRAVIO_Acad_Utilities.PolarPoint(vl, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * sf)
        ' The band spans dist, centred on X plus half the border drawing length plus BdrDrwXD,
        ' scaled by sf. dist is already in drawing units and is not multiplied by sf.
        caliPt = TORRAVIO_Acad_Utilities.PolarPoint(caliPt, TORRAVIO_Cmath.D2R(180), dist * 0.5)

        'calibration bottom & top points
        Bpt1 = TORRAVIO_Acad_Utilities.PolarPoint(caliPt, TORRAVIO_Cmath.D2R(90), BandY * sf)
        tpta = TORRAVIO_Acad_Utilities.PolarPoint(caliPt, TORRAVIO_Cmath.D2R(90), (BandY + bandht * 0.5) * sf)
        ' This puts the start label half a text height left of the left border at mid-band. Drp
        ' then lands 1.25 text heights right of the right border.
        tpta = TORRAVIO_Acad_Utilities.PolarPoint(tpta, TORRAVIO_Cmath.D2R(180), ppt * sf * 0.5)
        Tpt = TORRAVIO_Acad_Utilities.PolarPoint(caliPt, TORRAVIO_Cmath.D2R(90), (BandY + bandht) * sf)

        'right side points
        rpt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt1, 0, dist)
        Drp = TORRAVIO_Acad_Utilities.PolarPoint(tpta, 0, dist + ppt * 1.75 * sf)
        rgPt2 = TORRAVIO_Acad_Utilities.PolarPoint(Tpt, 0, dist)

        ' These calls make sure each layer exists before entities are assigned to it by name.
        gridLayer = ThisDrawing.Layers.Add(Trim(LName)) 'add grid layer
        StaGrdLayer = ThisDrawing.Layers.Add(Trim(TxtLay))
        NatGrdLayer = ThisDrawing.Layers.Add(Trim(QType))

        'draw line
        LineX = ThisDrawing.PaperSpace.AddLine(Bpt1, Tpt)
        'set the layer of the line to layer specified in the file
        LineX.layer = Trim(LName)
        ' Only the left, right and bottom edges of the band are drawn here.
        LineX.SetXData(appName, appVals)  'apply the Xdata to the object
        LineX1 = ThisDrawing.PaperSpace.AddLine(rpt, rgPt2)
        'set the layer of the line to layer specified in the file
        LineX1.layer = Trim(LName)
        LineX1.SetXData(appName, appVals)  'apply the Xdata to the object
        LineX = ThisDrawing.PaperSpace.AddLine(Bpt1, rpt)
        'set the layer of the line to layer specified in the file
        LineX.layer = Trim(LName)
        LineX.SetXData(appName, appVals)  'apply the Xdata to the object

        ' When StaRev is False the sheet runs right to left, so the left label shows the end
        ' station. The right label below shows the start station.
        If StaRev = False Then
            Ang = TORRAVIO_Cmath.D2R(180)
            Txt = BandStr & Format(shtStas(1, i), StaFmt)
        Else
            Ang = 0
            Txt = BandStr & Format(shtStas(0, i), StaFmt)
        End If
        gridLayer = Nothing
        If CBLog = True Then
            TxtObj = ThisDrawing.PaperSpace.AddText(Txt, tpta, ppt * sf)
            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
            TxtObj.TextAlignmentPoint = tpta
            TxtObj.Rotation = TORRAVIO_Cmath.D2R(90)
            TxtObj.Layer = Trim(QType)   'place it on the text layer
            TxtObj.SetXData(appName, appVals)
        End If

        If StaRev = False Then
            Txt = BandStr & Format(shtStas(0, i), StaFmt)
        Else
            Txt = BandStr & Format(shtStas(1, i), StaFmt)
        End If

        If CBLog = True Then
            TxtObj1 = ThisDrawing.PaperSpace.AddText(Txt, Drp, ppt * sf)
            TxtObj1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
            TxtObj1.TextAlignmentPoint = Drp
            TxtObj1.Rotation = TORRAVIO_Cmath.D2R(90)
            TxtObj1.layer = Trim(QType)   'place it on the text layer
            TxtObj1.SetXData(appName, appVals)
        End If

        ' Grid station labels always use whole-station formats, whatever staprec is. Only the
        ' start and end labels above carry the decimal precision.
        StaFmt = "##0+00"
        If ProjUnits = 1 Or ProjUnits = 4 Then
            StaFmt = "##0+000"
        End If

        prf1 = shtStas(0, i)        'beginning station for the sheet
        prf2 = shtStas(1, i)        'ending station for the sheet
        'calc the length of the sheet
        prf3 = prf2 - prf1
        'calc number of station gridlines
        NumGridsVert = Fix(prf3 / HoriDist)
        'calc the height of the grid
        GridHt = bandht * sf
        'calc the number of log cycles to draw along the vertical height
        NumGridsHor = Fix(GridHt / (bl * namePtMult))
        'calc the 1st gridline location
        Bpt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt1, TORRAVIO_Cmath.D2R(90), 0)
        Bpt2 = TORRAVIO_Acad_Utilities.PolarPoint(rpt, TORRAVIO_Cmath.D2R(90), 0)
        'calc Profile starting X and Y
        shtProfStPt(0) = Bpt(0)
        ' This records the band's bottom-left corner. The remainder loop below uses it to find the
        ' top of the band.
        shtProfStPt(1) = Bpt(1)
        shtProfStPt(2) = 0

        NewSc = Int(Math.Log(shtMinEl, 10))
        TxtPt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt, TORRAVIO_Cmath.D2R(180), sf * ppt * 1.25)

        ' For example, NewSc 2 gives "100". Exponents below zero print as "0" with this format, as
        ' 10^-1 gives "0".
        BPtStr = Format(10 ^ NewSc, "0")
        TxtObj = ThisDrawing.PaperSpace.AddText(BPtStr, TxtPt, ppt * sf)
        TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
        TxtObj.TextAlignmentPoint = TxtPt
        TxtObj.Layer = Trim(QType)   'place it on the text layer
        TxtObj.SetXData(appName, appVals)

        If NumGridsHor > 0 Then
            'draw the gridlines based on subdivisions
            For Cnt = 1 To NumGridsHor
                NID = TORRAVIO_Acad_Utilities.PolarPoint(Bpt, TORRAVIO_Cmath.D2R(90), bl * Math.Log(5, 10))
                NIDEnd = TORRAVIO_Acad_Utilities.PolarPoint(Bpt2, TORRAVIO_Cmath.D2R(90), bl * Math.Log(5, 10))

                'draw the subgridlines of the cycle
                For LineCnt = 1 To NumLines
                    LineX = Nothing
                    LineX = ThisDrawing.PaperSpace.AddLine(NID, NIDEnd)
                    LineX.layer = Trim(TxtLay)
                    LineX.SetXData(appName, appVals)  'apply the Xdata to the object

                    NID = TORRAVIO_Acad_Utilities.PolarPoint(NID, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                    NIDEnd = TORRAVIO_Acad_Utilities.PolarPoint(NIDEnd, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                Next
                'move up to the next cycle
                Bpt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt, TORRAVIO_Cmath.D2R(90), bl * namePtMult)
                Bpt2 = TORRAVIO_Acad_Utilities.PolarPoint(Bpt2, TORRAVIO_Cmath.D2R(90), bl * namePtMult)

                LineX = Nothing
                LineX = ThisDrawing.PaperSpace.AddLine(Bpt, Bpt2)
                LineX.layer = Trim(LName)
                LineX.SetXData(appName, appVals)

                TxtPt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt, TORRAVIO_Cmath.D2R(180), sf * ppt * 1.5)
                NewSc += 1
                BPtStr = Format(10 ^ NewSc, "0")
                TxtObj = ThisDrawing.PaperSpace.AddText(BPtStr, TxtPt, ppt * sf)
                TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                TxtObj.TextAlignmentPoint = TxtPt
                TxtObj.Layer = Trim(QType)   'place it on the text layer
                TxtObj.SetXData(appName, appVals)
                TxtObj = Nothing
            Next
            'draw the subgridlines for the remaining part between the last gridline and the top of band
            If NumGridsHor * bl < GridHt Then
                'interval used from above
                d = bl / (NumLines + 1)
                ' This is the number of subgridline steps left above the last decade line. For
                ' example, GridHt 2, bl 0.67 and 2 decades leave 0.66, and with d 0.335 that gives
                ' 1.
                SubGridNo = Fix((GridHt - NumGridsHor * bl) / (d * namePtMult))
                If SubGridNo > 0 Then
                    NID = TORRAVIO_Acad_Utilities.PolarPoint(Bpt, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                    NIDEnd = TORRAVIO_Acad_Utilities.PolarPoint(Bpt2, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                    For LineCnt = 1 To SubGridNo
                        'stop at the top of the band
                        If NID(1) > shtProfStPt(1) + GridHt Then Exit For
                        LineX = Nothing
                        LineX = ThisDrawing.PaperSpace.AddLine(NID, NIDEnd)
                        LineX.layer = Trim(TxtLay)
                        LineX.SetXData(appName, appVals)
                        NID = TORRAVIO_Acad_Utilities.PolarPoint(NID, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                        NIDEnd = TORRAVIO_Acad_Utilities.PolarPoint(NIDEnd, TORRAVIO_Cmath.D2R(90), bl * namePtMult * (1 / (NumLines + 1)))
                    Next
                End If
            End If
        End If

        '-------------------------------------------------------------------------------------------------------------
        'draw the station gridlines and their labels
        '-------------------------------------------------------------------------------------------------------------
        If NumGridsVert > 0 Then
            For j = 1 To NumGridsVert
                If j = 1 Then
                    'distance from the start station to the first even station
                    SubDist = (1 - (prf1 / HoriDist - Fix(prf1 / HoriDist))) * HoriDist
                    ' With StaRev the start station is at the left border and stations advance
                    ' rightward. Otherwise they are measured from the right border and advance
                    ' leftward, since Ang is 180 degrees.
                    If StaRev Then
                        StaBpt = TORRAVIO_Acad_Utilities.PolarPoint(Bpt1, Ang, SubDist)
                        StaTpt = TORRAVIO_Acad_Utilities.PolarPoint(Tpt, Ang, SubDist)
                    Else
                        StaBpt = TORRAVIO_Acad_Utilities.PolarPoint(rpt, Ang, SubDist)
                        StaTpt = TORRAVIO_Acad_Utilities.PolarPoint(rgPt2, Ang, SubDist)
                    End If
                    ' The label point is offset half a text height from the top of the station
                    ' line. The offset is at 90 degrees, or at 225 degrees when TextAng is over
                    ' 45.
                    LblPt = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, TORRAVIO_Cmath.D2R(NIDYShift + 90), sf * TxtHt * 0.5)
                    TxtObj = Nothing
                    StaVal = prf1 + SubDist
                    Txt = Format(StaVal, StaFmt)
                    ' This flag only controls the station labels; the station lines are drawn
                    ' either way.
                    If GVLst(25, 0) = True Then
                        TxtObj = ThisDrawing.PaperSpace.AddText(Txt, LblPt, TxtHt * sf)
                        'orientation of the label depends on the text angle
                        If TextAng >= 65 Then
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                            TxtObj.TextAlignmentPoint = LblPt
                        ElseIf TextAng < 0.01 Then
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                            TxtObj.TextAlignmentPoint = LblPt
                        Else
                            ' Left alignment keeps the insertion point given to AddText, so no
                            ' alignment point is set.
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        End If
                        TxtObj.Layer = Trim(QType)
                        TxtObj.Rotation = TORRAVIO_Cmath.D2R(TextAng)
                        TxtObj.SetXData(appName, appVals)
                    End If
                    LineX = Nothing
                    LineX = ThisDrawing.PaperSpace.AddLine(StaBpt, StaTpt)
                    LineX.layer = Trim(LName)
                    LineX.SetXData(appName, appVals)

                    If XLbls Then
                        ' The half-station tick before the first station line is drawn only if it
                        ' lands inside the band. For example, SubDist 70 against HoriDist 100 puts
                        ' a tick at 1050.
                        If SubDist > HoriDist * 0.5 Then
                            bpt1a = TORRAVIO_Acad_Utilities.PolarPoint(StaBpt, Ang + TORRAVIO_Cmath.D2R(180), HoriDist * 0.5)
                            bpt2a = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, Ang + TORRAVIO_Cmath.D2R(180), HoriDist * 0.5)
                            LineX = Nothing
                            LineX = ThisDrawing.PaperSpace.AddLine(bpt1a, bpt2a)
                            LineX.layer = Trim(TxtLay)
                            LineX.SetXData(appName, appVals)
                        End If
                    End If
                End If

                'move to the next station gridline
                StaBpt = TORRAVIO_Acad_Utilities.PolarPoint(StaBpt, Ang, HoriDist)
                StaTpt = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, Ang, HoriDist)
                LblPt = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, TORRAVIO_Cmath.D2R(NIDYShift + 90), sf * TxtHt * 0.5)
                StaVal += HoriDist
                Txt = Format(StaVal, StaFmt)
                TxtObj = Nothing
                ' A station equal to prf2 would fall on the border, so only stations strictly
                ' before the sheet end get a line and label.
                If StaVal < prf2 Then
                    If GVLst(25, 0) = True Then
                        TxtObj = ThisDrawing.PaperSpace.AddText(Txt, LblPt, TxtHt * sf)
                        'orientation of the label depends on the text angle
                        If TextAng >= 65 Then
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                            TxtObj.TextAlignmentPoint = LblPt
                        ElseIf TextAng < 0.01 Then
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                            TxtObj.TextAlignmentPoint = LblPt
                        Else
                            TxtObj.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        End If
                        TxtObj.Layer = Trim(QType)
                        TxtObj.Rotation = TORRAVIO_Cmath.D2R(TextAng)
                        TxtObj.SetXData(appName, appVals)
                    End If
                    LineX = Nothing
                    LineX = ThisDrawing.PaperSpace.AddLine(StaBpt, StaTpt)
                    LineX.layer = Trim(LName)
                    LineX.SetXData(appName, appVals)
                End If

                If XLbls Then
                    ' The tick sits half an interval behind the current station. Leaving once past
                    ' the sheet end keeps ticks and the final tick below off the far side of the
                    ' band.
                    If StaVal > prf2 Then Exit For
                    bpt1a = TORRAVIO_Acad_Utilities.PolarPoint(StaBpt, Ang + TORRAVIO_Cmath.D2R(180), HoriDist * 0.5)
                    bpt2a = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, Ang + TORRAVIO_Cmath.D2R(180), HoriDist * 0.5)
                    LineX = Nothing
                    LineX = ThisDrawing.PaperSpace.AddLine(bpt1a, bpt2a)
                    LineX.layer = Trim(TxtLay)
                    LineX.SetXData(appName, appVals)
                End If
            Next

            'draw the last half station line if it still fits on the sheet
            If XLbls Then
                ' This is reached only when the loop ran to completion. An early exit leaves
                ' StaVal past prf2, which fails this test.
                If StaVal + HoriDist * 0.5 < prf2 Then
                    bpt1a = TORRAVIO_Acad_Utilities.PolarPoint(StaBpt, Ang, HoriDist * 0.5)
                    bpt2a = TORRAVIO_Acad_Utilities.PolarPoint(StaTpt, Ang, HoriDist * 0.5)
                    LineX = Nothing
                    LineX = ThisDrawing.PaperSpace.AddLine(bpt1a, bpt2a)
                    LineX.layer = Trim(TxtLay)
                    LineX.SetXData(appName, appVals)
                End If
            End If
        End If

        ' This step is reached only after every entity is drawn. The earlier return happens before
        ' the style is changed.
        ThisDrawing.SetVariable("textstyle", OldStyle) 'set the old style back

        gridLayer = Nothing      'release memory of gridline layer
        StaGrdLayer = Nothing        'release the memory of the subgridline layer
        LineX = Nothing        'release the memory of the temp line
        LineX1 = Nothing        'release the memory of the temp line
        TxtObj = Nothing        'release the memory of the temp text object
        TxtObj1 = Nothing        'release the memory of the temp text object1

        ' The bottom-left point is returned with its Z replaced by the lowest decade exponent. For
        ' example, shtMinEl 50 gives 1.
        Bpt1(2) = Int(Math.Log(shtMinEl, 10))
        Return Bpt1
    End Function

End Class
