' Draws one surface-feature label on a profile band in paper space, once for each feature column
' of SurfFeatureLst, with SurfFeatureNo counting up from 0. It first sets the text style and font,
' taken from the feature's own style entry or from saved settings. It then turns the feature's
' station and elevation into a sheet point, using the ratio of horizontal to vertical scale, and
' at that point either inserts a symbol or draws rotated description text with an optional leader.
' Between calls it relies on the shared lastSFPt and shtProfStPt: lastSFPt is reset at feature 0
' and remembers where the previous label went, and shtProfStPt is the band origin, worked out the
' first time it is found at (0, 0). The same XData arrays are passed to every symbol, text and
' leader this call creates, and any exception is shown in a message box.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math
Imports Autodesk.AutoCAD.Colors

Partial Public Class glbDraw
    ''' <summary>
    ''' SurfFeatureLst is indexed (field, feature). As read below, its fields are: 0 station, 1
    ''' elevation, 2 description, 3 symbol code, 5 text flag, 6 layer name, 7 text-above switch, 8
    ''' pinned text y, 9 text style key and 10 extra offset. npt and TDist are used only while the
    ''' band origin is unset, and stSta is the station that maps to the band's start edge.
    ''' </summary>
    Public Function DrawSurfaceFeature(ByRef SurfFeatureLst As Object, ByRef SurfFeatureNo As Integer, ByVal TDist As Double, ByRef stSta As Double, ByRef endSta As Double, _
                              ByRef i As Integer, ByVal Drawtext As BSD_DRAW, ByVal sht As DataRow, ByVal npt() As Double) As Integer

        Dim TextMaxPnt As Point3d
        Dim TextMinPnt As Point3d
        Dim TextHeight As Double
        Dim TextMinPt(1), TextMaxPt(1) As Double
        Dim Layer1 As AcadLayer
        Dim pt1(2), pt2(2), pt3(2), pt4(2) As Double
        Dim ps As Object
        Dim fElev As Double
        Dim HorScale, VerScale As String
        Dim TextPt As Object
        Dim IsABSDStationDir As Boolean
        Dim GridStaTxtHt, VSpace, HSpace As Double
        Dim TextExtents As Extents3d
        Dim ExtMinPt, ExtMaxPt As Object
        Dim lyr_Sym As String
        Dim PriProjStr() As String
        Dim sName, pSName As String
        Dim ProfileStaFlag, TopOfPipeFlag, NaturalGroundFlag, DepthOfCoverFlag As Boolean
        Dim IsPriWaterMainCrossing As Boolean
        ' These are the bend points of a shifted label: leftstationPt sits directly above the
        ' feature point and rightstationPt beside it. They are assigned only when the spacing step
        ' shifts the label.
        Dim leftstationPt, rightstationPt As Object
        ' This is set to True only when the spacing step moved this feature's label. It then picks
        ' both the anchor of the text and the four-vertex form of the leader.
        Dim IsAdjustFirstPoint As Boolean = False
        Dim UpPt(2), DownPt(2) As Double
        Dim DownArr As Object
        ' ExPL1 holds a two-point crossing leader and ExPL2 a four-point one through the shifted
        ' bend points.
        Dim ExPL1, ExPL2 As AcadPolyline
        Dim pointDist, TextAngle90 As Double
        Dim HLine(), HLineUp(), HLineDown() As Double
        Dim FntStyle As AcadTextStyle
        Dim SizeColor As Object
        Dim FntStyleFont As String
        Dim TxtOffset As Double
        Dim StyleHeight As Double
        ' A new, empty collection is made for each call and handed to every DrawSurfFeatureText
        ' call made here.
        Dim BackGroundTextEnt As ObjectIdCollection = New ObjectIdCollection
        ' These are parallel XData arrays: pointData holds four group codes and valueData the four
        ' matching values.
        Dim pointData(3) As Short
        Dim valueData(3) As Object
        Dim TxtStyle As New BSD_TextStyle

        Try
            ' Group code 1001 names the registered application that owns the XData, and the three
            ' 1000 string entries after it carry DwgDB, alignID and the caller's i.
            pointData(0) = 1001
            valueData(0) = "AD_SHT032404PROFBANDSurfaceFeature"

            pointData(1) = 1000
            valueData(1) = DwgDB

            pointData(2) = 1000
            valueData(2) = alignID

            pointData(3) = 1000
            valueData(3) = i

            Dim StyleName, StyleLayer, StyleColor, StyleFont, StyleType, StyleJust As String
            Dim StyleChars As Integer
            Dim StyleAngle, StyleWidth, StyleOffset As Double
            Dim StyleWrap As Boolean
            Dim sf As Double
            Dim PrLayer As AcadLayer
            Dim FMaxPt As Double
            Dim templatePfH
            Dim BrdY2, textY As Integer
            Dim MinEl As Double
            Dim IsSym As Boolean

            ' The scales arrive as strings and are converted with CDbl wherever they are used.
            ' HorScale over VerScale sets the vertical exaggeration further down.
            VerScale = US.GetSettings("AlignmentDB", "ProfExtract", "VerScale", "200.0")
            HorScale = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0")
            ' True lays stations out from the left edge of the band; False measures them back from
            ' the right edge (see the x calculation below).
            IsABSDStationDir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)

            ' GridStaTxtHt is the spacing unit for crowded labels. Multiplied by the horizontal
            ' scale, it is also the gap between a feature point and its text.
            GridStaTxtHt = US.GetSettings("AlignmentDB", "ProfExtract", "GridStaTxtHt", US.Default_FontHeight)
            VSpace = US.GetSettings("AlignmentDB", "ProfExtract", "VSpace", "10.0")
            HSpace = US.GetSettings("AlignmentDB", "ProfExtract", "HSpace", "10.0")
            SizeColor = ThisDrawing.GetVariable("textstyle")

            FntStyleFont = US.GetSettings("AlignmentDB", "ProfExtract", "GridStaFont", US.Default_Font)
            ProfileStaFlag = US.GetSettings("AlignmentDB", "ProfExtract", "ProfileStationing", False)
            TopOfPipeFlag = US.GetSettings("AlignmentDB", "ProfExtract", "TopOfPipe", False)
            NaturalGroundFlag = US.GetSettings("AlignmentDB", "ProfExtract", "NaturalGround", False)
            DepthOfCoverFlag = US.GetSettings("AlignmentDB", "ProfExtract", "DepthOfCover", False)

            ' sf scales sheet-sized values (border offsets, style height, spacing and field 10
            ' offsets) only in viewport-scale mode. Otherwise sf is 1, and station distances are
            ' divided by the sheet scale instead.
            sf = CDbl(sht("scale"))
            If Not bViewportScale Then sf = 1

            ' Field 9 selects a stored text style. When none comes back, the PRTEXT style with the
            ' configured grid font is used, and StyleHeight keeps its default of 0.
            TxtStyle = GetTextStyle(SurfFeatureLst(9, SurfFeatureNo))
            SizeColor = ThisDrawing.GetVariable("textstyle")
            If Not IsNothing(TxtStyle) Then
                StyleName = TxtStyle.Name
                StyleLayer = TxtStyle.Layer
                StyleColor = TxtStyle.Color
                StyleAngle = CDbl(TxtStyle.Angle)
                StyleHeight = CDbl(TxtStyle.Height)
                StyleWidth = CDbl(TxtStyle.Width)
                StyleFont = TxtStyle.Font
                StyleJust = TxtStyle.Just
                StyleOffset = CDbl(TxtStyle.Offset)
                TxtOffset = CDbl(TxtStyle.Offset)
                StyleChars = CInt(TxtStyle.Chars)
                StyleWrap = TxtStyle.Wrap
                StyleType = TxtStyle.Style
                If StyleType = "" Then StyleType = "desc"
                ' The style's name and layer are registered in the drawing, SetTextStyleColor is
                ' given that layer and the style's color, and the style's font replaces the
                ' configured one.
                FntStyle = ThisDrawing.TextStyles.Add(StyleName)
                PrLayer = ThisDrawing.Layers.Add(Trim(StyleLayer))
                SetTextStyleColor(PrLayer, StyleColor)
                FntStyleFont = StrConv(StyleFont, VbStrConv.Lowercase)
            Else
                FntStyle = ThisDrawing.TextStyles.Add("PRTEXT")
                FntStyleFont = StrConv(FntStyleFont, VbStrConv.Lowercase)
            End If
            ' This turns the font into a file name. A bare name such as romans becomes romans.shx,
            ' and a TrueType name with no folder, such as arial.ttf, is placed under the Fonts
            ' folder of the windir variable. The lowercasing above lets EndsWith match names
            ' written in upper case.
            If InStr(1, FntStyleFont, ".", CompareMethod.Text) = 0 Then
                FntStyleFont = FntStyleFont & ".shx"
            End If
            If FntStyleFont.EndsWith(".ttf") Then
                If Not FntStyleFont.Contains("\") Then
                    FntStyleFont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & FntStyleFont
                End If
            End If
            ' A font file AutoCAD cannot load raises a COMException here. The user is told which
            ' style to check, and the call ends without drawing anything or updating lastSFPt.
            Try
                FntStyle.fontFile = FntStyleFont
                ThisDrawing.ActiveTextStyle = FntStyle
            Catch ex As System.Runtime.InteropServices.COMException
                MsgBox(ex.Message & "! Please check Font of Text Style '" & FntStyle.Name & "'", MsgBoxStyle.Information, "Stationing")
                Exit Function
            End Try

            ' TextHeight is the drawing height per unit of elevation: HorScale 400 over VerScale
            ' 200 gives 2, or 0.05 outside viewport mode at a sheet scale of 40. A zero or
            ' negative VerScale leaves it at 0, which then falls back to 1 (or 1 over the sheet
            ' scale).
            If bViewportScale Then
                If CDbl(VerScale) > 0 Then TextHeight = CDbl(HorScale) / CDbl(VerScale)
                If TextHeight <= 0 Then TextHeight = 1
            Else
                If CDbl(VerScale) > 0 Then TextHeight = CDbl(HorScale) / CDbl(VerScale) / CDbl(sht("scale"))
                If TextHeight <= 0 Then TextHeight = 1 / CDbl(sht("scale"))
            End If
            ' This makes sure the layer named in field 6 exists; leader polylines are later put on
            ' that layer by name.
            Layer1 = ThisDrawing.Layers.Add(Trim(SurfFeatureLst(6, SurfFeatureNo).ToString()))

            ' lastSFPt is shared across calls. Feature 0 gives it a fresh array, so features must
            ' be drawn in index order starting at 0, or the spacing compares against another
            ' band's labels.
            If SurfFeatureNo = 0 Then lastSFPt = New Double(2) {}

            ' ps is the distance along the band from stSta to the feature: station 1250 with stSta
            ' 1000 gives 250 in viewport mode, or 6.25 at a sheet scale of 40.
            pt1(0) = SurfFeatureLst(0, SurfFeatureNo)
            pt1(1) = SurfFeatureLst(1, SurfFeatureNo)
            pt1(2) = 0
            If bViewportScale Then
                ps = pt1(0) - stSta
            Else
                ps = (pt1(0) - stSta) / CDbl(sht("scale"))
            End If
            ' FMaxPt is the sheet's elevation range, rounded to hundreds for VerScale 1000 or more
            ' and otherwise to tens. With a minimum of 523.4 and a maximum of 587.9 at VerScale
            ' 200 it is Round(6.45) * 10 = 60. In that case fElev is the elevation above 520, the
            ' minimum rounded down to tens.
            If CDbl(VerScale) >= 1000 Then
                fElev = SurfFeatureLst(1, SurfFeatureNo) - (Int(glbShtMinEl * 0.01) * 100)
                FMaxPt = Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
            Else
                fElev = SurfFeatureLst(1, SurfFeatureNo) - (Int(glbShtMinEl * 0.1) * 10)
                FMaxPt = Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
            End If
            If ProjUnits = 1 Or ProjUnits = 4 Then
                If CDbl(VerScale) >= 1000 Then
                    fElev = SurfFeatureLst(1, SurfFeatureNo) - (Int(glbShtMinEl * 0.01) * 100)
                    FMaxPt = Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
                Else
                    fElev = SurfFeatureLst(1, SurfFeatureNo) - (Int(glbShtMinEl * 0.1) * 10)
                    FMaxPt = Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
                End If
            End If
            ' The band origin is computed once and stored in the shared shtProfStPt, and exactly
            ' (0, 0) counts as unset. From npt it steps right by half the border drawing length
            ' plus its X offset, left by half of TDist, then up by the profile Y offset; the
            ' border values are scaled by sf.
            If shtProfStPt(0) = 0 And shtProfStPt(1) = 0 Then

                pt2(0) = npt(0)
                pt2(1) = npt(1)
                pt2(2) = 0

                npt = BSD_Acad_Utilities.PolarPoint(pt2, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * sf)
                npt = BSD_Acad_Utilities.PolarPoint(npt, D2R(180), TDist * 0.5)
                pt3 = BSD_Acad_Utilities.PolarPoint(npt, D2R(90), ActiveBorder.BdrProfYD * sf)
                pt4 = BSD_Acad_Utilities.PolarPoint(pt3, D2R(90), 0)

                shtProfStPt(0) = pt4(0)
                shtProfStPt(1) = pt4(1)
                shtProfStPt(2) = 0

            End If

            ' When stationing runs the other way, x is mirrored from the right end of the profile
            ' width, so a larger station lands further left. shtProfWidth is divided by the sheet
            ' scale outside viewport mode so that it matches ps.
            If IsABSDStationDir = False Then
                If bViewportScale Then
                    pt2(0) = shtProfWidth + shtProfStPt(0) - ps
                Else
                    pt2(0) = shtProfWidth / CDbl(sht("scale")) + shtProfStPt(0) - ps
                End If
            Else
                pt2(0) = shtProfStPt(0) + ps
            End If
            ' MinEl is the elevation drawn at the origin's y, chosen so the sheet's elevation
            ' range sits centred in the band height. With a band height of 250 and TextHeight 2,
            ' Fix gives 125, and Round(12.5) rounds to even, so BrdY2 is 120. With FMaxPt 60,
            ' textY is 60, and MinEl = Round((523 - 30) * 0.1) * 10 = 490.
            templatePfH = ActiveBorder.BdrProfH * sf
            BrdY2 = Round(Fix(templatePfH / TextHeight) * 0.1) * 10
            textY = CInt(BrdY2 - FMaxPt)
            MinEl = Round((Round(glbShtMinEl) - textY * 0.5) * 0.1) * 10
            ' If centring would put MinEl above the sheet minimum, the lowest point would fall
            ' below the origin, so MinEl drops to the minimum floored to tens.
            If MinEl > glbShtMinEl Then MinEl = Floor(glbShtMinEl * 0.1) * 10

            IsSym = False
            ' The feature's y is the origin plus its height above MinEl times the exaggeration.
            ' For example, elevation 530 with MinEl 490 and TextHeight 2 sits 80 units above the
            ' origin.
            pt2(1) = shtProfStPt(1) + ((SurfFeatureLst(1, SurfFeatureNo) - MinEl) * TextHeight)
            pt2(2) = 0
            ' The first feature is the spacing reference even when it is drawn as a symbol.
            If SurfFeatureNo = 0 Then
                lastSFPt(0) = pt2(0)
                lastSFPt(1) = pt2(1)
                lastSFPt(2) = pt2(2)
            End If
            ' A field 3 value of 1 or more asks for a symbol, and findSymbol must return text
            ' shaped as name|pname, where the first part names a .dwg file. A result with no |
            ' makes PriProjStr(1) fail, and the outer Catch reports it. When InsertPSSymbol
            ' returns True, no text or leader is drawn.
            If SurfFeatureLst(3, SurfFeatureNo) >= 1 Then
                lyr_Sym = findSymbol(SurfFeatureLst(3, SurfFeatureNo))
                If Len(lyr_Sym) > 1 Then
                    PriProjStr = Split(lyr_Sym, "|")
                    sName = PriProjStr(0)
                    pSName = PriProjStr(1)
                    IsSym = InsertPSSymbol(sName & ".dwg", pt2, CDbl(HorScale), pSName, pointData, valueData, UCase(SurfFeatureLst(2, SurfFeatureNo)))
                End If
            End If
            ' Field 5 sets how the text is marked. A value of 1 puts the AutoCAD %%u underline
            ' code in front of the description. A value of 2 adds a leader from the feature point,
            ' whose length is taken from the text's extents once the text has been drawn.
            If Not IsSym Then
                Dim pntstr As String = ""
                If SurfFeatureLst(5, SurfFeatureNo) = 1 Then
                    pntstr = "%%u"  'if underlined
                ElseIf SurfFeatureLst(5, SurfFeatureNo) = 2 Then
                    IsPriWaterMainCrossing = True  'if Cross then do not draw text and only symbol required
                End If

                TextAngle90 = D2R(90)
                If SurfFeatureNo = 0 Then
                    lastSFPt(0) = pt2(0)
                    lastSFPt(1) = pt2(1)
                    lastSFPt(2) = pt2(2)
                End If

                ' This is the label spacing step. When a feature lies within GridStaTxtHt * sf of
                ' the last label position, or behind it, its label is lifted by that distance and
                ' pushed sideways. For example, with GridStaTxtHt 10 and sf 1, a last label at x
                ' 100 and a feature at 105 leave a gap of 5, so the label goes to 122.5. A next
                ' feature at 120 has a gap of -2.5 and moves 22.5 + 2.5 to 145.
                If SurfFeatureNo > 0 And SurfFeatureNo <= UBound(SurfFeatureLst, 2) Then
                    If IsABSDStationDir = True Then
                        If (pt2(0) - lastSFPt(0) <= GridStaTxtHt * sf) Then
                            leftstationPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), GridStaTxtHt * sf)
                            If (pt2(0) - lastSFPt(0) > 0) Then
                                rightstationPt = BSD_Acad_Utilities.PolarPoint(leftstationPt, D2R(0), GridStaTxtHt * sf * 1.75)
                            Else
                                rightstationPt = BSD_Acad_Utilities.PolarPoint(leftstationPt, D2R(0), GridStaTxtHt * sf * 2.25 - (pt2(0) - lastSFPt(0)))
                            End If
                            ' The shifted point, not the feature point, is stored, so the next gap
                            ' test measures from where this label actually went, and a run of
                            ' crowded labels cascades.
                            lastSFPt(0) = rightstationPt(0)
                            lastSFPt(1) = rightstationPt(1)
                            lastSFPt(2) = rightstationPt(2)
                            IsAdjustFirstPoint = True
                        Else
                            lastSFPt(0) = pt2(0)
                            lastSFPt(1) = pt2(1)
                            lastSFPt(2) = pt2(2)
                            IsAdjustFirstPoint = False
                        End If
                    Else
                        'should be not following but its for BSD to BSU migrated projects
                        If lastSFPt(0) - pt2(0) <= GridStaTxtHt * sf Then
                            ' This mirrors the forward case for right-to-left stationing. The
                            ' shift goes left by twice GridStaTxtHt * sf, plus the overlap when
                            ' the feature already lies beyond the last label.
                            leftstationPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), GridStaTxtHt * sf)
                            If lastSFPt(0) - pt2(0) > 0 Then
                                rightstationPt = BSD_Acad_Utilities.PolarPoint(leftstationPt, D2R(180), GridStaTxtHt * sf * 2)
                            Else
                                rightstationPt = BSD_Acad_Utilities.PolarPoint(leftstationPt, D2R(180), GridStaTxtHt * sf * 2 - (lastSFPt(0) - pt2(0)))
                            End If
                            lastSFPt(0) = rightstationPt(0)
                            lastSFPt(1) = rightstationPt(1)
                            lastSFPt(2) = rightstationPt(2)
                            IsAdjustFirstPoint = True
                        Else
                            lastSFPt(0) = pt2(0)
                            lastSFPt(1) = pt2(1)
                            lastSFPt(2) = pt2(2)
                            IsAdjustFirstPoint = False
                        End If
                    End If
                End If
                ' The text goes above the point when field 7 is True and below it otherwise, at
                ' GridStaTxtHt times the horizontal scale. For a shifted label the distance is
                ' measured from rightstationPt, and below the point it is stretched by 1.5.
                If IsAdjustFirstPoint = False Then
                    If SurfFeatureLst(7, SurfFeatureNo) = True Then
                        If bViewportScale Then
                            TextPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), GridStaTxtHt * CDbl(HorScale))
                        Else
                            TextPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), GridStaTxtHt * (CDbl(HorScale) / CDbl(sht("scale"))))
                        End If
                    Else
                        If bViewportScale Then
                            TextPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(270), GridStaTxtHt * CDbl(HorScale))
                        Else
                            TextPt = BSD_Acad_Utilities.PolarPoint(pt2, D2R(270), GridStaTxtHt * (CDbl(HorScale) / CDbl(sht("scale"))))
                        End If
                    End If
                Else
                    If SurfFeatureLst(7, SurfFeatureNo) = True Then
                        If bViewportScale Then
                            TextPt = BSD_Acad_Utilities.PolarPoint(rightstationPt, D2R(90), GridStaTxtHt * CDbl(HorScale))
                        Else
                            TextPt = BSD_Acad_Utilities.PolarPoint(rightstationPt, D2R(90), GridStaTxtHt * (CDbl(HorScale) / CDbl(sht("scale"))))
                        End If
                    Else
                        If bViewportScale Then
                            TextPt = BSD_Acad_Utilities.PolarPoint(rightstationPt, D2R(270), GridStaTxtHt * CDbl(HorScale) * 1.5)
                        Else
                            TextPt = BSD_Acad_Utilities.PolarPoint(rightstationPt, D2R(270), GridStaTxtHt * (CDbl(HorScale) / CDbl(sht("scale"))) * 1.5)
                        End If
                    End If
                End If
                ' A positive field 8 fixes the text at that absolute y and ignores field 10.
                ' Otherwise field 10, times sf, pushes the text further away from the point on the
                ' text's side.
                If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                    TextPt(1) = SurfFeatureLst(8, SurfFeatureNo)
                Else
                    If SurfFeatureLst(10, SurfFeatureNo) > 0 Then
                        If SurfFeatureLst(7, SurfFeatureNo) = True Then
                            TextPt(1) = TextPt(1) + (SurfFeatureLst(10, SurfFeatureNo) * sf)
                        Else
                            TextPt(1) = TextPt(1) - (SurfFeatureLst(10, SurfFeatureNo) * sf)
                        End If
                    End If
                End If
                Dim aSurffeature As AcAlignment

                ' With a pinned y, forward stationing uses TopRight below the point and
                ' BottomRight above it, and reverse stationing swaps the two. Without one, field 5
                ' equals False only when it is 0, which gives a middle alignment, while 1 or 2
                ' gives a bottom one. Either way the text is aligned Right when below the point
                ' and Left when above it, in both directions.
                If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                    If IsABSDStationDir = True Then
                        If SurfFeatureLst(7, SurfFeatureNo) = False Then
                            aSurffeature = AcAlignment.acAlignmentTopRight
                        Else
                            aSurffeature = AcAlignment.acAlignmentBottomRight
                        End If
                    Else
                        If SurfFeatureLst(7, SurfFeatureNo) = True Then
                            aSurffeature = AcAlignment.acAlignmentTopRight
                        Else
                            aSurffeature = AcAlignment.acAlignmentBottomRight
                        End If
                    End If
                Else
                    If IsABSDStationDir = True Then
                        If SurfFeatureLst(7, SurfFeatureNo) = False Then
                            If SurfFeatureLst(5, SurfFeatureNo) = False Then
                                aSurffeature = AcAlignment.acAlignmentMiddleRight
                            Else
                                aSurffeature = AcAlignment.acAlignmentBottomRight
                            End If
                        Else
                            If SurfFeatureLst(5, SurfFeatureNo) = False Then
                                aSurffeature = AcAlignment.acAlignmentMiddleLeft
                            Else
                                aSurffeature = AcAlignment.acAlignmentBottomLeft
                            End If
                        End If
                    Else
                        If SurfFeatureLst(7, SurfFeatureNo) = True Then
                            If SurfFeatureLst(5, SurfFeatureNo) = False Then
                                aSurffeature = AcAlignment.acAlignmentMiddleLeft
                            Else
                                aSurffeature = AcAlignment.acAlignmentBottomLeft
                            End If
                        Else
                            If SurfFeatureLst(5, SurfFeatureNo) = False Then
                                aSurffeature = AcAlignment.acAlignmentMiddleRight
                            Else
                                aSurffeature = AcAlignment.acAlignmentBottomRight
                            End If
                        End If
                    End If
                End If
                ' Any description other than NO DESCRIPTION (in any case) is drawn with the
                ' alignment chosen above, rotated by D2R(90), at height StyleHeight * sf, with the
                ' underline prefix if one was set.
                If UCase(SurfFeatureLst(2, SurfFeatureNo)) <> "NO DESCRIPTION" Then
                    If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                        If IsABSDStationDir = True Then
                            TextExtents = Drawtext.DrawSurfFeatureText(ThisDrawing.ActiveLayout.Name, TextPt, ThisDrawing.ActiveTextStyle.Name, pntstr & SurfFeatureLst(2, SurfFeatureNo), StyleHeight * sf, D2R(90), 1, SurfFeatureLst(6, SurfFeatureNo), pointData, valueData, BackGroundTextEnt, aSurffeature)
                        Else
                            TextExtents = Drawtext.DrawSurfFeatureText(ThisDrawing.ActiveLayout.Name, TextPt, ThisDrawing.ActiveTextStyle.Name, pntstr & SurfFeatureLst(2, SurfFeatureNo), StyleHeight * sf, D2R(90), 1, SurfFeatureLst(6, SurfFeatureNo), pointData, valueData, BackGroundTextEnt, aSurffeature)
                        End If
                    Else
                        If IsABSDStationDir = True Then
                            TextExtents = Drawtext.DrawSurfFeatureText(ThisDrawing.ActiveLayout.Name, TextPt, ThisDrawing.ActiveTextStyle.Name, pntstr & SurfFeatureLst(2, SurfFeatureNo), StyleHeight * sf, D2R(90), 1, SurfFeatureLst(6, SurfFeatureNo), pointData, valueData, BackGroundTextEnt, aSurffeature)
                        Else
                            TextExtents = Drawtext.DrawSurfFeatureText(ThisDrawing.ActiveLayout.Name, TextPt, ThisDrawing.ActiveTextStyle.Name, pntstr & SurfFeatureLst(2, SurfFeatureNo), StyleHeight * sf, D2R(90), 1, SurfFeatureLst(6, SurfFeatureNo), pointData, valueData, BackGroundTextEnt, aSurffeature)
                        End If
                    End If

                    ' The text extents size the crossing leader: pointDist is the diagonal of the
                    ' box, so a 3 by 40 box gives a leader about 40.1 long.
                    TextMaxPnt = TextExtents.MaxPoint
                    TextMinPnt = TextExtents.MinPoint
                    TextMinPt(0) = TextMinPnt.X
                    TextMinPt(1) = TextMinPnt.Y
                    TextMaxPt(0) = TextMaxPnt.X
                    TextMaxPt(1) = TextMaxPnt.Y
                    ExtMinPt = TextMinPt
                    ExtMaxPt = TextMaxPt

                    ' The crossing leader starts at the feature point, moved by the field 10
                    ' offset toward the text's side, and DownPt lies a further pointDist on that
                    ' side.
                    If IsPriWaterMainCrossing = True Then
                        UpPt(0) = pt2(0)
                        UpPt(1) = pt2(1)
                        UpPt(2) = pt2(2)
                        If SurfFeatureLst(10, SurfFeatureNo) > 0 Then
                            If SurfFeatureLst(7, SurfFeatureNo) = True Then
                                UpPt(1) = UpPt(1) + (SurfFeatureLst(10, SurfFeatureNo) * sf)
                            Else
                                UpPt(1) = UpPt(1) - (SurfFeatureLst(10, SurfFeatureNo) * sf)
                            End If
                        End If

                        pointDist = Dis2D(TextMinPnt.X, TextMinPnt.Y, TextMaxPnt.X, TextMaxPnt.Y)
                        If SurfFeatureLst(7, SurfFeatureNo) = False Then
                            DownArr = BSD_Acad_Utilities.PolarPoint(UpPt, D2R(270), pointDist)
                        Else
                            DownArr = BSD_Acad_Utilities.PolarPoint(UpPt, D2R(90), pointDist)
                        End If
                        DownPt(0) = DownArr(0)
                        DownPt(1) = DownArr(1)
                        DownPt(2) = DownArr(2)
                        ' A shifted label gets a four-vertex leader that bends through
                        ' leftstationPt and rightstationPt to the text point. AddPolyline takes
                        ' flat x, y, z triples, so 12 values make four vertices and 6 make two.
                        If IsAdjustFirstPoint Then
                            ' With a pinned y, the two bend points are placed by fixed offsets
                            ' from field 8. Any that land at or below UpPt's y are replaced by
                            ' offsets from UpPt. These and the TextPt changes that follow happen
                            ' after the text was drawn, so they move only the leader.
                            If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                                If bViewportScale Then
                                    If SurfFeatureLst(7, SurfFeatureNo) = True Then
                                        leftstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 430
                                        If leftstationPt(1) <= UpPt(1) Then leftstationPt(1) = UpPt(1) + 10
                                        rightstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 410
                                        If rightstationPt(1) <= UpPt(1) Then rightstationPt(1) = UpPt(1) + 30
                                    Else
                                        leftstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 10
                                        If leftstationPt(1) <= UpPt(1) Then leftstationPt(1) = UpPt(1) - 10
                                        rightstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 20
                                        If rightstationPt(1) <= UpPt(1) Then rightstationPt(1) = UpPt(1) - 20
                                        TextPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 430
                                    End If
                                Else
                                    If SurfFeatureLst(7, SurfFeatureNo) = True Then
                                        leftstationPt(1) = SurfFeatureLst(8, SurfFeatureNo)
                                        If leftstationPt(1) <= UpPt(1) Then leftstationPt(1) = UpPt(1)
                                        rightstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 0.5
                                        If rightstationPt(1) <= UpPt(1) Then rightstationPt(1) = UpPt(1) + 0.5
                                    Else
                                        leftstationPt(1) = SurfFeatureLst(8, SurfFeatureNo)
                                        If leftstationPt(1) <= UpPt(1) Then leftstationPt(1) = UpPt(1)
                                        rightstationPt(1) = SurfFeatureLst(8, SurfFeatureNo) - 0.5
                                        If rightstationPt(1) <= UpPt(1) Then rightstationPt(1) = UpPt(1) + 0.5
                                    End If
                                End If
                                ' When the pinned y lies less than a quarter of the text diagonal
                                ' above the point and the text is above it, both bends flatten to
                                ' that y. The leader end is also mirrored about the point, so a
                                ' TextPt y of 130 over a point at 100 becomes 70.
                                If SurfFeatureLst(8, SurfFeatureNo) - pt2(1) < (pointDist * 0.25) And SurfFeatureLst(7, SurfFeatureNo) = True Then
                                    leftstationPt(1) = SurfFeatureLst(8, SurfFeatureNo)
                                    rightstationPt(1) = SurfFeatureLst(8, SurfFeatureNo)
                                    TextPt(1) = TextPt(1) - ((TextPt(1) - pt2(1)) * 2)
                                End If

                                ReDim HLineUp(11)
                                HLineUp(0) = UpPt(0)
                                HLineUp(1) = UpPt(1)
                                HLineUp(2) = UpPt(2)
                                HLineUp(3) = leftstationPt(0)
                                HLineUp(4) = leftstationPt(1)
                                HLineUp(5) = leftstationPt(2)
                                HLineUp(6) = rightstationPt(0)
                                HLineUp(7) = rightstationPt(1)
                                HLineUp(8) = rightstationPt(2)
                                HLineUp(9) = TextPt(0)
                                HLineUp(10) = TextPt(1)
                                HLineUp(11) = TextPt(2)
                                ExPL2 = ThisDrawing.PaperSpace.AddPolyline(HLineUp)
                            Else
                                ReDim HLineDown(11)
                                ' With no pinned y, the leader keeps the text's x but ends at
                                ' DownPt's height.
                                TextPt(1) = DownPt(1)
                                HLineDown(0) = UpPt(0)
                                HLineDown(1) = UpPt(1)
                                HLineDown(2) = UpPt(2)
                                HLineDown(3) = leftstationPt(0)
                                HLineDown(4) = leftstationPt(1)
                                HLineDown(5) = leftstationPt(2)
                                HLineDown(6) = rightstationPt(0)
                                HLineDown(7) = rightstationPt(1)
                                HLineDown(8) = rightstationPt(2)
                                HLineDown(9) = TextPt(0)
                                HLineDown(10) = TextPt(1)
                                HLineDown(11) = TextPt(2)
                                ExPL2 = ThisDrawing.PaperSpace.AddPolyline(HLineDown)
                            End If
                            ' Leaders follow the layer's color, sit on the feature's field 6 layer
                            ' and carry the same XData as the text.
                            ExPL2.color = ACAD_COLOR.acByLayer
                            ExPL2.Layer = Trim(SurfFeatureLst(6, SurfFeatureNo).ToString())
                            ExPL2.SetXData(pointData, valueData)
                        Else
                            ' An unshifted label gets a single segment from UpPt: to the text
                            ' point when y is pinned, otherwise to DownPt.
                            ReDim HLine(5)
                            HLine(0) = UpPt(0)
                            HLine(1) = UpPt(1)
                            HLine(2) = UpPt(2)
                            If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                                HLine(3) = TextPt(0)
                                HLine(4) = TextPt(1)
                                HLine(5) = TextPt(2)
                            Else
                                HLine(3) = DownPt(0)
                                HLine(4) = DownPt(1)
                                HLine(5) = DownPt(2)
                            End If
                            ExPL1 = ThisDrawing.PaperSpace.AddPolyline(HLine)
                            ExPL1.color = ACAD_COLOR.acByLayer
                            ExPL1.Layer = Trim(SurfFeatureLst(6, SurfFeatureNo).ToString())
                            ExPL1.SetXData(pointData, valueData)
                        End If
                    End If
                Else
                    ' A NO DESCRIPTION feature still draws the same string, but always aligned
                    ' bottom-right. Its crossing leader leaves out the field 10 offset, measures
                    ' DownPt upward whatever field 7 says, and uses the bend points as the spacing
                    ' step left them.
                    TextExtents = Drawtext.DrawSurfFeatureText(ThisDrawing.ActiveLayout.Name, TextPt, ThisDrawing.ActiveTextStyle.Name, pntstr & SurfFeatureLst(2, SurfFeatureNo), StyleHeight * sf, D2R(90), 1, SurfFeatureLst(6, SurfFeatureNo), pointData, valueData, BackGroundTextEnt, AcAlignment.acAlignmentBottomRight)

                    TextMaxPnt = TextExtents.MaxPoint
                    TextMinPnt = TextExtents.MinPoint
                    TextMinPt(0) = TextMinPnt.X
                    TextMinPt(1) = TextMinPnt.Y
                    TextMaxPt(0) = TextMaxPnt.X
                    TextMaxPt(1) = TextMaxPnt.Y
                    ExtMinPt = TextMinPt
                    ExtMaxPt = TextMaxPt

                    If IsPriWaterMainCrossing = True Then
                        ExPL1 = Nothing

                        UpPt(0) = pt2(0)
                        UpPt(1) = pt2(1)
                        UpPt(2) = pt2(2)
                        pointDist = Dis2D(TextMinPnt.X, TextMinPnt.Y, TextMaxPnt.X, TextMaxPnt.Y)
                        DownArr = BSD_Acad_Utilities.PolarPoint(UpPt, D2R(90), pointDist)
                        DownPt(0) = DownArr(0)
                        DownPt(1) = DownArr(1)
                        DownPt(2) = DownArr(2)
                        If IsAdjustFirstPoint Then
                            If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                                ReDim HLineUp(11)
                                HLineUp(0) = UpPt(0)
                                HLineUp(1) = UpPt(1)
                                HLineUp(2) = UpPt(2)
                                HLineUp(3) = leftstationPt(0)
                                HLineUp(4) = leftstationPt(1)
                                HLineUp(5) = leftstationPt(2)
                                HLineUp(6) = rightstationPt(0)
                                HLineUp(7) = rightstationPt(1)
                                HLineUp(8) = rightstationPt(2)
                                HLineUp(9) = TextPt(0)
                                HLineUp(10) = TextPt(1)
                                HLineUp(11) = TextPt(2)
                                ExPL2 = ThisDrawing.PaperSpace.AddPolyline(HLineUp)
                            Else
                                ReDim HLineDown(11)
                                TextPt(1) = DownPt(1)
                                HLineDown(0) = UpPt(0)
                                HLineDown(1) = UpPt(1)
                                HLineDown(2) = UpPt(2)
                                HLineDown(3) = leftstationPt(0)
                                HLineDown(4) = leftstationPt(1)
                                HLineDown(5) = leftstationPt(2)
                                HLineDown(6) = rightstationPt(0)
                                HLineDown(7) = rightstationPt(1)
                                HLineDown(8) = rightstationPt(2)
                                HLineDown(9) = TextPt(0)
                                HLineDown(10) = TextPt(1)
                                HLineDown(11) = TextPt(2)
                                ExPL2 = ThisDrawing.PaperSpace.AddPolyline(HLineDown)
                            End If
                            ExPL2.color = ACAD_COLOR.acByLayer
                            ExPL2.Layer = Trim(SurfFeatureLst(6, SurfFeatureNo).ToString())
                            ExPL2.SetXData(pointData, valueData)
                        Else
                            ReDim HLine(5)
                            HLine(0) = UpPt(0)
                            HLine(1) = UpPt(1)
                            HLine(2) = UpPt(2)
                            If SurfFeatureLst(8, SurfFeatureNo) > 0 Then
                                HLine(3) = TextPt(0)
                                HLine(4) = TextPt(1)
                                HLine(5) = TextPt(2)
                            Else
                                HLine(3) = DownPt(0)
                                HLine(4) = DownPt(1)
                                HLine(5) = DownPt(2)
                            End If
                            ExPL1 = ThisDrawing.PaperSpace.AddPolyline(HLine)
                            ExPL1.color = ACAD_COLOR.acByLayer
                            ExPL1.Layer = Trim(SurfFeatureLst(6, SurfFeatureNo).ToString())
                            ExPL1.SetXData(pointData, valueData)
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            ' Any failure, such as a malformed symbol string or a drawing call that throws, is
            ' reported in an application-modal message box, and the call ends.
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal)
        End Try

    End Function
End Class
