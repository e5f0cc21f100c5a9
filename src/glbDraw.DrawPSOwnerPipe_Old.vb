' Draws one sheet's property ownership band into the active drawing. It reads the band settings,
' then locates the band origin from X, Y, the active border and the flow direction. For each
' configured row it loads that row's property segments into the shared Skyline_Globals lists with
' readPropLoc_Old. It then walks along the band drawing a divider at every segment boundary and
' centring the row's text in each segment, optionally wrapped and enclosed in a bubble; the top
' row also gets rotated station or milepost labels at each boundary. Every entity carries the same
' extended data, and the Finally of the drawing block closes the global database connection if it
' is open.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports BSD_Acad_Utilities
Imports BSD_Cmath
Imports BSD_Database
Imports ADODB
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Windows.Forms

Partial Public Class glbDraw

#Region "Other complex Drawing Functions"
    ''' <summary>
    ''' X and Y are the sheet reference point and dist the horizontal span that is halved around it.
    ''' i is the sheet's column index, compared with 0 and with the last column of
    ''' Skyline_Globals.shtStas, and written into the extended data. shtrow must supply Beg_sta,
    ''' end_sta, beg_staeq, end_staeq, SheetNo and Scale. SF is ByRef, so forcing it to 1 further
    ''' down is visible to the caller.
    ''' </summary>
    Public Sub DrawPSOwnerPipe_Old(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByVal shtrow As DataRow)
        Dim oLine As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        Dim oText As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        Dim layer As String
        Dim ang As Double = 0
        Dim radius As Double = 0
        Dim circleLayer As String
        Dim bDrawCircle As Boolean = True
        Dim bUppercase As Boolean = True
        Dim bFlowLR As Boolean = True
        Dim NoLines As Integer = 0
        Dim ownstr As String = ""
        Dim TextStyle As BSD_TextStyle = Nothing
        Dim ownTextStyle As Integer = -1
        Dim halfseg As Double = 0
        Dim pl1 As Autodesk.AutoCAD.Geometry.Point3d
        Dim minpt As Autodesk.AutoCAD.Geometry.Point3d
        Dim maxpt As Autodesk.AutoCAD.Geometry.Point3d
        Dim ownerMinLength As Double
        Dim stastr As String = ""
        Dim psrho As Autodesk.AutoCAD.Geometry.Point3d
        Dim curpt As Autodesk.AutoCAD.Geometry.Point3d
        Dim textptsta As Autodesk.AutoCAD.Geometry.Point3d
        Dim x1 As Double
        Dim textptrho As Autodesk.AutoCAD.Geometry.Point3d
        Dim stasegstart As Autodesk.AutoCAD.Geometry.Point3d
        Dim bShowSta As Boolean = True
        Dim LineStr As String = ""
        Dim ownstaprec As Integer = 0
        Dim ownTextStyleObj As BSD_TextStyle = Nothing
        Dim ownerTextStyle As Integer = -1
        Dim bUlineOwn As Boolean = False
        Dim tlength As Double = 0
        Dim bWrapText As Boolean = False
        Dim txtheight As Double
        Dim bOwnUseMp As Boolean = False
        Dim MpPfx As String = ""
        Dim MpSfx As String = ""
        Dim show_stationing As Boolean
        Dim owner_sta_font As String
        Dim acadTextAlignmentPt As AttachmentPoint
        Dim ownerTextAlignmentPt As AttachmentPoint
        Dim linestyle As AcadTextStyle
        Dim ownerPfxStr As String = ""
        Dim ownerSffxStr As String = ""
        Dim circ As AcadCircle

        ' This result buffer is passed to every DrawLine, DrawText and DrawPlineCircle call below.
        ' As a result, each band entity is tagged with the same application name, drawing
        ' database, alignment ID and sheet index.
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(1001, "AD_SHT032404OWNERBAND"))
        rb.Add(New TypedValue(1000, Skyline_Globals.DwgDB))
        rb.Add(New TypedValue(1000, Skyline_Globals.alignID))
        rb.Add(New TypedValue(1000, i))
        Dim ent As Entity
        Try
            ' AutoCAD only accepts extended data under a registered application name, so the name
            ' is registered before any entity receives rb.
            BSD_Acad_Utilities.AddRegAppTableRec("AD_SHT032404OWNERBAND")

            ' Unit defaults are switched to metric before any setting is read, so the fallback
            ' values returned by GetSettings match the project units.
            If Skyline_Globals.ProjUnits = UnitType.Metric_m Or Skyline_Globals.ProjUnits = UnitType.Metric_mm Then
                Skyline_Globals.US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
            End If
            If Skyline_Globals.globalDbs.State = ObjectStateEnum.adStateClosed Then Skyline_Globals.globalDbs.Open(Skyline_Globals.DwgDB)
            'Get Settings for Owner Band
            bUppercase = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Upper", False, "<DEFAULT>", "<NA>"))
            bFlowLR = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>"))
            ownerMinLength = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "MinLength", 0.0, "<DEFAULT>", "<NA>")
            bShowSta = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "DisplaySta", False, "<DEFAULT>", "<NA>"))
            ' The precision is stored in the shared global and then turned into a numeric format
            ' string by SetStaformat, with milepost formatting when bOwnUseMp is set.
            Skyline_Globals.staprecision = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "StationPrec", "0", "<DEFAULT>", "<NA>")
            ' txtheight actually holds the VerticalGap setting. It is only used as the extra
            ' upward shift applied to station labels.
            txtheight = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "VerticalGap", 0.0, "<DEFAULT>", "<NA>")
            bWrapText = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "WrapOwnerName", False, "<DEFAULT>", "<NA>"))
            bOwnUseMp = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "UseMP", False, "<DEFAULT>", "<NA>"))
            show_stationing = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "Stations", False, "<DEFAULT>", "<NA>"))
            owner_sta_font = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "OwnerStaFont", "Romans", "<DEFAULT>", "<NA>"))
            If bOwnUseMp Then
                MpPfx = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "UseMPPrefix", "MP", "<DEFAULT>", "<NA>"))
                MpSfx = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "UseMPSuffix", "", "<DEFAULT>", "<NA>"))
            End If
            stastr = glbu1.SetStaformat(bOwnUseMp, CInt(Skyline_Globals.staprecision))
            NoLines = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "NoLines", "0", "<DEFAULT>", "<NA>")
            ' A row count of zero stops the method before any geometry is drawn, and before
            ' tlength would be computed as 1 divided by zero.
            If NoLines = 0 Then
                glbu1.Write_Error_Log("Ownership Band not drawn - number of rows to draw is set to 0.", 0, 0)
                Exit Sub
            End If
            ownTextStyle = CInt(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyStations", "OwnershipStationTextStyle", -1, "<DEFAULT>", "<NA>"))
            ' With an index of zero or less, ownTextStyleObj stays Nothing and the case is only
            ' logged. The result of CreateTextStyle then decides whether drawing continues.
            If ownTextStyle > 0 Then
                ownTextStyleObj = GetTextStyle(ownTextStyle)
            Else
                glbu1.Write_Error_Log("No Text Style selected for Ownership Station.", 0, 0)
            End If
            If BSD_Acad_Utilities.CreateTextStyle(ownTextStyleObj, SF, True) = Nothing Then
                Exit Sub
            End If
            ' Dividers and station labels use the owner station style's layer, so that layer is
            ' created with the style's colour when it does not yet exist.
            If BSD_Acad_Utilities.DoesLayerExist(ownTextStyleObj.Layer) = False Then BSD_Acad_Utilities.CreateLayer(ownTextStyleObj.Layer, CInt(ownTextStyleObj.Color), "Continuous")

            ' Station labels use this attachment point, derived from the owner station style's
            ' justification. Owner text gets its own point from each row's style further down.
            acadTextAlignmentPt = BSD_Acad_Utilities.GetAcadTextAlignment(ownTextStyleObj.Just, AttachmentPoint.BottomLeft)

        Catch ex As System.Exception
            ' With a debugger attached, execution breaks instead of logging. Either way the method
            ' returns without drawing anything.
            If Debugger.IsAttached Then Debugger.Break() Else glbu1.Write_Error_Log("Unable to retrieve Ownership band settings. Please check error log.", 0, 0)

            Exit Sub
        End Try
        ' Without viewport scaling the paper units are used as they are. Station distances are
        ' then divided by GroupScale or the sheet Scale further down instead of being multiplied
        ' by SF.
        If Skyline_Globals.bViewportScale = False Then
            SF = 1
        End If
        Try
            'get coordinates of top title block and transform according to location, scale and drawing product
            psrho = BSD_Acad_Utilities.PolarPoint(New Point3d({X, Y, 0}), 0, (Skyline_Globals.ActiveBorder.BdrDrwL * 0.5 + Skyline_Globals.ActiveBorder.BdrDrwXD) * SF)

            ' For right-to-left flow, ang is 180 degrees and the start moves right by dist/2. For
            ' left-to-right flow, ang is 0 and the start moves left by dist/2; dist 20 gives a
            ' 10-unit shift. The first and last sheets are then pulled inward by half of GroupBeg
            ' or GroupEnd.
            If bFlowLR = False Then
                ang = BSD_Cmath.D2R(180)
                psrho = BSD_Acad_Utilities.PolarPoint(psrho, 0, (dist * 0.5))
                If i = 0 Then
                    psrho = BSD_Acad_Utilities.PolarPoint(psrho, (ang), Skyline_Globals.GroupBeg * 0.5)
                ElseIf i = UBound(Skyline_Globals.shtStas, 2) Then
                    psrho = BSD_Acad_Utilities.PolarPoint(psrho, 0, Skyline_Globals.GroupEnd * 0.5)
                End If
            Else
                ang = 0
                psrho = BSD_Acad_Utilities.PolarPoint(psrho, BSD_Cmath.D2R(180), (dist * 0.5))
                If i = 0 Then
                    psrho = BSD_Acad_Utilities.PolarPoint(psrho, 0, Skyline_Globals.GroupBeg * 0.5)
                ElseIf i = UBound(Skyline_Globals.shtStas, 2) Then
                    psrho = BSD_Acad_Utilities.PolarPoint(psrho, BSD_Cmath.D2R(180), Skyline_Globals.GroupEnd * 0.5)
                End If
            End If
            ' tlength is the height of one band row. For example, BdrPropH 1.2 with 3 rows gives
            ' 0.4, which is scaled by SF wherever it is used.
            tlength = 1 / NoLines * Skyline_Globals.ActiveBorder.BdrPropH

            ' curpt starts at the vertical centre of the top row. With BdrPropH 1.2, BdrPropYD 0.5
            ' and tlength 0.4, that is 1.5 units above psrho. pl1 stays at psrho's height and
            ' tracks the same horizontal position for station labels.
            curpt = BSD_Acad_Utilities.PolarPoint(psrho, BSD_Cmath.D2R(90), ((Skyline_Globals.ActiveBorder.BdrPropH + Skyline_Globals.ActiveBorder.BdrPropYD - tlength * 0.5)) * SF)
            pl1 = BSD_Acad_Utilities.PolarPoint(psrho, 0, 0)
            Dim cskip As String = ""
            For j As Integer = 0 To NoLines - 1
                ' The Line1, Line2 and later settings name the property field shown in each row.
                ' The value is passed to readPropLoc_Old and later compared with "OwnerName" to
                ' allow wrapping.
                LineStr = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Line" & j + 1, "", "<DEFAULT>", "<NA>"))

                ' readPropLoc_Old fills PropStasLst, PropEqStasLst and PropDescLst for the sheet's
                ' station range. A result below 1 ends all remaining rows, not just this one, and
                ' the Finally still runs.
                If glbu1.readPropLoc_Old(LineStr, CDbl(shtrow("Beg_sta")), CDbl(shtrow("end_sta")), CDbl(shtrow("beg_staeq")), CDbl(shtrow("end_staeq"))) < 1 Then
                    glbu1.Write_Error_Log("No Property Data to Display in Sheet " & CInt(shtrow("SheetNo")), 0, 0)
                    Exit For
                End If
                ' Row 0 of column 0 in PropStasLst is the first segment's start station. If it
                ' lies past the sheet's begin station, both points move forward by the gap. For
                ' example, 1050 against 1000 with GroupScale 50 moves 1 unit without viewport
                ' scaling, or 50 units with it.
                If Skyline_Globals.PropStasLst(0, 0) > CDbl(shtrow("Beg_sta")) Then
                    If Skyline_Globals.bViewportScale = False Then
                        curpt = BSD_Acad_Utilities.PolarPoint(curpt, ang, (Skyline_Globals.PropStasLst(0, 0) - CDbl(shtrow("Beg_sta"))) / Skyline_Globals.GroupScale)
                        pl1 = BSD_Acad_Utilities.PolarPoint(pl1, ang, (Skyline_Globals.PropStasLst(0, 0) - CDbl(shtrow("Beg_sta"))) / Skyline_Globals.GroupScale)
                    Else
                        curpt = BSD_Acad_Utilities.PolarPoint(curpt, ang, (Skyline_Globals.PropStasLst(0, 0) - CDbl(shtrow("Beg_sta"))))
                        pl1 = BSD_Acad_Utilities.PolarPoint(pl1, ang, (Skyline_Globals.PropStasLst(0, 0) - CDbl(shtrow("Beg_sta"))))
                    End If
                End If
                'offset for length of band - right side 
                textptsta = BSD_Acad_Utilities.PolarPoint(curpt, BSD_Cmath.D2R(90), (tlength * 0.5) * SF)
                ' The divider is a vertical line of height tlength*SF centred on curpt. This first
                ' one marks where the band begins; the returned object is not kept.
                textptrho = BSD_Acad_Utilities.PolarPoint(curpt, BSD_Cmath.D2R(270), (tlength * 0.5 * SF))
                'Offset for length of band - right side
                oLine = BSD_Acad_Utilities.DrawLine(textptrho, textptsta, ownTextStyleObj.Layer, rb, False)
                oLine = Nothing
                If j = 0 Then
                    'top band - draw stationing, offset in Y for length of band and text height
                    If bShowSta Then
                        'Offset for band length, then offset for desired gap between text and top of band, then offset for 
                        stasegstart = BSD_Acad_Utilities.PolarPoint(pl1, BSD_Cmath.D2R(90), Skyline_Globals.ActiveBorder.BdrPropYD * SF)
                        ' The label position is built from pl1 in steps: up by the band's Y
                        ' offset, then a quarter text height along 135 degrees. Text height 0.1,
                        ' for example, gives about 0.018 up and 0.018 left. It then rises by the
                        ' VerticalGap setting and shifts left by the style's Offset.
                        stasegstart = BSD_Acad_Utilities.PolarPoint(stasegstart, BSD_Cmath.D2R(135), CDbl(ownTextStyleObj.Height) * 0.25 * SF)
                        stasegstart = BSD_Acad_Utilities.ShiftYAtPoint(stasegstart, txtheight * SF)
                        stasegstart = BSD_Acad_Utilities.ShiftXAtPoint(stasegstart, -(CDbl(ownTextStyleObj.Offset) * SF))
                        x1 = shtrow("beg_sta")
                        Dim begsta As String
                        ' show_stationing selects raw stations, and otherwise equation stations
                        ' are used. Milepost formatting then replaces the plain format with prefix
                        ' and suffix added. The text is drawn rotated 90 degrees.
                        begsta = Format(If(show_stationing, Skyline_Globals.PropStasLst(0, 0), Skyline_Globals.PropEqStasLst(0, 0)), stastr)
                        If bOwnUseMp Then
                            begsta = MpPfx & glbu1.FormatStrMP(If(show_stationing, Skyline_Globals.PropStasLst(0, 0), Skyline_Globals.PropEqStasLst(0, 0)), stastr, False, "", False) & MpSfx
                        End If
                        oText = BSD_Acad_Utilities.DrawText(stasegstart, (begsta), False, ownTextStyleObj, SF, rb, BSD_Cmath.D2R(90), acadTextAlignmentPt)
                        oText = Nothing
                    End If
                End If
                ' Each row can name its own bubble layer. A single space counts as unset and falls
                ' back to OwnerBandCircle, which is created with colour 0 if missing.
                circleLayer = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "LayerCircle" & j + 1, "OwnerBandCircle", "<DEFAULT>", "<NA>"))
                If circleLayer = " " Or IsDBNull(circleLayer) = True Then
                    circleLayer = "OwnerBandCircle"
                End If
                If BSD_Acad_Utilities.DoesLayerExist(circleLayer) = False Then BSD_Acad_Utilities.CreateLayer(circleLayer, 0, "Continuous")

                radius = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "BubbleRadius" & j + 1, 0.09, "<DEFAULT>", "<NA>")
                ' These per-row settings choose whether bubbles are drawn and which text style the
                ' row's descriptions use. Unlike the station style, this one is not checked for an
                ' index of zero or less.
                bDrawCircle = Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Circle" & j + 1, False, "<DEFAULT>", "<NA>")
                ownerTextStyle = CInt(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "OwnershipTextStyle" & j + 1, -1, "<DEFAULT>", "<NA>"))
                TextStyle = GetTextStyle(ownerTextStyle)
                'create text style ob.
                If BSD_Acad_Utilities.CreateTextStyle(TextStyle, SF, True) = Nothing Then
                    Exit Sub
                End If
                If BSD_Acad_Utilities.DoesLayerExist(circleLayer) = False Then BSD_Acad_Utilities.CreateLayer(circleLayer, CInt(TextStyle.Color), "Continuous")
                ownerTextAlignmentPt = BSD_Acad_Utilities.GetAcadTextAlignment(TextStyle.Just, AttachmentPoint.BottomLeft)
                ownerPfxStr = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Prefix" & j + 1, "", "<DEFAULT>", "<NA>"))
                ' A single space stored for the prefix or suffix is treated as empty text.
                If ownerPfxStr = " " Then
                    ownerPfxStr = ""
                End If
                ownerSffxStr = CStr(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Suffix" & j + 1, "", "<DEFAULT>", "<NA>"))
                If ownerSffxStr = " " Then
                    ownerSffxStr = ""
                End If
                bUlineOwn = CBool(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "Underline" & j + 1, False, "<DEFAULT>", "<NA>"))
                ' %%u is AutoCAD's underline toggle code. It is prepended to the row text, so it
                ' lands on the first word.
                If bUlineOwn Then
                    cskip = "%%u"
                Else
                    cskip = ""
                End If
                ' Each column k of PropStasLst is one segment. Row 1 is the segment's end station,
                ' used for labels, and row 2 is its length.
                For k As Integer = 0 To UBound(Skyline_Globals.PropStasLst, 2)
                    ' DoEvents keeps the application's windows responsive while long bands are
                    ' drawn.
                    System.Windows.Forms.Application.DoEvents()

                    ' halfseg is half the segment length in drawing units. For example, a length
                    ' of 200 on a sheet with Scale 50 gives 2 without viewport scaling.
                    If Skyline_Globals.bViewportScale = True Then
                        halfseg = Skyline_Globals.PropStasLst(2, k) * 0.5
                    Else
                        halfseg = (Skyline_Globals.PropStasLst(2, k) * 0.5) / CDbl(shtrow("Scale"))
                    End If
                    ' Moving half a segment places curpt at the segment centre for the text. The
                    ' second half-step after the text brings it to the segment's end boundary.
                    curpt = BSD_Acad_Utilities.PolarPoint(curpt, ang, halfseg)
                    pl1 = BSD_Acad_Utilities.PolarPoint(pl1, ang, halfseg)

                    ' Segments with an empty description get no text, but they still advance the
                    ' position and get their closing divider.
                    If Skyline_Globals.PropDescLst(0, k) <> "" Then
                        ownstr = UpperOpt(cskip & ownerPfxStr & Skyline_Globals.PropDescLst(0, k) & ownerSffxStr, bUppercase).Trim
                        'get actual text width as text may not fit into allocated space- 
                        Dim txtdbo As Autodesk.AutoCAD.DatabaseServices.DBObject = BSD_Acad_Utilities.GetActualTextWidth(ownstr, TextStyle, SF)
                        Dim txtobj As DBText = TryCast(txtdbo, DBText)
                        Dim actual_owner_text_length As Double
                        actual_owner_text_length = Math.Abs(DirectCast(txtobj, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds.Value.MaxPoint.X - DirectCast(txtobj, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds.Value.MinPoint.X)
                        '2) Check if acutal owner description text length is greater then the band length
                        Dim clletterlength As Double
                        ' Locking the active document allows its database to be changed from
                        ' outside a command context.
                        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        'The------------------needs to be locked 
                        Using docLock As DocumentLock = doc.LockDocument
                            Dim db As Database = doc.Database
                            Using tr As Transaction = db.TransactionManager.StartTransaction()
                                '-----------start transaction
                                'here we delete the temp object
                                ent = tr.GetObject(txtobj.Id, OpenMode.ForWrite)
                                'Here we delete the temp object (does not show the redraw)
                                ent.Erase()
                                'here we commit the transaction (issues to update)

                                tr.Commit()
                                ' The temporary text is gone, so the Catch below has nothing left
                                ' to erase.
                                ent = Nothing
                            End Using
                        End Using
                        ' clletterlength is the average character width. For example, 3.0 units
                        ' over 20 characters gives 0.15. It is used to estimate word and line
                        ' widths without measuring each one.
                        clletterlength = actual_owner_text_length / ownstr.Length
                        ' Wrapping happens only when the setting is on, the row shows OwnerName,
                        ' and the measured text is wider than the whole segment (halfseg*2).
                        If bWrapText = True AndAlso LineStr = "OwnerName" AndAlso actual_owner_text_length > (halfseg * 2) Then
                            Dim AddText As Object = curpt
                            Dim AttachPoint As Boolean = False
                            Dim ctotstr As String()
                            Dim strTitle As String = ownstr
                            Dim words() As String = strTitle.Split(" ")
                            Dim clinelenght As Double = 0
                            Dim clinemaxlength As Boolean = False
                            'Now We need to see if the phrase can be broken up into 2-sentances or 3 to arrive in acceptable string lenght

                            If words(0).Length * clletterlength >= (halfseg * 2) Then
                                clinelenght = 0
                                clinemaxlength = True
                            End If

                            ' This finds the smallest line count from 2 upward whose equal share
                            ' fits the segment. For example, width 5 in a 2-unit segment: 5/2 =
                            ' 2.5 is too wide, and 5/3 = 1.67 fits, so the target line width is
                            ' 1.67.
                            Dim wrapcounter As Integer = 2
                            Do While clinemaxlength = False
                                'if text length divided bt less desired string length then wrapcounter increases to 3,4,5 until reach smallest string but still larger then the main string
                                If actual_owner_text_length / wrapcounter > (halfseg * 2) Then
                                    wrapcounter += 1
                                Else
                                    'if text length divided bt less desired string length becomes equal then wrapcounter is set to lenght
                                    clinelenght = (actual_owner_text_length / wrapcounter)
                                    clinemaxlength = True
                                End If
                            Loop
                            ' ctotstr starts with one Nothing element. VB's & treats it as empty
                            ' text, so the first append yields just the word after Trim.
                            ReDim ctotstr(0)
                            Dim cstatecounter As Integer = 0
                            ' Words are packed greedily against the target width clinelenght.
                            ' Empty entries produced by repeated spaces are skipped.
                            For i2 As Integer = 0 To words.Count - 1 Step 1
                                If words(i2).Trim = "" Then
                                    Continue For
                                End If

                                ' At the second-to-last word, both remaining words are tried on
                                ' the current line against the full segment width. For example,
                                ' "SMITH JOHN A" at 0.15 per character is 12 × 0.15 = 1.8, which
                                ' fits a 2-unit segment and ends packing.
                                If i2 = words.Count - 2 Then

                                    If ((ctotstr(cstatecounter) & " " & words(i2) & " " & words(i2 + 1)).Length * clletterlength <= (halfseg * 2)) Then

                                        ctotstr(cstatecounter) = (ctotstr(cstatecounter) & " " & words(i2) & " " & words(i2 + 1))
                                        Exit For

                                    End If
                                End If

                                If (ctotstr(cstatecounter) & " " & words(i2)).Length * clletterlength <= clinelenght Then
                                    ctotstr(cstatecounter) = (ctotstr(cstatecounter) & " " & words(i2)).Trim
                                Else
                                    ' A word wider than the target starts a new line when the
                                    ' current one has text. Otherwise it takes the empty current
                                    ' line and opens the next slot only if more words follow.
                                    If words(i2).Length * clletterlength > clinelenght AndAlso ctotstr(cstatecounter) <> "" Then
                                        cstatecounter += 1
                                        ReDim Preserve ctotstr(cstatecounter)
                                        ctotstr(cstatecounter) = words(i2)
                                    ElseIf words(i2).Length * clletterlength > clinelenght Then
                                        ctotstr(cstatecounter) = words(i2)
                                        If i2 < words.Count - 1 Then
                                            cstatecounter += 1
                                            ReDim Preserve ctotstr(cstatecounter)
                                        End If
                                    Else
                                        cstatecounter += 1
                                        ReDim Preserve ctotstr(cstatecounter)
                                        ctotstr(cstatecounter) = words(i2)
                                    End If
                                End If
                            Next


                            ' Lines are drawn from last to first, each 1.5 text heights above the
                            ' previous one. The first line therefore ends up on top and the last
                            ' sits at the segment centre. The first line drawn sets the circle's
                            ' extents, and each line drawn after it widens them and raises their top.
                            Dim bFirstLine As Boolean = True
                            For i2 As Integer = ctotstr.Count - 1 To 0 Step -1
                                If i2 = 0 Then
                                    If IsNothing(ctotstr(i2)) = True Then
                                        Continue For
                                    End If
                                    oText = BSD_Acad_Utilities.DrawText(AddText, ctotstr(i2), False, TextStyle, SF, rb, 0, ownerTextAlignmentPt)


                                    Dim upper_sta_ext3 As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                    Dim upper_sta_ext As Extents3d = upper_sta_ext3.Value
                                    Dim upper_sta_ext3_max As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                    Dim upper_sta_ext_max As Extents3d = upper_sta_ext3_max.Value
                                    If bFirstLine Then
                                        minpt = upper_sta_ext.MinPoint
                                        maxpt = upper_sta_ext_max.MaxPoint
                                    Else
                                        minpt = BSD_Acad_Utilities.SetXAtPoint(minpt, Math.Min(minpt.X, upper_sta_ext.MinPoint.X))
                                        maxpt = BSD_Acad_Utilities.SetXAtPoint(maxpt, Math.Max(maxpt.X, upper_sta_ext_max.MaxPoint.X))
                                        maxpt = BSD_Acad_Utilities.SetYAtPoint(maxpt, upper_sta_ext_max.MaxPoint.Y)
                                    End If
                                Else
                                    If IsNothing(ctotstr(i2)) = True Then
                                        Continue For
                                    End If

                                    oText = BSD_Acad_Utilities.DrawText(AddText, cskip & ctotstr(i2), False, TextStyle, SF, rb, 0, ownerTextAlignmentPt)

                                    Dim upper_sta_ext3 As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                    Dim upper_sta_ext As Extents3d = upper_sta_ext3.Value
                                    Dim textmax As Point3d = upper_sta_ext.MaxPoint
                                    ' For the other lines, X widens in both directions, the lowest
                                    ' bottom is kept, and the top follows the current line.
                                    If bFirstLine Then
                                        minpt = upper_sta_ext.MinPoint
                                        maxpt = textmax
                                    End If
                                    If textmax.X > maxpt.X Then
                                        Dim upper_sta_ext3_max As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                        Dim upper_sta_ext_max As Extents3d = upper_sta_ext3_max.Value
                                        Dim upper_sta2_ptmax As Point3d = upper_sta_ext_max.MaxPoint
                                        maxpt = BSD_Acad_Utilities.SetXAtPoint(maxpt, upper_sta2_ptmax.X)
                                    End If
                                    Dim upper_sta_ext3_min As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                    Dim upper_sta_ext_min As Extents3d = upper_sta_ext3_min.Value
                                    Dim upper_sta2_ptmin As Point3d = upper_sta_ext_min.MinPoint

                                    minpt = BSD_Acad_Utilities.SetYAtPoint(minpt, Math.Min(minpt.Y, upper_sta2_ptmin.Y))
                                    ' Each line is drawn above the one before, so its top is the top so far.
                                    maxpt = BSD_Acad_Utilities.SetYAtPoint(maxpt, textmax.Y)
                                    Dim upper_sta_ext3min As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                    Dim upper_sta_extmin As Extents3d = upper_sta_ext3min.Value
                                    Dim textminX As Point3d = upper_sta_extmin.MinPoint
                                    If textminX.X < minpt.X Then
                                        Dim upper_sta_ext3_minx As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                        Dim upper_sta_ext_minx As Extents3d = upper_sta_ext3_minx.Value
                                        Dim upper_sta2_ptminx As Point3d = upper_sta_ext_minx.MinPoint

                                        minpt = BSD_Acad_Utilities.SetXAtPoint(minpt, upper_sta2_ptminx.X)

                                    End If

                                End If
                                bFirstLine = False

                                ' Each following line is drawn 1.5 text heights higher, scaled by
                                ' SF. The wrapped block therefore grows upward from the segment
                                ' centre.
                                AddText = BSD_Acad_Utilities.PolarPoint(AddText, BSD_Cmath.D2R(90), (CDbl(TextStyle.Height) * 1.5 * SF))

                            Next
                            ' DrawPlineCircle receives the collected box and the number of wrapped
                            ' slots, including any left empty.
                            If bDrawCircle = True Then BSD_Acad_Utilities.DrawPlineCircle(minpt, maxpt, circleLayer, rb, Nothing, "", False, ctotstr.Count)

                        Else
                            ' Unwrapped text is drawn at the segment centre. Its own bounds give
                            ' the box for a one-line bubble.
                            oText = BSD_Acad_Utilities.DrawText(curpt, ownstr, False, TextStyle, SF, rb, 0, ownerTextAlignmentPt)
                            If bDrawCircle = True Then

                                Dim upper_sta_ext3 As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                Dim upper_sta_ext As Extents3d = upper_sta_ext3.Value
                                minpt = upper_sta_ext.MinPoint
                                'from upper_sta_ext object need to collect lowest within and highest within 
                                Dim upper_sta_ext3max As System.Nullable(Of Extents3d) = DirectCast(oText, Autodesk.AutoCAD.GraphicsInterface.Drawable).Bounds
                                Dim upper_sta_extmax As Extents3d = upper_sta_ext3max.Value
                                maxpt = upper_sta_extmax.MaxPoint

                                BSD_Acad_Utilities.DrawPlineCircle(minpt, maxpt, circleLayer, rb, Nothing, "", False, 1)
                            End If
                            oText = Nothing
                        End If

                    End If
                    ' The second half-step moves curpt and pl1 to the segment's end, where the
                    ' closing divider and, on the top row, the end-station label go.
                    curpt = BSD_Acad_Utilities.PolarPoint(curpt, ang, halfseg)
                    pl1 = BSD_Acad_Utilities.PolarPoint(pl1, ang, halfseg)
                    'offset for length of band - right side
                    textptsta = BSD_Acad_Utilities.PolarPoint(curpt, BSD_Cmath.D2R(90), (tlength * 0.5) * SF)
                    textptrho = BSD_Acad_Utilities.PolarPoint(curpt, BSD_Cmath.D2R(270), (tlength * 0.5 * SF))
                    'Offset for length of band - right side
                    oLine = BSD_Acad_Utilities.DrawLine(textptrho, textptsta, ownTextStyleObj.Layer, rb, False)
                    oLine = Nothing
                    If j = 0 Then
                        'top band - draw stationing, offset in Y for length of band and text height
                        If bShowSta Then
                            'Offset for band length, then offset for desired gap between text and top of band, then offset for 
                            stasegstart = BSD_Acad_Utilities.PolarPoint(pl1, BSD_Cmath.D2R(90), Skyline_Globals.ActiveBorder.BdrPropYD * SF)
                            stasegstart = BSD_Acad_Utilities.PolarPoint(stasegstart, BSD_Cmath.D2R(135), CDbl(ownTextStyleObj.Height) * 0.25 * SF)
                            Dim ownsta As String
                            If show_stationing = True Then

                                ' End-station labels use row 1 of column k, from PropStasLst or
                                ' PropEqStasLst as selected by show_stationing. They are placed
                                ' with the same offsets as the start label.
                                ownsta = Format(Skyline_Globals.PropStasLst(1, k), stastr)
                            Else

                                ownsta = Format(Skyline_Globals.PropEqStasLst(1, k), stastr)

                            End If

                            If bOwnUseMp Then
                                If show_stationing = True Then


                                    ownsta = MpPfx & glbu1.FormatStrMP(CDbl(Skyline_Globals.PropStasLst(1, k)), stastr, False, "", False) & MpSfx

                                Else


                                    ownsta = MpPfx & glbu1.FormatStrMP(CDbl(Skyline_Globals.PropEqStasLst(1, k)), stastr, False, "", False) & MpSfx
                                End If
                            End If
                            stasegstart = BSD_Acad_Utilities.ShiftYAtPoint(stasegstart, txtheight * SF)
                            stasegstart = BSD_Acad_Utilities.ShiftXAtPoint(stasegstart, -(CDbl(ownTextStyleObj.Offset) * SF))
                            oText = BSD_Acad_Utilities.DrawText(stasegstart, ownsta, False, ownTextStyleObj, SF, rb, BSD_Cmath.D2R(90), acadTextAlignmentPt)
                            oText = Nothing

                        End If
                    End If
                Next k
                ' The reset moves to the centre of the next row. For example, BdrPropH 1.2,
                ' BdrPropYD 0.5 and tlength 0.4 at j = 0 give 1.7 − 0.6 = 1.1, one row below the
                ' top centre. pl1 returns to psrho, so each row re-applies the leading gap.
                curpt = BSD_Acad_Utilities.PolarPoint(psrho, BSD_Cmath.D2R(90), ((Skyline_Globals.ActiveBorder.BdrPropH + Skyline_Globals.ActiveBorder.BdrPropYD - (1.5 + j) * tlength) * SF))
                pl1 = BSD_Acad_Utilities.PolarPoint(psrho, 0, 0)

            Next j
        Catch ex As System.Exception
            ' ent is set only while the temporary measuring text is open in its transaction. If it
            ' is still set, an error came before that text was erased.
            If Not IsNothing(ent) Then ent.Erase()
            If Debugger.IsAttached Then
                Debugger.Break()
            Else
                glbu1.Write_Error_Log("Error drawing Ownership band. Error data: " & ex.Message, 0, 0)
            End If
        Finally
            ' The connection is closed only if it is open, so it is released whether drawing
            ' finished or failed.
            If Skyline_Globals.globalDbs.State = ObjectStateEnum.adStateOpen Then Skyline_Globals.globalDbs.Close()
        End Try
    End Sub

#End Region

End Class
