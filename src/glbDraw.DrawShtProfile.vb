' Draws one sheet's profile line into paper space and places it inside the sheet's profile band,
' then optionally labels the first elevation and adds a leader naming the surface. Settings are
' read first, a text style and layer are prepared, and the active drawing is fetched again before
' any geometry is made. The method then calls glbu1.ConvertShtProfile3Pt and uses the shared
' plinepts array. It builds a polyline from that array and moves its first vertex to a point
' worked out from shtProfStPt, shtProfWidth, the sheet elevation limits glbShtMinEl/glbShtMaxEl
' and ActiveBorder.BdrProfH. The saved text style is put back once the profile and first-elevation
' text are drawn.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports Acsmgd = Autodesk.AutoCAD.ApplicationServices.Core

Partial Public Class glbDraw

    ''' <summary>
    ''' Sheet i's profile is drawn on layer lyr, starting at station stSta; shtProfPts(1, 0) is read
    ''' as the first profile elevation, and the Sht row supplies the sheet "scale". profName and
    ''' profIndex are used only when surface labelling is on.
    ''' </summary>
    Public Sub DrawShtProfile(ByRef lyr As String, ByRef stSta As Double, ByRef endSta As Double, ByRef i As Integer, ByVal shtProfPts(,) As Double, ByVal TDist As Double, ByVal Sht As DataRow, Optional profName As String = "", Optional profIndex As Long = 0) '22.04
        Dim Util As New BSD_Cmath
        Dim eplinesht As AcadPolyline
        Dim profLayer As Object, ptCount As Integer, n(2) As Double, mpl(2) As Double, MinElev As Double, zScale As Double
        Dim HProfSc As Object, VerProfSc As Object, LayerP As Object, TextMessage As String, Elevmp1 As Object, text As AcadText
        Dim Direction As Boolean, MLTextHeight As Double, vsp As Double, hsp As Double
        ' XData group codes: 1001 holds the registered application name and 1000 holds strings;
        ' the same four values tag both the polyline and the first-elevation text.
        Dim xDat(3) As Short, xVal(3) As Object
        Dim SmoothMP As Boolean, ProfStyle As String, LabelSurface As Boolean
        Dim CurrentTextStyle As Object, FontFilePath As String, AddTextStyle As AcadTextStyle
        Dim ShowFirstElev As Boolean, j As Short
        Dim ElevationPrec As String, zdim As String, PROFfont As String
        Dim zHShtProfVal As Object

        ' 0.08 is the elevation text height unless a custom style replaces it; it is multiplied by
        ' zRndNum when the text is placed.
        Dim TextStyleHeight As Double = 0.08, TextStyleName As String = ""
        Dim LRotN As Double, DimLead As Double
        Dim sngWrap As Boolean, i2 As Integer

        Dim ElevTextStyle As BSD_TextStyle = New BSD_TextStyle
        Dim ProfNameTextStyle As BSD_TextStyle = New BSD_TextStyle
        xDat(0) = 1001
        xVal(0) = "AD_SHT032404PROFBAND"
        xDat(1) = 1000
        xVal(1) = DwgDB
        xDat(2) = 1000
        xVal(2) = alignID
        xDat(3) = 1000
        xVal(3) = i 'the sheet number

        Dim Just As AcAlignment, LayerColor As String, LayerD As String
        Dim zRndNum As Double, ElevTextStyleInt As Integer
        Dim TextStyleStyle As String, TextJust As String
        Dim ProfNameTextStyleInt As Integer, ElevRange As Double
        Dim zRHShtProfVal As Integer, ElevGrid1 As Integer
        Dim ElevGrid1B As Double

        ' Each setting falls back to the given default, so a fresh setup uses a 200 vertical and
        ' 400 horizontal scale, which gives a vertical exaggeration of 2.
        VerProfSc = US.GetSettings("AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
        HProfSc = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")
        LayerP = US.GetSettings("AlignmentDB", "ProfExtract", "GridStaLayer", "PROFILE-TEXT", "<DEFAULT>", "<NA>")
        Direction = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        MLTextHeight = US.GetSettings("AlignmentDB", "ProfExtract", "MLProfText", US.Default_FontHeight, "<DEFAULT>", "<NA>")
        vsp = US.GetSettings("AlignmentDB", "ProfExtract", "VSpace", "10.0", "<DEFAULT>", "<NA>")
        hsp = US.GetSettings("AlignmentDB", "ProfExtract", "HSpace", "10.0", "<DEFAULT>", "<NA>")
        SmoothMP = US.GetSettings("AlignmentDB", "ProfExtract", "Smooth", False, "<DEFAULT>", "<NA>")
        ProfStyle = US.GetSettings("AlignmentDB", "ProfileStyle", "Style", "ProfileTEXT", "<DEFAULT>", "<NA>")
        PROFfont = US.GetSettings("AlignmentDB", "ProfileStyle", "PROFFont", "Romans", "<DEFAULT>", "<NA>")
        ShowFirstElev = US.GetSettings("AlignmentDB", "ProfExtract", "ShowFirstElevValues", False, "<DEFAULT>", "<NA>")
        ElevationPrec = US.GetSettings("AlignmentDB", "ProfExtract", "ElevationPrec", "0", "<DEFAULT>", "<NA>")
        LabelSurface = US.GetSettings("AlignmentDB", "ProfExtract", "LabelSurface", False, "<DEFAULT>", "<NA>")

        zdim = "0"
        ' With viewport scaling on, paper sizes are multiplied by the sheet scale; otherwise model
        ' distances are divided by it further down.
        If bViewportScale Then
            zRndNum = Sht("scale")
        Else
            zRndNum = 1
        End If

        ' Builds the Format mask from the precision setting, so "2" gives "0.00" and "0" leaves
        ' "0" with no decimals.
        For j = 0 To CShort(ElevationPrec) - 1
            If j = 0 Then zdim = "0."
            zdim = zdim & "0"
        Next

        'Saving current textstyle to put back after extraction is complete
        CurrentTextStyle = ThisDrawing.GetVariable("textstyle")

        ElevTextStyleInt = US.GetSettings("AlignmentDB", "ProfExtract", "ElevationTextStyle", -1, "<DEFAULT>", "<NA>")

        ' A positive index picks a stored text style, which supplies its name, layer, colour,
        ' height, font and justification; any other value falls through to the built-in "PROFTEXT"
        ' style.
        If ElevTextStyleInt > 0 Then 'custom Text Style
            ElevTextStyle = GetTextStyle(ElevTextStyleInt)
            If IsNothing(ElevTextStyle) = False Then
                TextStyleName = ElevTextStyle.Name
                LayerD = ElevTextStyle.Layer
                LayerColor = ElevTextStyle.Color
                LRotN = ElevTextStyle.Angle
                TextStyleHeight = ElevTextStyle.Height
                PROFfont = ElevTextStyle.Font
                TextJust = ElevTextStyle.Just
                DimLead = ElevTextStyle.Offset
                i2 = ElevTextStyle.Chars
                sngWrap = ElevTextStyle.Wrap
                TextStyleStyle = ElevTextStyle.Style
                If TextStyleStyle = "" Then TextStyleStyle = "desc"

                AddTextStyle = ThisDrawing.TextStyles.Add(TextStyleName)

                ' A font name without an extension is taken as a shape font, so "Romans" becomes
                ' "romans.shx".
                If InStr(1, PROFfont, ".", vbTextCompare) = 0 Then PROFfont = PROFfont & ".shx" 'add .shx type for romans

                PROFfont = StrConv(PROFfont, vbLowerCase)
                ' A bare TrueType name is resolved to the Windows font folder, so "arial.ttf"
                ' becomes windir\Fonts\arial.ttf.
                If PROFfont.EndsWith(".ttf") Then
                    If Not PROFfont.Contains("\") Then
                        Try
                            PROFfont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & PROFfont
                        Catch ex As Exception
                            MsgBox("Font not found!", MsgBoxStyle.Information, "Profile")
                            Exit Sub
                        End Try
                    End If
                End If

                FontFilePath = PROFfont
                ' An invalid font file raises a COM error here, and the method then stops before
                ' anything is drawn.
                Try
                    AddTextStyle.fontFile = FontFilePath
                    ThisDrawing.ActiveTextStyle = AddTextStyle
                Catch ex As COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & TextStyleName & "'", MsgBoxStyle.Information, "Profile")
                    Exit Sub
                End Try

                Dim AddLayer As AcadLayer = ThisDrawing.Layers.Add(Trim(LayerD))
                SetTextStyleColor(AddLayer, LayerColor)
            End If
        Else
            ' The default branch sets no layer or justification, so LayerD stays Nothing and the
            ' text keeps the current layer.
            Just = AcAlignment.acAlignmentLeft
            TextStyleName = "PROFTEXT"
            AddTextStyle = ThisDrawing.TextStyles.Add(TextStyleName)

            If InStr(1, PROFfont, ".", vbTextCompare) = 0 Then PROFfont = PROFfont & ".shx" 'add .shx type for romans

            PROFfont = StrConv(PROFfont, vbLowerCase)
            If PROFfont.EndsWith(".ttf") Then
                If Not PROFfont.Contains("\") Then
                    Try
                        PROFfont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & PROFfont
                    Catch ex As Exception
                        MsgBox("Font not found!", MsgBoxStyle.Information, "Profile Band")
                        Exit Sub
                    End Try
                End If
            End If

            FontFilePath = PROFfont
            Try
                AddTextStyle.fontFile = FontFilePath
                ThisDrawing.ActiveTextStyle = AddTextStyle
            Catch ex As COMException
                MsgBox(ex.Message & "! Please check Font of Text Style '" & TextStyleName & "'", MsgBoxStyle.Information, "Profile")
                Exit Sub
            End Try
        End If

        ' TextJust is only filled by a custom style; otherwise left alignment is used.
        Just = GetAcadTextAlignment(TextJust, AcAlignment.acAlignmentLeft)

        ProfNameTextStyleInt = US.GetSettings("AlignmentDB", "ProfExtract", "ProfileNameTextStyle", -1, "<DEFAULT>", "<NA>")

        ' The active drawing is fetched again before drawing, and the method ends with a message
        ' if no drawing is open.
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Acsmgd.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Sub
        End Try

        ' zScale is the vertical exaggeration, horizontal over vertical scale; for example 400 /
        ' 200 = 2. Without viewport scaling it is also divided by the sheet scale, so a scale of
        ' 40 gives 0.05.
        If bViewportScale Then
            If CDbl(VerProfSc) > 0 Then zScale = CDbl(HProfSc) / CDbl(VerProfSc)
            If zScale <= 0 Then zScale = 1
        Else
            If CDbl(VerProfSc) > 0 Then zScale = CDbl(HProfSc) / CDbl(VerProfSc) / CDbl(Sht("scale"))
            If zScale <= 0 Then zScale = 1 / CDbl(Sht("scale"))
        End If

        ' Layers.Add returns the existing layer if it is already there; any COM failure is
        ' ignored.
        Try
            profLayer = ThisDrawing.Layers.Add(Trim(lyr))
        Catch ex As COMException
        End Try

        ptCount = glbu1.ConvertShtProfile3Pt()

        ' The polyline is drawn only when plinepts holds more than two values after the conversion
        ' call.
        If UBound(plinepts) > 1 Then     'Draw profiles
            eplinesht = ThisDrawing.PaperSpace.AddPolyline(plinepts)

            If BSD_Acad_Utilities.LayerExists(lyr) = False Then
                BSD_Acad_Utilities.CreateLayer(lyr, 0, "Continuous")
            End If
            eplinesht.Layer = Trim(lyr)

            Dim profLyrObj As LayerTableRecord

            If BSD_Acad_Utilities.DoesLayerExist(Trim(lyr)) Then profLyrObj = BSD_Acad_Utilities.GetLayerByName(Trim(lyr))

            ' The first vertex is the anchor that Move later shifts onto the computed band
            ' position.
            n(0) = plinepts(0)
            n(1) = plinepts(1)
            n(2) = 0

            Dim deltaStaX As Object

            ' deltaStaX is the first vertex's x offset from the sheet start station, in the same
            ' units as the drawing.
            If bViewportScale Then
                deltaStaX = n(0) - stSta
            Else
                deltaStaX = n(0) - stSta / CDbl(Sht("scale"))
            End If

            ' The elevation span is rounded to hundreds at vertical scales of 1000 or more and to
            ' tens below that. Math.Round rounds halves to even, so 537 − 482 = 55 → 5.5 → 6 → 60.
            If CDbl(VerProfSc) >= 1000 Then
                MinElev = shtProfPts(1, 0) - Int(glbShtMinEl * 0.01) * 100
                ElevRange = Math.Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
            Else
                MinElev = shtProfPts(1, 0) - Int(glbShtMinEl * 0.1) * 10
                ElevRange = Math.Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
            End If

            If ProjUnits = 1 Or ProjUnits = 4 Then
                If CDbl(VerProfSc) >= 1000 Then
                    MinElev = shtProfPts(1, 0) - Int(glbShtMinEl * 0.01) * 100
                    ElevRange = Math.Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
                Else
                    MinElev = shtProfPts(1, 0) - Int(glbShtMinEl * 0.1) * 10
                    ElevRange = Math.Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
                End If
            End If

            ' When Direction is off, x is measured back from the band's right edge, which mirrors
            ' the profile horizontally.
            If Not Direction Then
                If bViewportScale Then
                    mpl(0) = shtProfWidth + shtProfStPt(0) - deltaStaX
                Else
                    mpl(0) = shtProfWidth / CDbl(Sht("scale")) + shtProfStPt(0) - deltaStaX
                End If
            Else
                mpl(0) = shtProfStPt(0) + deltaStaX
            End If

            ' Band height in paper units, scaled to model size when viewport scaling is on.
            zHShtProfVal = ActiveBorder.BdrProfH * zRndNum
            ' Converts band height into elevation units rounded to tens. For example, height 4 ×
            ' scale 40 = 160; 160 / zScale 2 = 80.
            zRHShtProfVal = Math.Round(Fix(zHShtProfVal / zScale) * 0.1) * 10
            ' Spare elevation room in the band once the profile span is taken out; for example 80
            ' − 60 = 20.
            ElevGrid1 = zRHShtProfVal - ElevRange
            ' Half of the spare room goes below the lowest point: (482 − 10) × 0.1 = 47.2 → 47 →
            ' 470 is the band's base elevation.
            ElevGrid1B = Math.Round((Math.Round(glbShtMinEl) - ElevGrid1 * 0.5) * 0.1) * 10
            ' If the profile is taller than the band, the spare room is negative and the base
            ' rises above the minimum, so the base is clamped down to the tens below it; for
            ' example 482 → 480.
            If ElevGrid1B > glbShtMinEl Then
                ElevGrid1B = Math.Floor(glbShtMinEl * 0.1) * 10
            End If

            ' With a base of 470, a first elevation of 490 and zScale 2, the start sits 40 units
            ' above the band origin.
            mpl(1) = shtProfStPt(1) + (shtProfPts(1, 0) - ElevGrid1B) * zScale
            mpl(2) = 0

            ' Moving from the first vertex to mpl shifts the whole polyline, so every vertex keeps
            ' its position relative to the start.
            eplinesht.Move(n, mpl)

            eplinesht.SetXData(xDat, xVal)

            ' Spline smoothing applies only when plinepts has more than twelve values, which is
            ' more than four xyz vertices.
            If SmoothMP And UBound(plinepts) > 11 Then
                eplinesht.Type = AcPolylineType.acQuadSplinePoly
            End If
            eplinesht.Update()
            eplinesht = Nothing

            If Not Direction Then
                If bViewportScale Then
                    Elevmp1 = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth)
                Else
                    Elevmp1 = BSD_Acad_Utilities.PolarPoint(shtProfStPt, 0, shtProfWidth / CDbl(Sht("scale")))
                End If
            Else
                Elevmp1 = BSD_Acad_Utilities.PolarPoint(shtProfStPt, BSD_Cmath.D2R(180), MLTextHeight * 0.25 * zRndNum)
            End If
            text = Nothing

            Elevmp1 = BSD_Acad_Utilities.PolarPoint(shtProfStPt, BSD_Cmath.D2R(90), 0) 'begin text at Elev pt

            ' The first-elevation label is placed at the moved start point mpl, so it lines up
            ' with the profile's first vertex.
            If ShowFirstElev Then
                TextMessage = Format(shtProfPts(1, 0), zdim)
                text = ThisDrawing.PaperSpace.AddText(TextMessage, mpl, TextStyleHeight * zRndNum)
                ' LayerD is only set by a custom style; otherwise the text stays on the current
                ' layer.
                If Not IsNothing(LayerD) Then
                    text.Layer = LayerD
                End If
                If TextStyleName <> "" Then
                    text.StyleName = TextStyleName
                End If
                If Not IsNothing(ElevTextStyle) Then text.ObliqueAngle = BSD_Cmath.D2R(ElevTextStyle.Oblique)

                text.SetXData(xDat, xVal)
                text.Update()
            End If

            ' Restores the text style saved before drawing.
            ThisDrawing.SetVariable("textstyle", CurrentTextStyle)

            ' Adds a leader from the profile start to a point offset by profIndex. Only indexes 0,
            ' 1, 2 and 4 set the end point P00, and each offset is a fraction of the band height.
            If LabelSurface Then
                Dim sGrdText As String = profName

                Dim pPts() As Double = {mpl(0), mpl(1), 0}

                Dim P00 As Object

                If profIndex = 0 Then 'top left corner
                    P00 = BSD_Acad_Utilities.PolarPoint(pPts, BSD_Cmath.D2R(0), ActiveBorder.BdrProfH * 0.15 * zRndNum)
                    P00 = BSD_Acad_Utilities.PolarPoint(P00, BSD_Cmath.D2R(90), ActiveBorder.BdrProfH * 0.15 * zRndNum)
                ElseIf profIndex = 1 Then 'bottom right corner
                    P00 = BSD_Acad_Utilities.PolarPoint(pPts, BSD_Cmath.D2R(0), ActiveBorder.BdrProfH * 0.15 * zRndNum)
                    P00 = BSD_Acad_Utilities.PolarPoint(P00, BSD_Cmath.D2R(-90), ActiveBorder.BdrProfH * 0.15 * zRndNum)
                ElseIf profIndex = 2 Then 'top right corner
                    P00 = BSD_Acad_Utilities.PolarPoint(pPts, BSD_Cmath.D2R(0), ActiveBorder.BdrProfH * 0.25 * zRndNum)
                    P00 = BSD_Acad_Utilities.PolarPoint(P00, BSD_Cmath.D2R(+45), ActiveBorder.BdrProfH * 0.25 * zRndNum)
                ElseIf profIndex = 4 Then 'bottom left corner
                    P00 = BSD_Acad_Utilities.PolarPoint(pPts, BSD_Cmath.D2R(0), ActiveBorder.BdrProfH * 0.3 * zRndNum)
                    P00 = BSD_Acad_Utilities.PolarPoint(P00, BSD_Cmath.D2R(-135), ActiveBorder.BdrProfH * 0.3 * zRndNum)
                End If
                ' The app name is registered before the leader's XData is built. That XData
                ' carries the database and alignment but no sheet number.
                BSD_Acad_Utilities.AddRegAppTableRec("AD_SHT032404PROFBAND")
                Dim xDataRb As New ResultBuffer
                xDataRb.Add(New TypedValue(1001, "AD_SHT032404PROFBAND"))
                xDataRb.Add(New TypedValue(1000, DwgDB))
                xDataRb.Add(New TypedValue(1000, alignID))

                'New Way of Drawing the Profile Text and the Leader
                DrawPSAnnotationLeader(pPts, P00, sGrdText, ProfNameTextStyleInt, False, zRndNum, xDataRb, False)
            End If
        End If
    End Sub

End Class
