' Draws an alignment held in the shared alignPTs point columns and alignBulg per-segment bulges
' into the active drawing's model space. DrawSegAlign draws it as separate trimmed segments with a
' marker at each point. DrawAlign2DReverse and DrawAlign3DReverse draw it as one polyline running
' from the last point back to the first. Every entity carries three extended data values: an
' application tag, DwgDB and alignID. Each routine passes the tag to
' DeleteTextLineInsertModelspace before drawing. The reverse routines call ReverseAll2D or
' ReverseAll3D to refill the shared plinepts buffer, so alignPTs and alignBulg must be loaded
' first.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw
    ''' <summary>
    ''' Draws one two-vertex polyline per segment between consecutive alignPTs columns, shortened at
    ''' both ends so it stops at the marker's edge. Each point gets a marker: a PI circle when symID
    ''' is 1 or less, otherwise the block named by findSymbol. The first point is marked only on the
    ''' first pass, and every pass marks the segment's end point, so each point is marked once. With
    ''' fewer than two points nothing is drawn.
    ''' </summary>
    Public Function DrawSegAlign(Optional ByRef zoomto As Boolean = False, Optional ByRef symID As Integer = 1)
        Dim lpoly As AcadLWPolyline, layer As AcadLayer, layerPI As AcadLayer
        Dim obj2 As AcadCircle, redcolor As Integer, counter As Object, bulgecount As Object
        Dim verts(2), vertsN(2) As Double
        Dim ptholdR As Object, ptholdL As Object, CirLL As Object, CirUR As Object
        Dim xdataType2(2) As Short, xdata2(2)
        Dim alignlayer As String, width As Double
        Dim PIlayer As String, PIrad As String
        'I N S E R T    S Y M B O L S
        Dim sym As String
        Dim SymScale As Double

        'get the align symbology
        alignlayer = US.GetSettings("AlignmentDB", "Regenerate", "PolyLayer", "ALIGNMENT_CL", "<DEFAULT>", "<NA>")
        width = US.GetSettings("AlignmentDB", "Regenerate", "PolyWidth", "1.00", "<DEFAULT>", "<NA>")
        Dim TempLWt As Object = width
        PIlayer = US.GetSettings("AlignmentDB", "Regenerate", "PILayer", "PI_CIRCLE", "<DEFAULT>", "<NA>")
        PIrad = US.GetSettings("AlignmentDB", "Regenerate", "PIRadius", "0.50", "<DEFAULT>", "<NA>")
        If symID > 1 Then
            ' SymScale is read only in symbol mode, so in circle mode it stays 0.
            SymScale = US.GetSettings("AlignmentDB", "Regenerate", "SymbolScale", "10", "<DEFAULT>", "<NA>") 'ie 10:5, 20:5, 20:10
        End If

        ' CirRad is used twice: as the radius of each PI circle and as the distance each segment
        ' is trimmed back from its points.
        Dim CirRad As Object = CDbl(PIrad)
        ' From here on, any failing call falls through to the next statement instead of stopping
        ' the draw.
        On Error Resume Next
        ThisDrawing = DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
        layer = ThisDrawing.Layers.Add(Trim(alignlayer))
        layerPI = ThisDrawing.Layers.Add(Trim(PIlayer))
        'Create one In modelspace 
        'Deletes old text line and adds new seg data rec and then uses that 
        'rec number as a filter for which recs to
        'use for the text lines. That way you can draw from differnt points
        'and have different sets of seglines with all starting
        'with line1 on each draw.
        xdataType2(0) = 1001
        ' The application tag depends on the mode, and the chosen tag is what
        ' DeleteTextLineInsertModelspace receives below.
        If symID > 1 Then
            xdata2(0) = "ALIGNDB_SYMBOL041015"
        Else
            xdata2(0) = "ALIGNDB_CLREP092703"
        End If
        xdataType2(1) = 1000
        xdata2(1) = DwgDB
        xdataType2(2) = 1000
        xdata2(2) = alignID
        DeleteTextLineInsertModelspace(xdata2(0))
        ' This is the highest point column, which equals the segment count. For example, 4 points
        ' give 3, so count runs 0 to 2.
        bulgecount = UBound(alignPTs, 2)
        counter = 0
        redcolor = 0
        Dim sPTAr As String, vsym As Object, sNAME As String, sLayer As String, SAngl As Double
        If symID > 0 Then
            ' The record is split on "|" into block name, layer and a third field. That third
            ' field becomes SAngl and scales the trim distance below. It is parsed whenever symID
            ' is positive but used only when symID exceeds 1.
            sPTAr = findSymbol(symID)
            If Len(sPTAr) > 1 Then
                vsym = Split(sPTAr, "|")
                sNAME = vsym(0)
                sLayer = vsym(1)
                SAngl = vsym(2)
            End If
        End If
        Dim count As Object
        If bulgecount > 0 Then
            For count = 0 To bulgecount - 1 Step 1
                'get two easting Northing pairs
                vertsN(0) = alignPTs(0, count)
                vertsN(1) = alignPTs(1, count)
                vertsN(2) = 0.0#
                verts(0) = alignPTs(0, count + 1)
                verts(1) = alignPTs(1, count + 1)
                verts(2) = 0.0#
                If count = 0 Then
                    ' Cloned so that later writes into vertsN leave this zoom corner unchanged.
                    ptholdL = vertsN.Clone()
                End If
                If count = bulgecount - 1 Then
                    ptholdR = verts
                End If
                Dim ang As Double
                ang = Skyline.BSD_Acad_Utilities.AngleFromXAxis(vertsN, verts)
                If symID > 1 Then
                    'Draw symbol at each PI
                    CirLL = BSD_Acad_Utilities.PolarPoint(vertsN, ang, ((SAngl * SymScale) * 0.45))
                    CirUR = BSD_Acad_Utilities.PolarPoint(verts, (ang + BSD_Cmath.D2R(180.0#)), ((SAngl * SymScale) * 0.45))
                Else
                    'Draw circles at each PI
                    CirLL = BSD_Acad_Utilities.PolarPoint(vertsN, ang, CirRad)
                    CirUR = BSD_Acad_Utilities.PolarPoint(verts, (ang + BSD_Cmath.D2R(180.0#)), CirRad)
                End If
                'Draw line
                ReDim Preserve plinepts(counter)
                plinepts(counter) = CirLL(0)
                counter = counter + 1
                ReDim Preserve plinepts(counter)
                plinepts(counter) = CirLL(1)
                counter = counter + 1
                ReDim Preserve plinepts(counter)
                plinepts(counter) = CirUR(0)
                counter = counter + 1
                ReDim Preserve plinepts(counter)
                plinepts(counter) = CirUR(1)
                counter = counter + 1
                vertsN(0) = alignPTs(0, count)
                vertsN(1) = alignPTs(1, count)
                vertsN(2) = 0.0#
                If count = 0 Then
                    If symID > 1 Then
                        'Draw symbol at each PI 
                        sym = sNAME & ".dwg"
                        Call InsertMSSymbol(sym, vertsN, SymScale, sLayer, xdataType2, xdata2, 0)
                    Else
                        obj2 = ThisDrawing.ModelSpace.AddCircle(vertsN, CirRad)
                        obj2.SetXData(xdataType2, xdata2)
                        obj2.Layer = Trim(PIlayer)
                        obj2.Update()
                        obj2 = Nothing
                    End If
                End If
                verts(0) = alignPTs(0, count + 1)
                verts(1) = alignPTs(1, count + 1)
                verts(2) = 0.0#
                If symID > 1 Then
                    'Draw symbol at each PI
                    sym = sNAME & ".dwg"
                    Call InsertMSSymbol(sym, verts, SymScale, sLayer, xdataType2, xdata2, 0)
                Else
                    obj2 = ThisDrawing.ModelSpace.AddCircle(verts, CirRad)
                    obj2.SetXData(xdataType2, xdata2)
                    obj2.Layer = Trim(PIlayer)
                    obj2.Update()
                    obj2 = Nothing
                End If

                lpoly = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
                ' alignBulg(count) belongs to the segment from point count to count+1. It is
                ' applied to vertex 0, the polyline's only segment.
                If alignBulg(count) <> 0.0# Then
                    lpoly.SetBulge(0, alignBulg(count))
                End If
                lpoly.SetXData(xdataType2, xdata2)
                lpoly.Layer = Trim(alignlayer)
                ' TempLWt holds the configured width as an Object and sets both start and end
                ' width of the single segment.
                lpoly.SetWidth(0, TempLWt, TempLWt)
                lpoly.Update()
                lpoly = Nothing
                counter = 0
            Next count
        End If

        On Error Resume Next
        ' The window spans the first segment's start and the last segment's end. If no segment was
        ' drawn, both corners are unset and the failing zoom is skipped.
        If zoomto = True Then
            ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("model")
            ThisDrawing.Application.ZoomWindow(ptholdL, ptholdR)
        End If
    End Function
    ''' <summary>
    ''' Ensures Symlayer exists, then inserts block Name at PT1 with hgt as the X, Y and Z scale and
    ''' angl as rotation, moves it to that layer and attaches the extended data. Any failure from
    ''' the insert onward jumps to Err_1 and skips the remaining steps. The function never assigns a
    ''' return value.
    ''' </summary>
    Public Function InsertMSSymbol(ByRef Name As String, ByRef PT1 As Object, ByRef hgt As Double, ByRef Symlayer As String,
                            ByRef xdataType As Object, ByRef xdata As Object, ByRef angl As Double)
        Dim entity As AcadBlockReference
        Dim layer As Object
        layer = ThisDrawing.Layers.Add(Trim(Symlayer))
        On Error GoTo Err_1
        entity = ThisDrawing.ModelSpace.InsertBlock(PT1, Name, hgt, hgt, hgt, angl)
        entity.Layer = Trim(Symlayer)
        entity.SetXData(xdataType, xdata)
        entity.Update()
        entity = Nothing
        layer = Nothing

Err_1:
    End Function
    ''' <summary>
    ''' Draws the whole alignment as one lightweight polyline ordered last point to first, with
    ''' width and mirrored bulges on every segment. It returns the polyline's EntityName, or Nothing
    ''' when no drawing is active.
    ''' </summary>
    Public Function DrawAlign2DReverse(ByVal zoomto As Boolean) As String
        Dim lwPline As AcadLWPolyline, i As Integer, j As Integer, alignlayer As String, width As Double
        Dim BoundingBoxPt1 As Object, BoundingBoxPt2 As Object
        Dim xdataType(2) As Short, xdata(2)
        xdataType(0) = 1001
        xdata(0) = "ALIGNDB_CLREP092703"
        xdataType(1) = 1000
        xdata(1) = DwgDB
        xdataType(2) = 1000
        xdata(2) = alignID
        DeleteTextLineInsertModelspace(xdata(0))

        'get the align symbology
        j = ReverseAll2D()
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try
        alignlayer = US.GetSettings("AlignmentDB", "Regenerate", "PolyLayer", "ALIGNMENT_CL", "<DEFAULT>", "<NA>")
        width = US.GetSettings("AlignmentDB", "Regenerate", "PolyWidth", "1.00", "<DEFAULT>", "<NA>")
        'Create one In modelspace 
        'Deletes old text line and adds new seg data rec and then uses that 
        'rec number as a filter for which recs to
        'use for the text lines. That way you can draw from differnt points
        'and have different sets of seglines with all starting
        'with line1 on each draw.

        ' Draw 2D Polyline.
        lwPline = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
        ' Original segment i becomes reversed segment UBound-i-1. For example, with 4 points
        ' (UBound 3), segment 2 (point 2 to 3) becomes segment 0 (point 3 to 2).
        For i = UBound(alignPTs, 2) - 1 To 0 Step -1
            lwPline.SetWidth((UBound(alignPTs, 2) - i - 1), width, width)
            If alignBulg(i) <> 0.0# Then

                ' The sign is negated because traversing an arc the other way flips the bulge's
                ' turning direction.
                lwPline.SetBulge((UBound(alignPTs, 2) - i - 1), -alignBulg(i))
            End If
        Next i
        lwPline.SetXData(xdataType, xdata)
        lwPline.Layer = Trim(alignlayer)
        lwPline.Update()
        If zoomto = True Then
            lwPline.GetBoundingBox(BoundingBoxPt1, BoundingBoxPt2)
            ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
            ThisDrawing.Application.ZoomWindow(BoundingBoxPt1, BoundingBoxPt2)
        End If
        Return lwPline.EntityName
    End Function
    ''' <summary>
    ''' Does the same as the 2D routine, but with a 3D polyline built from reversed x,y,z triples.
    ''' Width and bulge calls are made only for segments whose bulge is nonzero.
    ''' </summary>
    Public Function DrawAlign3DReverse(ByVal Zoomto As Boolean) As String
        Dim l3dplinen As Object, i As Integer, j As Integer, alignlayer As String, width As Double
        Dim BoundingBoxPt1 As Object, BoundingBoxPt2 As Object
        Dim xdataType(2) As Short, xdata(2)
        xdataType(0) = 1001
        xdata(0) = "ALIGNDB_CLREP092703"
        xdataType(1) = 1000
        xdata(1) = DwgDB
        xdataType(2) = 1000
        xdata(2) = alignID
        DeleteTextLineInsertModelspace(xdata(0))
        'get the align symbology
        j = ReverseAll3D()
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try
        alignlayer = US.GetSettings("AlignmentDB", "Regenerate", "PolyLayer", "ALIGNMENT_CL", "<DEFAULT>", "<NA>")
        width = US.GetSettings("AlignmentDB", "Regenerate", "PolyWidth", "1.00", "<DEFAULT>", "<NA>")
        'Create one In modelspace 
        'Deletes old text line and adds new seg data rec and then uses that 
        'rec number as a filter for which recs to
        'use for the text lines. That way you can draw from differnt points
        'and have different sets of seglines with all starting
        'with line1 on each draw.

        ' Draw 3D Polyline.
        l3dplinen = ThisDrawing.ModelSpace.Add3DPoly(plinepts)
        ' Width uses the forward index i, while bulge uses the reversed index UBound-i-1. There is
        ' no local error handling here, so a failing call propagates to the caller.
        For i = UBound(alignPTs, 2) - 1 To 0 Step -1
            If alignBulg(i) <> 0.0# Then
                l3dplinen.SetWidth(i, width, width)

                l3dplinen.SetBulge((UBound(alignPTs, 2) - i - 1), -alignBulg(i))
            End If
        Next i
        l3dplinen.SetXData(xdataType, xdata)
        l3dplinen.Layer = Trim(alignlayer)
        l3dplinen.Update()
        If Zoomto = True Then
            l3dplinen.GetBoundingBox(BoundingBoxPt1, BoundingBoxPt2)
            ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
            ThisDrawing.Application.ZoomWindow(BoundingBoxPt1, BoundingBoxPt2)
        End If
        Return l3dplinen.EntityName
    End Function
    ''' <summary>
    ''' Appends the x,y of each point column from last to first into plinepts. For example,
    ''' (0,0),(5,0),(5,5) yields {5,5,5,0,0,0}. With one point or none the loop is skipped and
    ''' plinepts keeps its earlier contents. The return value is always 1.
    ''' </summary>
    Public Function ReverseAll2D() As Long
        Dim cnt As Long, Cnt2 As Long, j As Long
        cnt = UBound(alignPTs, 2)
        Cnt2 = 0
        If cnt > 0 Then
            For j = cnt To 0 Step -1
                ReDim Preserve plinepts(Cnt2)
                plinepts(Cnt2) = alignPTs(0, j)
                Cnt2 = Cnt2 + 1
                ReDim Preserve plinepts(Cnt2)
                plinepts(Cnt2) = alignPTs(1, j)
                Cnt2 = Cnt2 + 1
            Next j
        End If

        Return 1
    End Function
    ''' <summary>
    ''' Works like ReverseAll2D but also appends row 2 of alignPTs as z, giving three values per
    ''' point for Add3DPoly.
    ''' </summary>
    Public Function ReverseAll3D() As Long
        Dim cnt As Long, Cnt2 As Long, j As Long
        cnt = UBound(alignPTs, 2)
        Cnt2 = 0
        If cnt > 0 Then
            For j = cnt To 0 Step -1
                'prepare to Draw 3D Polyline.

                ReDim Preserve plinepts(Cnt2)
                plinepts(Cnt2) = alignPTs(0, j)
                Cnt2 = Cnt2 + 1
                ReDim Preserve plinepts(Cnt2)
                plinepts(Cnt2) = alignPTs(1, j)
                Cnt2 = Cnt2 + 1
                ReDim Preserve plinepts(Cnt2)
                plinepts(Cnt2) = alignPTs(2, j)
                Cnt2 = Cnt2 + 1
            Next j
        End If

        Return 1
    End Function

End Class
