' Reads geometry, block, layout and text-style data from the active AutoCAD drawing, and renders a
' string as a bitmap. getAll3DVertices identifies the entity as a 2D or 3D polyline, hands 2D
' polylines to getAll2DVertices, and turns the returned points into 3D points at Z = 0. The
' database readers open their own transaction, read objects ForRead and commit. Several of them
' swallow AutoCAD errors and return Nothing or a default value instead of throwing.
' GetAttributesFromExistingBlock writes its results into shared Globals collections, and
' GetAttAlias reads a Globals match list.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module AcadUtil
    ''' <summary>
    ''' Returns the polyline's vertices as 3D points flattened to Z = 0, an empty collection for any
    ''' other entity type, or Nothing when reading fails.
    ''' </summary>
    Public Function getAll3DVertices(ent As Autodesk.AutoCAD.DatabaseServices.Entity) As Point3dCollection
        Try

            Dim vertices As New Autodesk.AutoCAD.Geometry.Point3dCollection

            Dim acCurDb As Database
            acCurDb = HostApplicationServices.WorkingDatabase

            Dim acDoc As Document
            acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            ' The entity is reopened by its ObjectId through GetObjectbyID, and each TryCast
            ' leaves Nothing for the wrong type, so at most one branch below matches.
            Dim pl As Autodesk.AutoCAD.DatabaseServices.Polyline = TryCast(GetObjectbyID(ent.ObjectId), Autodesk.AutoCAD.DatabaseServices.Polyline)
            Dim pl2d As Autodesk.AutoCAD.DatabaseServices.Polyline2d = TryCast(GetObjectbyID(ent.ObjectId), Autodesk.AutoCAD.DatabaseServices.Polyline2d)
            Dim pl3d As Autodesk.AutoCAD.DatabaseServices.Polyline3d = TryCast(GetObjectbyID(ent.ObjectId), Autodesk.AutoCAD.DatabaseServices.Polyline3d)

            Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim docLock As DocumentLock = Nothing
                Try


                    ' The document lock is held for the whole read, and getAll2DVertices opens a
                    ' nested transaction inside this one.
                    docLock = acDoc.LockDocument()


                    ' If getAll2DVertices returns Nothing, vert2d.Count raises a
                    ' NullReferenceException. The outer Catch turns that into a Nothing result.
                    If Not IsNothing(pl2d) Then
                        Dim vert2d As Autodesk.AutoCAD.Geometry.Point2dCollection = getAll2DVertices(pl2d)
                        For i = 0 To vert2d.Count - 1
                            Dim pvir As New Point3d(vert2d(i).X, vert2d(i).Y, 0)
                            vertices.Add(pvir)
                        Next
                    ElseIf Not IsNothing(pl3d) Then

                        Dim verticeid As Autodesk.AutoCAD.DatabaseServices.ObjectId
                        ' Enumerating a Polyline3d yields the ObjectIds of its vertices, and each
                        ' vertex must be opened through the transaction to read its position.
                        For Each verticeid In pl3d
                            Dim vertice As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                            vertice = TryCast(AcTrans.GetObject(verticeid, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d)
                            ' Z is replaced by 0, so a vertex at (3, 4, 7) is returned as (3, 4,
                            ' 0), matching the 2D branch.
                            Dim pVir As New Point3d(vertice.Position.X, vertice.Position.Y, 0)
                            vertices.Add(pVir)
                        Next


                    End If


                    AcTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Returning from inside the Try still runs the Finally block, and the Using
                    ' disposes the uncommitted transaction.
                    Return Nothing

                Finally

                    ' The lock is released here on both success and failure, so no caller is left
                    ' holding it.
                    acDoc.LockMode(False)
                    If docLock IsNot Nothing Then docLock.Dispose()

                End Try
            End Using
            Return vertices


        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens each Vertex2d of the old-style 2D polyline and keeps its X and Y. Elevation and bulge
    ''' are dropped.
    ''' </summary>
    Public Function getAll2DVertices(ent As Autodesk.AutoCAD.DatabaseServices.Polyline2d) As Point2dCollection
        Try

            Dim vertices As New Autodesk.AutoCAD.Geometry.Point2dCollection


            Dim acCurDb As Database
            acCurDb = HostApplicationServices.WorkingDatabase


            Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Try

                    Dim verticeid As Autodesk.AutoCAD.DatabaseServices.ObjectId

                    Dim vertice As Autodesk.AutoCAD.DatabaseServices.Vertex2d

                    ' For Each over a Polyline2d yields vertex ObjectIds in drawing order, not
                    ' points.
                    For Each verticeid In ent


                        vertice = TryCast(AcTrans.GetObject(verticeid, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Vertex2d)

                        ' A vertex at (5, 2, 9) becomes the Point2d (5, 2).
                        Dim pVir As New Point2d(vertice.Position.X, vertice.Position.Y)
                        vertices.Add(pVir)
                    Next
                    AcTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Return Nothing
                End Try
            End Using


            Return vertices


        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the vertices of a lightweight Polyline directly, without a transaction. If an AutoCAD
    ''' error occurs, both Catch blocks fall through and the function returns Nothing.
    ''' </summary>
    Public Function getAllVertices(ent As Autodesk.AutoCAD.DatabaseServices.Polyline) As Point2dCollection

        Try
            Dim vertices As New Autodesk.AutoCAD.Geometry.Point2dCollection
            Dim vertice As Autodesk.AutoCAD.Geometry.Point2d
            Try
                Dim i As Integer = 0
                ' Indices run from 0 to NumberOfVertices - 1. A polyline with 4 vertices is read
                ' at 0, 1, 2 and 3, and an empty one gives an empty collection.
                For i = 0 To ent.NumberOfVertices - 1
                    vertice = ent.GetPoint2dAt(i)
                    vertices.Add(vertice)
                Next


                Return vertices

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Maps a value to an attribute name through Globals.attlisttoMatch, falling back to the value
    ''' itself when there is no match.
    ''' </summary>
    Public Function GetAttAlias(ByVal attributevalue As String) As String
        Try
            Dim attributetag As String = ""

            Dim i As Integer
            ' The search is linear and the first entry whose MapValue equals the input wins. Later
            ' duplicates are never reached.
            For i = 0 To Globals.attlisttoMatch.Count - 1
                Dim atm As Globals.attmatch = Globals.attlisttoMatch(i)
                If atm.MapValue = attributevalue Then
                    attributetag = atm.AttName
                    Exit For
                End If
            Next
            ' With no match the input is returned unchanged. If the list maps "A" to "TAG1", then
            ' "A" gives "TAG1" and "B" gives "B".
            If attributetag = "" Then attributetag = attributevalue
            Return attributetag
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Collects the attribute definitions of the named block definition into Globals.DwgAttributes.
    ''' When acDoc is omitted, the active document is used.
    ''' </summary>
    Public Function GetAttributesFromExistingBlock(blockname As String, Optional acDoc As Document = Nothing)

        If IsNothing(acDoc) Then
            acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        Dim acCurDb = acDoc.Database

        Try
            Dim dwgPath As New List(Of String)

            ' Both shared collections are replaced before the scan, so earlier results are
            ' discarded even when the block is not found or an error occurs.
            Globals.AttributeTags = New ObservableCollection(Of Globals.taginfo)
            Globals.DwgAttributes = New ObservableCollection(Of Globals.AttributeData)

            Dim [nameSpace] As String = "Autodesk.AutoCAD.DatabaseServices."

            Dim TagCount As Integer = 1
            Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction

                Dim acBlkTbl As BlockTable = AcTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                For Each blkID In acBlkTbl
                    Dim btr As BlockTableRecord = AcTrans.GetObject(blkID, OpenMode.ForRead)
                    ' The name comparison ignores case, and every block table record is checked.
                    ' Any record whose name matches adds its definitions, and TagCount keeps
                    ' counting across them.
                    If btr.Name.ToUpper = blockname.ToUpper Then
                        Dim blkRef As BlockReference = TryCast(AcTrans.GetObject(blkID, OpenMode.ForRead), BlockReference)

                        For Each objId In btr
                            Dim acEnt As Entity = TryCast(AcTrans.GetObject(objId, OpenMode.ForRead), Entity)

                            ' GetType.ToString gives the full type name, such as
                            ' "Autodesk.AutoCAD.DatabaseServices.AttributeDefinition". The
                            ' namespace prefix is stripped below before the name is compared.
                            Dim ObjectName As String = acEnt.GetType.ToString


                            If ObjectName.Contains([nameSpace]) Then
                                ObjectName = ObjectName.Substring([nameSpace].Length)
                                If ObjectName.ToUpper = "ATTRIBUTEDEFINITION" Then
                                    Dim att As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = TryCast(acEnt, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)

                                    If Not IsNothing(att) Then

                                        Dim attL As New Globals.AttributeData
                                        attL.Name = att.Tag
                                        ' The definition's position is stored flattened to Z = 0.
                                        attL.position = New Point3d(att.Position.X, att.Position.Y, 0)
                                        ' Indexes start at 1 and follow the order of entities in
                                        ' the block. A block with three attribute definitions gets
                                        ' indexes 1, 2 and 3.
                                        attL.index = TagCount
                                        attL.Prompt = att.Prompt
                                        TagCount += 1
                                        Globals.DwgAttributes.Add(attL)


                                    End If


                                End If
                            End If
                        Next


                    End If
                Next
                AcTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Lists the name of every block table record in table order, which includes the model and
    ''' paper space records.
    ''' </summary>
    Public Function GetDWGBlocklist() As ObservableCollection(Of String)


        Dim Blocklist As New ObservableCollection(Of String)


        Dim acCurDb As Database
        acCurDb = HostApplicationServices.WorkingDatabase

        Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Dim acBlkTbl As BlockTable = TryCast(AcTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            For Each blkID In acBlkTbl

                Dim btr As BlockTableRecord = TryCast(AcTrans.GetObject(blkID, OpenMode.ForRead), BlockTableRecord)
                ' Contains is a linear search, so repeated names are added once at the cost of one
                ' scan per record.
                If Blocklist.Contains(btr.Name) = False Then Blocklist.Add(btr.Name)

            Next
            AcTrans.Commit()

        End Using
        Return Blocklist

    End Function
    ''' <summary>
    ''' Looks up a block definition by name in the active drawing. When the name is absent or an
    ''' AutoCAD error occurs, it returns a default ObjectId.
    ''' </summary>
    Public Function GetBlockID(blockname As String) As Autodesk.AutoCAD.DatabaseServices.ObjectId


        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb = acDoc.Database

        ' A new ObjectId is the null id, which callers receive when the lookup finds nothing.
        Dim blkId As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId


        Try
            Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim docLock As DocumentLock = Nothing
                Try
                    docLock = acDoc.LockDocument()
                    Dim acBlkTbl As BlockTable = TryCast(AcTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    If acBlkTbl.Has(blockname) Then
                        Dim fclbtr As BlockTableRecord = AcTrans.GetObject(acBlkTbl(blockname), OpenMode.ForRead)
                        blkId = fclbtr.ObjectId

                    End If
                    AcTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    acDoc.LockMode(False)
                    If docLock IsNot Nothing Then docLock.Dispose()
                End Try
            End Using

            Return blkId
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New Autodesk.AutoCAD.DatabaseServices.ObjectId
        End Try

    End Function
    ''' <summary>
    ''' Returns the centre of the polyline's bounding box at Z = 0, or the origin if the bounds
    ''' cannot be read.
    ''' </summary>
    Public Function GetCentroid(ply As Polyline) As Point3d


        Dim pbasc As Point3d = New Point3d
        Try
            Dim ex As Autodesk.AutoCAD.DatabaseServices.Extents3d = ply.Bounds.Value
            ' The midpoint of each axis is taken. Extents from (2, 4) to (10, 8) give the point
            ' (6, 6, 0).
            Dim pc As Double = ex.MinPoint.X + (ex.MaxPoint.X - ex.MinPoint.X) / 2.0
            Dim pr As Double = ex.MinPoint.Y + (ex.MaxPoint.Y - ex.MinPoint.Y) / 2.0
            pbasc = New Point3d(pc, pr, 0)


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try

        Return pbasc

    End Function
    ''' <summary>
    ''' Asks the user for the opposite corner of a rectangle anchored at basepoint, drawn with a
    ''' dashed rubber band.
    ''' </summary>
    Public Function GetCornerFromUser(Prompt As String, basepoint As Point3d) As Point3d
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim pnt_brut As PromptPointResult
            ' The leading line feed starts the prompt on a fresh command-line line.
            Dim pnt_brutop As New PromptCornerOptions(vbLf & Prompt, New Point3d(basepoint.X, basepoint.Y, basepoint.Z))
            pnt_brutop.AllowNone = False
            pnt_brutop.UseDashedLine = True

            pnt_brut = acDoc.Editor.GetCorner(pnt_brutop)

            '-----------------------------------------------------------------------
            'And get its coordinates if result status is ok
            '-----------------------------------------------------------------------
            Select Case pnt_brut.Status
                ' Returning Nothing from a Point3d function yields the default point (0, 0, 0) on
                ' cancel or any other non-OK status.
                Case Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel
                    Return Nothing
                Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                    Dim pt1 As Point3d = pnt_brut.Value
                    Return pt1

                Case Else
                    Return Nothing
            End Select
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Function
    ''' <summary>
    ''' Returns the MDI active document, or Nothing if the document manager raises an AutoCAD error.
    ''' </summary>
    Public Function GetCurrentDocument() As Document
        Try

            Dim dm As DocumentCollection
            dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

            Dim ActiveDocument As Document = dm.MdiActiveDocument
            Return ActiveDocument

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' LayoutManager.Current names the active layout, and GetLayoutId turns that name into the id
    ''' of the Layout object opened here. The function returns Nothing on an AutoCAD error.
    ''' </summary>
    Public Function GetCurrentLayout() As Layout

        Dim currentlayout As Layout = Nothing
        Try

            Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            Dim layoutMgr As LayoutManager = LayoutManager.Current

            Using tr = db.TransactionManager.StartTransaction()
                currentlayout = tr.GetObject(layoutMgr.GetLayoutId(layoutMgr.CurrentLayout), OpenMode.ForRead)

                tr.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return currentlayout

    End Function
    ''' <summary>
    ''' Builds one TextStyle per named text style in the active drawing. It returns Nothing, not a
    ''' partial list, when an AutoCAD error occurs.
    ''' </summary>
    Public Function GetDWGFontStyleList() As ObservableCollection(Of Skyline.TextStyle)


        Dim tvm As New System.Collections.ObjectModel.ObservableCollection(Of Skyline.TextStyle)

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database ' Get database
        Using tr As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                Dim acTextStyTbl As TextStyleTable = TryCast(tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead), TextStyleTable)

                For Each tsr As ObjectId In acTextStyTbl
                    ' DoEvents lets the Windows message queue run between records, so the UI stays
                    ' responsive during long tables.
                    System.Windows.Forms.Application.DoEvents()
                    Dim acTextStyTblRec As TextStyleTableRecord = tr.GetObject(tsr, OpenMode.ForRead)
                    ' Records with an empty name are skipped.
                    If Not acTextStyTblRec.Name = "" Then

                        Dim nsty As New Skyline.TextStyle

                        With nsty
                            .Width = acTextStyTblRec.XScale
                            .Bold = acTextStyTblRec.Font.Bold
                            .Italic = acTextStyTblRec.Font.Italic
                            .FontName = acTextStyTblRec.FileName
                            .FontSize = acTextStyTblRec.TextSize
                            .TextStyleName = acTextStyTblRec.Name
                            .ObliqueAngle = acTextStyTblRec.ObliquingAngle
                        End With

                        tvm.Add(nsty)
                    End If

                Next
                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Clearing the list here makes a failed read return Nothing after the transaction
                ' is disposed.
                tvm = Nothing
            End Try


        End Using

        Return tvm
    End Function
    ''' <summary>
    ''' Renders text with the given font and colours onto a bitmap sized to fit the text. The caller
    ''' owns the returned image and must dispose it.
    ''' </summary>
    Public Function DrawText(text As String, font As Font, textColor As Color, backColor As Color) As System.Drawing.Image
        'first, create a dummy bitmap just to get a graphics object
        Dim img As System.Drawing.Image = New Bitmap(1, 1)
        ' A 1×1 bitmap exists only to provide a Graphics object for measuring the text.
        Dim drawing As Graphics = Graphics.FromImage(img)

        'measure the string to see how big the image needs to be
        Dim textSize As SizeF = drawing.MeasureString(text, font)

        'free up the dummy image and old graphics object
        img.Dispose()
        drawing.Dispose()

        'create a new image of the right size
        img = New Bitmap(Math.Max(1, CType(textSize.Width, Integer)), Math.Max(1, CType(textSize.Height, Integer)))

        ' The bitmap just created has the measured size converted to whole pixels, with a minimum
        ' of 1. A measurement of 37.6 × 14.2 gives 38 × 14, and an empty string still yields a 1 ×
        ' 1 image.
        drawing = Graphics.FromImage(img)

        'paint the background
        drawing.Clear(backColor)

        'create a brush for the text
        Dim textBrush As Brush = New SolidBrush(textColor)

        drawing.DrawString(text, font, textBrush, 0, 0)

        drawing.Save()

        textBrush.Dispose()

        drawing.Dispose()

        ' Only the brush and the Graphics object are disposed, so the image stays usable by the
        ' caller.
        Return img

    End Function

End Module
