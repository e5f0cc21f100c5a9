' Creates AutoCAD entities (dimensions, a hatch, a line and lightweight polylines) and adds them
' to a drawing. The four dimension subs use a database and transaction supplied by the caller,
' draw into the current space, and leave committing to the caller. The other routines open their
' own transaction on the active document, commit it themselves, and return the new entity, or
' Nothing when an exception is caught. Where Mspace is True the entity goes into model space;
' otherwise it goes into paper space.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput


Imports Autodesk.AutoCAD.Runtime
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Windows.Forms


Partial Public Module AcadUtil
    ''' <summary>
    ''' Adds a diameter dimension to the current space inside the caller's open transaction. The
    ''' dimension measures the chord from pt1 to pt2, and leg is the leader length. If the style
    ''' name is not in the DimStyleTable, the sub returns without drawing anything. This sub has no
    ''' Try block, so AutoCAD errors reach the caller.
    ''' </summary>
    Public Sub DrawDiametricDimension(db As Database, tr As Transaction, pt1 As Point3d, pt2 As Point3d, leg As Double, dimStyleName As String)
        Dim btr As BlockTableRecord
        btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
        Dim dst As DimStyleTable
        dst = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
        If Not dst.Has(dimStyleName) Then
            Exit Sub
        End If
        Dim dstr As DimStyleTableRecord
        dstr = tr.GetObject(dst(dimStyleName), OpenMode.ForRead)
        ' Passing an empty text string makes the dimension show its measured value.
        Dim dia As New DiametricDimension(pt1, pt2, leg, "", dstr.ObjectId)
        dia.SetDatabaseDefaults()
        btr.AppendEntity(dia)
        tr.AddNewlyCreatedDBObject(dia, True)
    End Sub

    ''' <summary>
    ''' Adds plBox to the given space, uses it as the boundary of a new associative hatch, and then
    ''' erases the polyline. If an AutoCAD runtime exception occurs before the commit, the
    ''' transaction is disposed without committing and the function returns Nothing.
    ''' </summary>
    Public Function DrawHatch(plBox As Polyline, ByVal DrawSpaceId As ObjectId, ByVal HatchPattern As String, ByVal HatchScale As Double, ByVal Layer As String, Optional ByVal LayercolorIndex As Integer = -1, Optional ByVal hatchangle As Double = 0.0) As DBObject
        Dim AcadObj As DBObject = Nothing


        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Try
                Dim Space As BlockTableRecord = tr.GetObject(DrawSpaceId, OpenMode.ForWrite)

                Dim HatchingType As HatchPatternType = Nothing : HatchingType = HatchPatternType.PreDefinedHatchPattern
                ' The boundary has to be in the database before its ObjectId can define a hatch
                ' loop.
                Dim plyid As ObjectId = Space.AppendEntity(plBox)
                tr.AddNewlyCreatedDBObject(plBox, True)

                Dim objIdsHa As New ObjectIdCollection

                objIdsHa.Add(plyid)
                Dim NewHatch As New Hatch

                ' The hatch is appended and registered with the transaction before its properties
                ' and loop are set.
                Space.AppendEntity(NewHatch)
                tr.AddNewlyCreatedDBObject(NewHatch, True)


                With NewHatch
                    .UpgradeOpen()
                    .HatchStyle = HatchStyle.Outer
                    .Associative = True
                    .Layer = Layer
                    ' A negative index, such as the default -1, leaves the hatch's default colour
                    ' unchanged.
                    If LayercolorIndex >= 0 Then .ColorIndex = LayercolorIndex
                    .PatternScale = HatchScale
                    .SetHatchPattern(HatchPatternType.PreDefinedHatchPattern, HatchPattern)
                    .Associative = True
                    .PatternAngle = hatchangle
                End With

                ' The pattern name "Solid", with that exact capitalisation, uses a Default loop;
                ' every other name uses an External loop.
                If HatchPattern <> "Solid" Then NewHatch.AppendLoop(HatchLoopTypes.External, objIdsHa) Else NewHatch.AppendLoop(HatchLoopTypes.Default, objIdsHa)
                ' EvaluateHatch computes the fill from the loop just appended, so it must come
                ' after AppendLoop.
                NewHatch.EvaluateHatch(True)
                NewHatch.DowngradeOpen()

                plBox.UpgradeOpen()
                plBox.Erase()

                tr.Commit()
                AcadObj = NewHatch
            Catch ar As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Using

        Return AcadObj
    End Function

    ''' <summary>
    ''' Adds a line from pnt1 to pnt2 on layer lyr. The Mspace parameter is a Boolean whose default
    ''' 0 means False, so by default the line goes into paper space. Any exception produces a return
    ''' value of Nothing.
    ''' </summary>
    Public Function DrawLine(pnt1 As Point3d, pnt2 As Point3d, lyr As String, Optional Mspace As Boolean = 0) As DBObject
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = doc.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim curSpace As BlockTableRecord

                If Mspace = 0 Then
                    'PaperSpace
                    curSpace = TryCast(tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                Else
                    'ModelSpace
                    curSpace = TryCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                End If


                Dim acadLine As Line = Nothing
                Using acadLine
                    Try
                        'get line
                        acadLine = New Line(pnt1, pnt2)
                        acadLine.Layer = lyr
                        curSpace.AppendEntity(acadLine)
                        tr.AddNewlyCreatedDBObject(acadLine, True)
                        ' The transaction commits before the line is returned, so the caller gets
                        ' an entity that is already in the database.
                        tr.Commit()
                        Return acadLine
                    Catch ex As System.Exception
                        ' Errors that occur while building the line are shown to the user in a
                        ' message box, and the function then falls through to return Nothing.
                        MsgBox(ex.Message, MsgBoxStyle.Information,
                    "Error in AddLine")
                    End Try
                End Using
                Return Nothing
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds an angular dimension between two lines. pt1 to pt2 defines the first extension line,
    ''' pt3 to pt4 the second, and pt5 places the dimension arc. A missing style name, or any
    ''' exception, makes the sub return silently without drawing.
    ''' </summary>
    Public Sub DrawLineAngDimension(db As Database, tr As Transaction, pt1 As Point3d, pt2 As Point3d, pt3 As Point3d, pt4 As Point3d, pt5 As Point3d, dimStyleName As String)
        Try
            Dim btr As BlockTableRecord
            btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim dst As DimStyleTable
            dst = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            If Not dst.Has(dimStyleName) Then
                Exit Sub
            End If
            Dim dstr As DimStyleTableRecord
            dstr = tr.GetObject(dst(dimStyleName), OpenMode.ForRead)
            Dim dang As New LineAngularDimension2(pt1, pt2, pt3, pt4, pt5, "", dstr.ObjectId)
            dang.SetDatabaseDefaults()
            btr.AppendEntity(dang)
            tr.AddNewlyCreatedDBObject(dang, True)
        Catch ar As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        Catch ex As System.Exception
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Adds an ordinate dimension at feature point pt1 with its leader ending at pt2. isAxis
    ''' chooses whether the X value or the Y value is measured. A missing style name, or any
    ''' exception, makes the sub return silently.
    ''' </summary>
    Public Sub DrawOrdinateDimension(db As Database, tr As Transaction, isAxis As Boolean, pt1 As Point3d, pt2 As Point3d, dimStyleName As String)
        Try
            Dim btr As BlockTableRecord
            btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim dst As DimStyleTable
            dst = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            If Not dst.Has(dimStyleName) Then
                Exit Sub
            End If
            Dim dstr As DimStyleTableRecord
            dstr = tr.GetObject(dst(dimStyleName), OpenMode.ForRead)
            ' The text is written explicitly instead of taking the measured value. It shows X,
            ' then Y on a new line, each to three decimals; \P is the MText paragraph break. For
            ' example, pt1 = (12.5, 3) gives the text "12.500\P3.000".
            Dim measext = String.Format("{0:f3}\P{1:f3}", pt1.X, pt1.Y)
            Dim ord As New OrdinateDimension(isAxis, pt1, pt2, measext, dstr.ObjectId)
            ord.SetDatabaseDefaults()
            btr.AppendEntity(ord)
            tr.AddNewlyCreatedDBObject(ord, True)
        Catch ar As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        Catch ex As System.Exception
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Builds a wide polyline from pnts and shapes it into an arrow. Every vertex starts with width
    ''' ArrowThickness. One segment is then bent into an arc and the other is tapered. The document
    ''' is locked for the whole edit and released in the Finally block.
    ''' </summary>
    Public Function DrawCornerArrow(ByVal pnts As Point2dCollection, ByVal ArrowThickness As Double, ByVal ThicknessToWhichSegment As Integer, direction As Integer, ByVal layername As String, Optional ByVal Mspace As Boolean = 0) As DBObject
        Dim AcDbPolyline As Polyline = Nothing

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using aTrans As Transaction = doc.TransactionManager.StartTransaction()
            Dim docLock As DocumentLock = doc.LockDocument()

            Try
                Dim bt As BlockTable = aTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                If Mspace = 0 Then
                    'PaperSpace
                    btr = aTrans.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                Else
                    'ModelSpace
                    btr = aTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                End If

                Dim acPoly As Polyline = Nothing
                Using acPoly

                    ' Create the new polyline
                    acPoly = New Polyline()
                    acPoly.SetDatabaseDefaults()
                    ' If the target layer does not exist, it is created with colour 0 and a
                    ' Continuous linetype before the polyline is assigned to it.
                    If Not DoesLayerExist(layername) Then
                        CreateLayer(layername, 0, "Continuous")
                    End If
                    acPoly.Layer = layername
                    Dim Count As Integer
                    Count = 0
                    For Each adding In pnts
                        Dim add4 = New Point2d(adding.X, adding.Y)
                        ' Each vertex is inserted at the end with no bulge, and its start and end
                        ' widths are both ArrowThickness.
                        acPoly.AddVertexAt(Count, add4, 0, ArrowThickness, ArrowThickness)
                        Count = Count + 1
                    Next
                    btr.AppendEntity(acPoly)
                    aTrans.AddNewlyCreatedDBObject(acPoly, True)
                    Dim seg As Integer
                    ' The segment that does not receive the taper is given a bulge of 0.5, which
                    ' is a 4·atan(0.5), or about 106°, arc. The sign of direction decides which
                    ' side the arc bows to. Segments 0 and 1 must both exist, so pnts needs at
                    ' least two points. Any value other than 0 or 1 leaves the polyline straight
                    ' and untapered.
                    Select Case ThicknessToWhichSegment
                        Case 0 ' when thickness applies to segment zero
                            seg = 1
                            acPoly.SetBulgeAt(seg, direction * 0.5)
                            acPoly.SetStartWidthAt(ThicknessToWhichSegment, 0)
                            ' With ArrowThickness = 2, segment 0 narrows from width 0 at its start
                            ' to 0.6 at its end.
                            acPoly.SetEndWidthAt(ThicknessToWhichSegment, ArrowThickness * 0.3)
                        Case 1 ' when thickness applies to segment one
                            seg = 0
                            acPoly.SetBulgeAt(seg, direction * 0.5)
                            acPoly.SetStartWidthAt(ThicknessToWhichSegment, ArrowThickness * 0.3)
                            ' In this case the taper runs the other way: segment 1 goes from 0.3 ×
                            ' ArrowThickness at its start down to 0 at its end.
                            acPoly.SetEndWidthAt(ThicknessToWhichSegment, 0)
                    End Select

                    aTrans.Commit()

                    AcDbPolyline = acPoly
                End Using

            Catch ar As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD runtime exception the transaction is aborted and Nothing is
                ' returned; the Finally block still releases the document lock.
                aTrans.Abort()
                Return Nothing
            Finally
                doc.LockMode(False)
                docLock.Dispose()
            End Try

        End Using

        Return AcDbPolyline
    End Function

    ''' <summary>
    ''' Builds a lightweight polyline with zero-width vertices from pnts on layer layername. It can
    ''' optionally be closed and given an extrusion thickness. The document is locked for the edit
    ''' and released in Finally. The routine returns Nothing when an AutoCAD runtime exception
    ''' occurs.
    ''' </summary>
    Public Function DrawLWPoly(ByVal pnts As Point2dCollection, ByVal layername As String, Optional ByVal isClosed As Boolean = False, Optional ByVal Mspace As Boolean = 0, Optional ByVal spline As Boolean = 0, Optional ByVal Thickness As Double = 0.0) As DBObject
        Dim AcDbPolyline As Polyline = Nothing

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using aTrans As Transaction = doc.TransactionManager.StartTransaction()
            Dim docLock As DocumentLock = doc.LockDocument()

            Try
                Dim bt As BlockTable = aTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                If Mspace = 0 Then
                    'PaperSpace
                    btr = aTrans.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                Else
                    'ModelSpace
                    btr = aTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                End If

                Dim acPoly As Polyline = Nothing
                Using acPoly

                    ' Create the new polyline
                    acPoly = New Polyline()
                    acPoly.SetDatabaseDefaults()
                    If isClosed = True Then
                        ' The polyline is marked as closed, so a final segment joins the last
                        ' vertex back to the first.
                        acPoly.Closed = True
                    End If

                    If Not DoesLayerExist(layername) Then
                        CreateLayer(layername, 0, "Continuous")
                    End If

                    acPoly.Layer = layername

                    ' Set Line Thickness
                    acPoly.Thickness = Thickness

                    ' The entity is appended to the space before its vertices are added. It is
                    ' registered with the transaction only after the loop finishes.
                    btr.AppendEntity(acPoly)

                    Dim Count As Integer
                    Count = 0
                    For Each adding In pnts
                        Dim add4 = New Point2d(adding.X, adding.Y)
                        ' Vertices are added in the order they appear in pnts, each with no bulge
                        ' and zero width.
                        acPoly.AddVertexAt(Count, add4, 0, 0, 0)
                        Count = Count + 1
                    Next
                    aTrans.AddNewlyCreatedDBObject(acPoly, True)

                    aTrans.Commit()

                    AcDbPolyline = acPoly
                End Using

            Catch ar As Autodesk.AutoCAD.Runtime.Exception
                aTrans.Abort()
                Return Nothing
            Finally
                doc.LockMode(False)
                docLock.Dispose()
            End Try

        End Using

        Return AcDbPolyline
    End Function

    ''' <summary>
    ''' Adds a three-point angular dimension. cpt is the angle vertex, pt1 and pt2 fix the two sides
    ''' of the angle, and pt3 places the arc. A missing style name, or any exception, makes the sub
    ''' return silently without drawing.
    ''' </summary>
    Public Sub DrawPoint3AngularDimension(db As Database, tr As Transaction, cpt As Point3d, pt1 As Point3d, pt2 As Point3d, pt3 As Point3d, dimStyleName As String)
        Try
            Dim btr As BlockTableRecord
            btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim dst As DimStyleTable
            dst = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            If Not dst.Has(dimStyleName) Then
                Exit Sub
            End If
            Dim dstr As DimStyleTableRecord
            dstr = tr.GetObject(dst(dimStyleName), OpenMode.ForRead)
            Dim p3a As New Point3AngularDimension(cpt, pt1, pt2, pt3, "", dstr.ObjectId)
            p3a.SetDatabaseDefaults()
            btr.AppendEntity(p3a)
            tr.AddNewlyCreatedDBObject(p3a, True)
        Catch ar As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        Catch ex As System.Exception
            Exit Sub
        End Try
    End Sub

End Module
