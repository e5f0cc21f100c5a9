' Helper routines for an AutoCAD add-in that work on the active document's database. They create
' or update layers and text styles, draw viewports, lines, polylines, text and wipeouts, read and
' write extended entity data, prompt the user for points and entities, and do small 2D point and
' angle sums. Most database routines follow the same path: take MdiActiveDocument, start a
' transaction, open paper space or model space for write, append the new entity, register it with
' the transaction and commit. Drawing routines call DoesLayerExist and then CreateLayer before
' assigning a layer, so a missing layer is made first with default color and the Continuous
' linetype. Extended data written by SetxData and SetXdata_NET keeps the application name in its
' first value, and that name is registered in the same transaction before the data is attached.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module BSD_Acad_Utilities

    ''' <summary>
    ''' Holder for one color choice. LoadAcadColors fills only ColorNumber and Name, so Red, Green
    ''' and Blue stay at zero in that list.
    ''' </summary>
    Public Class LayerColor
        Public Sub New()

        End Sub
        Public Property ColorNumber As Integer
        Public Property Name As String
        Public Property Red As Short
        Public Property Blue As Short
        Public Property Green As Short
    End Class

    ''' <summary>
    ''' Name and description pair that ReadLinetypes fills once for each linetype in the drawing.
    ''' </summary>
    Public Class AcadLineType
        Public Sub New()

        End Sub

        Public Property Name As String
        Public Property Description As String
    End Class

    ''' <summary>
    ''' Picks which allowed classes GetEntity adds to its prompt. None leaves the pick open to any
    ''' entity. Polyline admits lightweight, 2D and 3D polylines.
    ''' </summary>
    Public Enum EntityTypeRestriction As Integer
        None = 0
        Line = 1
        Polyline = 2
    End Enum

    ''' <summary>
    ''' Registers an application name so extended data can be stored under it. The table is opened
    ''' for read and upgraded only when the name is missing. When the name already exists nothing is
    ''' committed, and disposing the transaction ends the read-only open with no change to the
    ''' drawing.
    ''' </summary>
    Public Sub AddRegAppTableRec(ByVal appName As String)

        ' Works on the active document without taking a document lock, so callers outside a
        ' command context must lock it themselves.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rat As RegAppTable = TryCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
            If Not rat.Has(appName) Then
                rat.UpgradeOpen()
                Dim ratr = New RegAppTableRecord With {
                    .Name = appName
                }
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                tr.Commit()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Angle in radians of the vector from pt1 to pt2, measured from the positive X axis. Only the
    ''' first two elements of each array are read. Vector2d.Angle gives a value from 0 up to 2 pi,
    ''' so (0,0) to (0,5) gives pi/2 and (0,0) to (-1,0) gives pi.
    ''' </summary>
    Public Function AngleFromXAxis(pt1 As Double(), pt2 As Double()) As Double
        Dim x1 As Double = pt1(0)
        Dim y1 As Double = pt1(1)
        Dim x2 As Double = pt2(0)
        Dim y2 As Double = pt2(1)
        Dim v2d As Autodesk.AutoCAD.Geometry.Vector2d = New Autodesk.AutoCAD.Geometry.Point2d(x1, y1).GetVectorTo(New Autodesk.AutoCAD.Geometry.Point2d(x2, y2))
        Return v2d.Angle
    End Function

    ''' <summary>
    ''' Same sum as the array overload, but it takes Point3d values and drops Z. When
    ''' returnAsDegress is set, the radian angle is passed through R2D before it is returned.
    ''' </summary>
    Public Function AngleFromXAxis(pt1 As Point3d, pt2 As Point3d, Optional returnAsDegress As Boolean = False) As Double
        Dim v2d As Autodesk.AutoCAD.Geometry.Vector2d = New Autodesk.AutoCAD.Geometry.Point2d(pt1.X, pt1.Y).GetVectorTo(New Autodesk.AutoCAD.Geometry.Point2d(pt2.X, pt2.Y))
        Dim angle As Double = v2d.Angle
        If returnAsDegress Then
            angle = R2D(angle)
        End If
        Return angle
    End Function

    ''' <summary>
    ''' Formats a radian angle with the given angular unit format and number of decimal places. The
    ''' string comes back typed as Object.
    ''' </summary>
    Public Function AngleToString(angle As Double, acAngleFormat As Autodesk.AutoCAD.Runtime.AngularUnitFormat, prec As Integer) As Object
        Return Autodesk.AutoCAD.Runtime.Converter.AngleToString(angle, acAngleFormat, prec)
    End Function

    ''' <summary>
    ''' Creates a layer or, when one of that name exists, overwrites its color and linetype, and
    ''' returns the record; an AutoCAD exception gives Nothing. layerColor is an ACI index, so the
    ''' default 0 gives the ByBlock color. The linetype must already be loaded in the linetype
    ''' table, or the Item lookup throws and the error branch runs.
    ''' </summary>
    Public Function CreateLayer(ByVal layerName As String, Optional ByVal layerColor As Integer = 0, Optional ByVal lineType As String = "Continuous") As LayerTableRecord
        Dim bReturn As Boolean = True

        Dim ACADApp As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = ACADApp.Database
        Dim ltblrcdLayer As LayerTableRecord = Nothing

        Try

            Using acTrans As Transaction = ACADApp.TransactionManager.StartTransaction()
                ' Check if there is already a layer with 
                ' the same name as the one being added
                SymbolUtilityServices.ValidateSymbolName(layerName, False)
                ' ValidateSymbolName above throws for a name with characters not allowed in symbol
                ' tables, which sends control to the Catch before anything is opened for write.
                Dim ltblLayer As LayerTable = TryCast(acTrans.GetObject(acCurDb.LayerTableId,
                                                           OpenMode.ForRead), LayerTable)
                Dim lttLineType As LinetypeTable = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForRead)
                If ltblLayer.Has(layerName) Then
                    ' Existing layer: only color and linetype are replaced. Its name, on/off,
                    ' freeze and lock states are left as they were.
                    ltblrcdLayer = TryCast(acTrans.GetObject(ltblLayer.Item(layerName), OpenMode.ForWrite), LayerTableRecord)
                    ltblrcdLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, layerColor)
                    ltblrcdLayer.LinetypeObjectId = lttLineType.Item(lineType)
                Else
                    ' Otherwise, attempt to create one
                    ltblrcdLayer = New LayerTableRecord

                    'Assign to info for the layer
                    ltblrcdLayer.Name = layerName
                    ' New layer: it gets its name and color before being added to the table, and
                    ' the table is upgraded for write only at this point.
                    ltblrcdLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, layerColor)

                    ' Upgrade the layer table for write
                    ltblLayer.UpgradeOpen()

                    ' Append the new layer to the collection
                    Dim ltblrcdId As ObjectId = ltblLayer.Add(ltblrcdLayer)

                    ' Add the layer record to the transaction
                    acTrans.AddNewlyCreatedDBObject(ltblrcdLayer, True)

                    ' Give the layer the requested linetype
                    ltblrcdLayer.UpgradeOpen()
                    ' If the linetype is not loaded, Item throws after the layer was added but
                    ' before Commit, so the transaction is discarded and no layer is left behind.
                    ltblrcdLayer.LinetypeObjectId = lttLineType.Item(lineType)
                End If
                ' Save the layer to the drawing
                acTrans.Commit()
            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' With a debugger attached the error breaks into it instead of showing a message.
            ' Either way the method returns Nothing.
            If Debugger.IsAttached Then
                Debugger.Break()
            Else
                MessageBox.Show("Error creating layer, " & layerName)
            End If
            ltblrcdLayer = Nothing
        End Try
        Return ltblrcdLayer
    End Function

    ''' <summary>
    ''' Case-insensitive check for a layer name. It walks every layer record and compares
    ''' upper-cased names. The document is locked during the walk. An AutoCAD exception is swallowed
    ''' and reported as False.
    ''' </summary>
    Public Function DoesLayerExist(ByVal layername As String) As Boolean
        Dim bLayerExits As Boolean = False
        Dim acADoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acADoc.LockDocument()
        Try
            Dim acCurDb As Database = acADoc.Database
            Dim acLyrTbl As LayerTable
            Dim acLyrTblRec As LayerTableRecord
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                ' The first match ends the loop. For "Walls" a record named "WALLS" counts as a
                ' match.
                For Each layerId As ObjectId In acLyrTbl
                    acLyrTblRec =
                            acTrans.GetObject(layerId, OpenMode.ForWrite)
                    If layername.ToUpper = acLyrTblRec.Name.ToUpper Then
                        bLayerExits = True
                        Exit For
                    End If
                Next layerId
                ' The loop only reads names, so the transaction is aborted and the drawing is left
                ' as it was.
                acTrans.Abort()
            End Using
        Catch e As Autodesk.AutoCAD.Runtime.Exception
        End Try
        End Using
        Return bLayerExits
    End Function

    ''' <summary>
    ''' Puts a wipeout behind an existing COM text object, groups the two under grpName, can rotate
    ''' both, and tags them with extended data. The wipeout outline is the text's bounding box,
    ''' drawn in paper space on the text's layer. The text is brought above the wipeout in draw
    ''' order. AutoCAD exceptions are swallowed, and the function's return value stays Nothing.
    ''' </summary>
    Public Function CreateWipeout(ByRef txt As Autodesk.AutoCAD.Interop.Common.AcadText, ByRef i As Integer, bandName As String, Optional grpName As String = "", Optional ang As Double = 0, Optional pt As Object = Nothing) As Object
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim wPolyId As ObjectId
            Dim pnts As New Point2dCollection(5)
            Dim tmpPnts, u As Object
            Dim xDpoint(3) As Short
            Dim xTpoint(3) As Object
            Dim bScaleBySheet As Boolean = True

            ' Extended data layout passed to SetXdata_NET. Group code 1001 holds the application
            ' name, built from a fixed prefix plus bandName. The next three values use 1000
            ' (string) codes and hold DwgDB, alignID and the band's sequence number i.
            xDpoint(0) = 1001
            xTpoint(0) = "AD_SHT032404" & bandName

            xDpoint(1) = 1000
            xTpoint(1) = DwgDB

            xDpoint(2) = 1000
            xTpoint(2) = alignID ' Which alignment this data band is populating

            xDpoint(3) = 1000
            xTpoint(3) = i  'sequence order of data band on this sheet


            Using doc.LockDocument()

            ' The setting read here decides the text rotation below: True turns the text by ang
            ' minus pi, False turns it by ang.
            bScaleBySheet = US.GetSettingsBatch(globalDbs, "AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim dictObj As DBDictionary = trans.GetObject(db.GroupDictionaryId, OpenMode.ForRead)

                ' The group is stored under grpName. SetAt replaces any entry already held under
                ' that name in the group dictionary.
                Dim grp As New Group(grpName, True)
                dictObj.UpgradeOpen()
                Dim grpId As ObjectId = dictObj.SetAt(grpName, grp)
                trans.AddNewlyCreatedDBObject(grp, True)

                Dim acBlkTbl As BlockTable
                acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                ' The wipeout always goes into paper space, whatever space the text is in.
                acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                ' GetBoundingBox returns the lower-left corner in tmpPnts and the upper-right
                ' corner in u, as arrays. Five points trace the rectangle and repeat the first to
                ' close it. A box from (10,20) to (30,25) gives (10,20), (10,25), (30,25),
                ' (30,20), (10,20).
                txt.GetBoundingBox(tmpPnts, u)
                pnts.Add(New Point2d(tmpPnts(0), tmpPnts(1)))
                pnts.Add(New Point2d(tmpPnts(0), u(1)))
                pnts.Add(New Point2d(u(0), u(1)))
                pnts.Add(New Point2d(u(0), tmpPnts(1)))
                pnts.Add(New Point2d(tmpPnts(0), tmpPnts(1)))
                Dim wpo As Wipeout = New Wipeout()
                wpo.SetDatabaseDefaults(db)
                ' SetFrom takes the closed outline and a normal; a normal along positive Z keeps
                ' the wipeout in the XY plane.
                wpo.SetFrom(pnts, New Vector3d(0, 0, 0.1))
                wpo.Layer = txt.Layer
                ' WIPEOUTFRAME is a drawing-wide setting. Setting it to 0 hides the frames of
                ' every wipeout in the drawing, not only this one.
                If wpo.HasFrame Then
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("WIPEOUTFRAME", 0)
                End If
                acBlkTblRec.AppendEntity(wpo)
                trans.AddNewlyCreatedDBObject(wpo, True)
                ' Rotation happens only for a positive ang in radians, so a zero or negative angle
                ' leaves both objects as drawn. The wipeout turns about the centre of its extents,
                ' and the text turns about pt. With ang 2 and the sheet setting True, the wipeout
                ' turns by 2 radians and the text by 2 minus pi, about -1.14.
                If ang > 0 And wpo IsNot Nothing Then
                    Dim ext As Extents3d = wpo.GeometricExtents
                    Dim ptCenter As Point3d = New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, (ext.MinPoint.Z + ext.MaxPoint.Z) / 2)
                    Dim mtxRotate As Matrix3d = Matrix3d.Rotation(ang, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, ptCenter)
                    wpo.TransformBy(mtxRotate)
                    If bScaleBySheet Then
                        txt.Rotate(pt, ang - Math.PI)
                    Else
                        txt.Rotate(pt, ang)
                    End If
                    txt.Update()
                End If

                ' The COM text gives its handle as a hex string. It is parsed to a 64-bit number,
                ' wrapped in a Handle and resolved to an ObjectId, so the same text can be opened
                ' through the managed API. Handle "2A3" becomes 675.
                Dim lngData As Long = Convert.ToInt64(txt.Handle, 16)
                Dim hndDB = New Autodesk.AutoCAD.DatabaseServices.Handle(lngData)
                wPolyId = db.GetObjectId(False, hndDB, 0)
                Dim oText As New DBText

                oText = trans.GetObject(wPolyId, OpenMode.ForRead)
                ' Paper space's draw order table is opened for write so the wipeout and text can
                ' be reordered.
                Dim dr As DrawOrderTable = trans.GetObject(acBlkTblRec.DrawOrderTableId, OpenMode.ForWrite)
                Dim objIDs As New ObjectIdCollection
                objIDs.Add(wpo.ObjectId)
                ' At first the collection holds only the wipeout, which goes to the bottom. The
                ' text id is then added, and both ids are moved to the top together.
                dr.MoveToBottom(objIDs)

                objIDs.Add(oText.ObjectId)
                dr.MoveToTop(objIDs)
                ' The same two-id collection becomes the group's members and then the target of
                ' the extended data.
                grp.InsertAt(0, objIDs)
                ' SetXdata_NET starts its own transaction while this one is still open. Its
                ' changes are nested and are kept only when the outer Commit below runs. If
                ' xTpoint(2) is Nothing, it writes just the application name.
                If SetXdata_NET(xDpoint, xTpoint, objIDs) Then

                End If

                trans.Commit()
            End Using
            End Using
        Catch e As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Creates a new instance of AutoCAD TextStyle
    ''' from a BSD TextSyle
    ''' </summary>
    ''' <param name="BSDTextStyle"></param>
    ''' <param name="SF"></param>
    ''' <param name="setActive"></param>
    ''' <returns></returns>
    Public Function CreateTextStyle(ByRef BSDTextStyle As BSD_TextStyle, SF As Double, Optional setActive As Boolean = True) As ObjectId
        ' An existing style of the same name is updated in place; otherwise a new one is added.
        ' The resulting id is also written back to BSDTextStyle.AcadTextStyleID, because the
        ' parameter is ByRef. After a caught exception, that id is a null ObjectId.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim styleID As ObjectId = New ObjectId
        Try
            Try

                ' Builds the typeface name for the FontDescriptor from the font file name.
                ' "mytext.shx" becomes "mytext". For "D:\fonts\myfont.ttf" the folder is cut at
                ' the last backslash and the extension dropped, giving "myfont". FileName keeps
                ' the full original string.
                Dim filename As String = BSDTextStyle.Font
                If filename.ToLower.EndsWith(".shx") Then
                    filename = filename.Substring(0, BSDTextStyle.Font.Length - 4)
                End If
                If filename.ToLower.EndsWith(".ttf") Then
                    If filename.IndexOf("\") <> -1 Then
                        filename = filename.Substring(filename.LastIndexOf("\") + 1)
                    End If
                    filename = filename.Substring(0, filename.Length - 4)

                End If
                Using doc.LockDocument()
                Using trans As Transaction = doc.Database.TransactionManager.StartTransaction()

                    Dim tst As TextStyleTable = Nothing
                    ' The table is opened for write from the start because a new record may be
                    ' added to it.
                    tst = CType(trans.GetObject(doc.Database.TextStyleTableId, OpenMode.ForWrite), TextStyleTable)
                    Dim tstr As TextStyleTableRecord = Nothing

                    If tst.Has(BSDTextStyle.Name) Then
                        tstr = CType(trans.GetObject(tst(BSDTextStyle.Name), OpenMode.ForWrite), TextStyleTableRecord)
                        tstr.Name = BSDTextStyle.Name

                        ' The descriptor is rebuilt only when the stored file name differs, so a
                        ' style whose font has not changed keeps its current descriptor.
                        If tstr.FileName <> BSDTextStyle.Font Then
                            tstr.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(filename, False, False, 0, 0)
                            tstr.FileName = BSDTextStyle.Font
                        End If
                        ' Oblique is passed through D2R. Height is multiplied by SF, so Height 2.5
                        ' with SF 40 gives a text size of 100. Width sets the X scale.
                        tstr.ObliquingAngle = D2R(BSDTextStyle.Oblique)
                        tstr.TextSize = CDbl(BSDTextStyle.Height) * SF
                        tstr.XScale = CDbl(BSDTextStyle.Width)
                        styleID = tstr.ObjectId
                    Else
                        tstr = New TextStyleTableRecord
                        tstr.Name = BSDTextStyle.Name
                        tstr.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(filename, False, False, 0, 0)
                        tstr.FileName = BSDTextStyle.Font
                        tstr.ObliquingAngle = D2R(BSDTextStyle.Oblique)
                        tstr.TextSize = CDbl(BSDTextStyle.Height) * SF
                        tstr.XScale = CDbl(BSDTextStyle.Width)
                        ' Add returns the new record's id, which is what the caller and
                        ' AcadTextStyleID receive.
                        styleID = tst.Add(tstr)
                        trans.AddNewlyCreatedDBObject(tstr, True)
                    End If
                    trans.Commit()
                    ' The current text style is set after Commit while the lock is still held.
                    ' With setActive off, the drawing's current style is left unchanged.
                    If setActive Then
                        doc.Database.Textstyle = styleID
                    End If
                End Using
                End Using
            Catch ex As Exception
                ' The exception text is shown only when a debugger is attached. Otherwise a short
                ' fixed message is shown.
                If Debugger.IsAttached Then
                    MessageBox.Show("Error creating text style: " & vbCrLf & ex.Message)
                Else
                    MessageBox.Show("Error creating text style.")
                End If
            End Try
        Finally
            doc.LockMode(False)
        End Try
        BSDTextStyle.AcadTextStyleID = styleID
        Return styleID
    End Function

    ''' <summary>
    ''' Adds a locked paper-space viewport centred on ctr with the given width and height. It looks
    ''' down the Z axis and is twisted by twistangle. When Scale is positive, the scale is 1/Scale
    ''' times shtScale, so Scale 50 with shtScale 2 gives 0.04. If bViewportScale is False and
    ''' GroupType is not 2, plain 1/Scale is used instead, here 0.02. The view is then centred on
    ''' target's X and Y.
    ''' </summary>
    Public Function CreateViewport(ctr As Point3d, width As Double, height As Double, twistangle As Double,
                                   Optional DrawLayer As String = "",
                                   Optional Scale As Double = 0,
                                   Optional target As Point3d = Nothing,
                                   Optional ByVal shtScale As Double = 1,
                                   Optional ByVal grpScale As Double = 200
                                   ) As Viewport
        Dim myViewport As Viewport = Nothing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable
                btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                ' Paper space is opened for write, and the editor is switched to paper space
                ' before the viewport is built.
                Dim btrPS As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                ed.SwitchToPaperSpace()

                Dim vprt As New Viewport
                    vprt.CenterPoint = ctr
                    vprt.Width = width
                    vprt.Height = height
                    vprt.ViewDirection = New Vector3d(0, 0, 1)
                    ' DoesLayerExist and CreateLayer each run their own transaction inside this
                    ' one. The layer must exist before vprt.Layer is set, because assigning a name
                    ' that is not in the layer table throws.
                    If DoesLayerExist(DrawLayer) = False Then
                        CreateLayer(DrawLayer)
                    End If
                    vprt.Layer = DrawLayer
                    btrPS.AppendEntity(vprt)
                    tr.AddNewlyCreatedDBObject(vprt, True)
                    vprt.On = True
                    myViewport = vprt
                    vprt.TwistAngle = twistangle
                    ' With Scale at 0 or below, neither the custom scale nor the view centre is
                    ' set, and target is not read.
                    If Scale > 0 Then
                        vprt.CustomScale = (1 / Scale) * shtScale
                        If Not bViewportScale And Not GroupType = 2 Then
                            vprt.CustomScale = (1 / Scale)
                        End If
                        vprt.ViewCenter = New Point2d(target.X, target.Y)
                    End If
                    ' Locking the viewport keeps the scale just set from changing when someone
                    ' later zooms inside it.
                    vprt.Locked = True

                    ed.SwitchToPaperSpace()
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
        Return myViewport
    End Function

    ''' <summary>
    ''' Closes the first open document whose full name contains dwgname, ignoring case; "Sheet1"
    ''' also matches "Sheet10.dwg". With saveit set, the document is saved to its own path.
    ''' Otherwise read-only drawings and never-saved drawings (DWGTITLED 0) are discarded. A saved
    ''' drawing is saved again only if DBMOD shows changes, and is discarded if it has none.
    ''' </summary>
    Public Sub closeDWG(ByVal dwgname As String, Optional saveit As Boolean = False)
        Dim docs As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        For Each doc As Document In docs
            ' DWGTITLED and DBMOD are read through COM for each document visited, before the name
            ' test.
            Dim DW As Object = CType(doc.GetAcadDocument, Autodesk.AutoCAD.Interop.AcadDocument).GetVariable("DWGTITLED")
            Dim DB As Integer = Convert.ToInt32(CType(doc.GetAcadDocument, Autodesk.AutoCAD.Interop.AcadDocument).GetVariable("DBMOD"))
            If doc.Name.ToUpper.Contains(dwgname.ToUpper) Then
                If saveit Then
                    doc.CloseAndSave(doc.Name)
                Else
                    If doc.IsReadOnly Then
                        doc.CloseAndDiscard()
                    Else
                        If Convert.ToInt16(DW) = 0 Then
                            doc.CloseAndDiscard()
                        Else
                            If DB = 0 Then
                                doc.CloseAndDiscard()
                            ElseIf DB <> 0 Then
                                doc.CloseAndSave(doc.Name)
                            End If
                        End If
                    End If

                End If
                ' Only the first matching document is closed, even if others also contain dwgname.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the insertion base point of the drawing file named by MastDWG without opening it in
    ''' the editor. A side database is made with no default drawing and no document, and the file is
    ''' read for shared read access. If anything fails, a message box is shown and the default
    ''' Point3d, the origin, is returned.
    ''' </summary>
    Public Function GetBasePtFromDWG() As Point3d
        Dim rtnPoint As Point3d
        Dim basePt As Point3d
        Dim sourceDb As Database = New Database(False, True)
        Try
            sourceDb.ReadDwgFile(MastDWG, FileOpenMode.OpenForReadAndAllShare, True, "")
            ' CloseInput(True) loads the whole file into memory and then closes the file, so the
            ' drawing is no longer held open once Insbase has been read.
            sourceDb.CloseInput(True)
            Using sourceDb.TransactionManager.StartTransaction()
                basePt = sourceDb.Insbase
            End Using
            sourceDb.Dispose()
            rtnPoint = basePt
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Frees the side database when an exception skipped the normal Dispose above. The
            ' IsDisposed check avoids disposing it twice.
            If Not sourceDb.IsDisposed Then sourceDb.Dispose()
        End Try
        Return rtnPoint
    End Function

    ''' <summary>
    ''' Draws a closed polyline around a text's extents, pushed outward at two corners, in paper
    ''' space or in model space when modelSpace is set. If mt is given, the outline and mt are
    ''' grouped under grpName. Any exception is caught; it breaks into an attached debugger, and the
    ''' collection built so far is returned.
    ''' </summary>
    Public Function DrawPlineCircle(ByRef minExt As Point3d, ByRef maxExt As Point3d, ByRef lyr As String,
                                    xdata As ResultBuffer, Optional mt As MText = Nothing, Optional grpName As String = "", Optional modelSpace As Boolean = False, Optional cntTextLines As Integer = 1) As ObjectIdCollection
        Dim errOccured As Boolean = True
        Dim xlen As Double
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim grpID As ObjectId
        Dim ents As New ObjectIdCollection

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' The offset is half the extents' height divided by cntTextLines: a height of 6
                ' gives 3 for one line and 1.5 for two. minExt moves along the angle D2R gives for
                ' 225 and maxExt along the one for 45. Both are ByRef, so the caller's points
                ' change too.
                xlen = (Math.Abs(maxExt.Coordinate(1) - minExt.Coordinate(1)) * 0.5) / cntTextLines
                minExt = PolarPoint(minExt, D2R(225.0), xlen)
                maxExt = PolarPoint(maxExt, D2R(45.0), xlen)

                Dim btr As BlockTable
                btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrPS As BlockTableRecord = Nothing
                If modelSpace Then
                    btrPS = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Else
                    btrPS = tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                End If
                Dim pLine As Polyline = New Polyline
                pLine.AddVertexAt(0, New Point2d(minExt.X, minExt.Y), 0, 0, 0)
                ' A bulge of 1 on vertices 1 and 3 turns the right and left sides into outward
                ' semicircles, while the bottom and top stay straight. The result is a slot shape
                ' around the text.
                pLine.AddVertexAt(1, New Point2d(maxExt.X, minExt.Y), 1, 0, 0)
                pLine.AddVertexAt(2, New Point2d(maxExt.X, maxExt.Y), 0, 0, 0)
                pLine.AddVertexAt(3, New Point2d(minExt.X, maxExt.Y), 1, 0, 0)
                pLine.Closed = True
                If DoesLayerExist(lyr) = False Then
                    CreateLayer(lyr)
                End If
                pLine.Layer = lyr
                btrPS.AppendEntity(pLine)
                tr.AddNewlyCreatedDBObject(pLine, True)
                ' Without mt, no group is made and ents stays empty, so the caller gets an empty
                ' collection rather than the polyline's id.
                If IsNothing(mt) = False Then
                    Dim dictObj As DBDictionary = tr.GetObject(db.GroupDictionaryId, OpenMode.ForRead)

                    Dim grp As New Group(grpName, True)
                    dictObj.UpgradeOpen()
                    grpID = dictObj.SetAt(grpName, grp)
                    tr.AddNewlyCreatedDBObject(grp, True)

                    ents.Add(mt.ObjectId)
                    ents.Add(pLine.ObjectId)
                    grp.InsertAt(0, ents)
                End If
                tr.Commit()
            End Using
        Catch ex As Exception
            If Debugger.IsAttached Then
                Debugger.Break()
            End If
            errOccured = False
        End Try
        Return ents
    End Function

    ''' <summary>
    ''' Draws a 3D polyline through pnts on layername, in paper space or in model space when Mspace
    ''' is True, and returns it. With spline True nothing is appended or committed and Nothing is
    ''' returned. An error shows a message box and also returns Nothing.
    ''' </summary>
    Public Function Draw3DPolyline(pnts As Point3dCollection, layername As String, Optional isClosed As Boolean = False, Optional Mspace As Boolean = False, Optional spline As Boolean = False) As DBObject
        Dim pline3d As Polyline3d = Nothing
        Dim pllindD As DBObject = Nothing

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim BlockTableRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
        Using tr As Transaction = doc.TransactionManager.StartTransaction

            Dim btr As BlockTable
            btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If Mspace = False Then
                BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
            Else
                BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            End If
            pline3d = Nothing
            Try
                pline3d = New Polyline3d
                If isClosed Then
                    pline3d.Closed = True
                End If

                If DoesLayerExist(layername) = False Then
                    CreateLayer(layername)
                End If
                pline3d.Layer = layername
                ' The polyline is appended to the space and the transaction before any vertex is
                ' added, because AppendVertex needs an owner that is already in the database.
                If spline = False Then
                    BlockTableRecord.AppendEntity(pline3d)
                    tr.AddNewlyCreatedDBObject(pline3d, True)

                    ' Each vertex is also handed to the transaction. Points are used in collection
                    ' order, including Z.
                    For Each pt In pnts
                        Dim p As Point3d = pt
                        Dim vtx As PolylineVertex3d = New PolylineVertex3d(p)
                        pline3d.AppendVertex(vtx)
                        tr.AddNewlyCreatedDBObject(vtx, True)
                    Next
                    tr.Commit()
                    pllindD = pline3d
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Error in AddLine")
            End Try
        End Using
        Return pllindD
    End Function

    ''' <summary>
    ''' Draw polyline in MS LT PS
    ''' </summary>
    ''' <param name="pnts">collection of points</param>
    ''' <param name="layername"></param>
    ''' <param name="isClosed"></param>
    ''' <param name="Mspace">model space?</param>
    ''' <returns>DBObject</returns>
    Public Function Draw2DPolyline(pnts As Point3dCollection, layername As String, Optional width As Double = 0, Optional isClosed As Boolean = False, Optional Mspace As Boolean = False, Optional spline As Boolean = False) As DBObject
        ' Builds a lightweight polyline from the X and Y of each point, dropping Z, with the same
        ' start and end width on every segment. The document is locked for the whole edit. Only
        ' AutoCAD exceptions are caught; they show a message box and return Nothing.
        Dim ln As Polyline = Nothing
        Dim lnObj As DBObject = Nothing

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim per As Point3d
        Dim btr As BlockTable
        Dim BlockTableRecord As BlockTableRecord
        Using dlock = doc.LockDocument()
            Using tr As Transaction = doc.TransactionManager.StartTransaction
                Try

                    btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    If Mspace = False Then
                        BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                    Else
                        BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    End If
                    ln = New Polyline
                    ' SetDatabaseDefaults with no argument takes its defaults from the working
                    ' database.
                    ln.SetDatabaseDefaults()
                    If isClosed Then
                        ln.Closed = True
                    End If
                    If DoesLayerExist(layername) = False Then
                        CreateLayer(layername)
                    End If
                    ln.Layer = layername
                    BlockTableRecord.AppendEntity(ln)
                    Dim cnt As Integer = 0
                    For Each pt In pnts
                        per = pt
                        ' Vertices are numbered 0, 1, 2 in input order. Three points give two
                        ' segments, or three when isClosed is set.
                        ln.AddVertexAt(cnt, New Point2d(per.X, per.Y), 0, width, width)
                        cnt = cnt + 1
                    Next

                    tr.AddNewlyCreatedDBObject(ln, True)
                    tr.Commit()
                    lnObj = ln
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox(ex.Message)
                    lnObj = Nothing
                End Try
            End Using
        End Using
        Return lnObj
    End Function


    ''' <summary>
    ''' Draw Line in MS PS
    ''' </summary>
    ''' <param name="pnt1"></param>
    ''' <param name="pnt2"></param>
    ''' <param name="lyr"></param>
    ''' <returns>DBObject</returns>
    Public Function DrawLine(pnt1 As Point3d, pnt2 As Point3d, lyr As String, Optional xdata As ResultBuffer = Nothing, Optional Mspace As Boolean = False) As DBObject
        ' Creates a Line between the two points on lyr and returns it, in paper space unless
        ' Mspace is True. The application name in xdata must already be registered, through
        ' AddRegAppTableRec or SetxData, because assigning XData under an unregistered name
        ' throws. Errors show a message box and return Nothing.
        Dim rtnLine As DBObject = Nothing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr As BlockTable
            btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim BlockTableRecord As BlockTableRecord
            If Mspace = False Then
                BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
            Else
                BlockTableRecord = TryCast(tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            End If
            Dim ln As Line = Nothing
            Try
                ln = New Line(pnt1, pnt2)
                If DoesLayerExist(lyr) = False Then
                    CreateLayer(lyr)
                End If
                ln.Layer = lyr
                'Attach x-data to the line before appending it to the ModelSpace.
                If IsNothing(xdata) = False Then
                    ln.XData = xdata               ' Attach x-data to the line object.
                End If
                BlockTableRecord.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                tr.Commit()
                rtnLine = ln

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Error in AddLine")
            Finally
                tr.Dispose()
            End Try

            Return rtnLine
        End Using
    End Function


    'Get the tag of an attribute definition selected by the user
    Public Function GetAttributeFromUser(Prompt As String) As String

        ' Prompts for one attribute definition and returns its tag. Cancel, an empty reply and any
        ' other status return Nothing.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oPntOps As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & Prompt)
        oPntOps.SetRejectMessage(vbLf & "Only Attributes may be selected.")
        ' The True flag limits the pick to exactly AttributeDefinition, so other entity types are
        ' rejected with the message above.
        oPntOps.AddAllowedClass(GetType(AttributeDefinition), True)
        oPntOps.AllowNone = True

        Dim oPntRes As PromptEntityResult = doc.Editor.GetEntity(oPntOps)
        Select Case oPntRes.Status
            Case PromptStatus.Cancel
                Return Nothing
            Case PromptStatus.OK
                If IsNothing(oPntRes.ObjectId) = False Then

                    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = doc.TransactionManager
                    Dim tr As Transaction = tm.StartTransaction
                    ' ObjectId.GetObject opens through the top transaction, which is the one
                    ' started on the line above.
                    Dim selObject As DBObject = oPntRes.ObjectId.GetObject(OpenMode.ForRead)
                    Dim oAttdef As AttributeDefinition
                    Try
                        oAttdef = selObject
                        tr.Dispose()
                        tm.Dispose()
                        Return oAttdef.Tag
                    Catch e As Autodesk.AutoCAD.Runtime.Exception
                        Return Nothing
                    End Try
                Else
                    Return Nothing
                End If
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Rubber-bands a rectangle from basepoint and returns the picked opposite corner as a
    ''' Bsd_Point. An empty reply is not accepted, and cancel or any other status returns Nothing.
    ''' </summary>
    Public Function GetCornerFromUser(Prompt As String, basepoint As Bsd_Point) As Bsd_Point

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim rtn As New Bsd_Point

        Dim oPntOps As New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbLf & Prompt, New Point3d(basepoint.x, basepoint.y, basepoint.z))
        oPntOps.AllowNone = False
        oPntOps.UseDashedLine = True
        Dim oPntRes As PromptPointResult = doc.Editor.GetCorner(oPntOps)
        Dim res3D As Point3d
        Select Case oPntRes.Status
            Case PromptStatus.Cancel
                Return Nothing
            Case PromptStatus.None
                Return Nothing
            Case PromptStatus.OK
                res3D = oPntRes.Value
                rtn.x = res3D.X
                rtn.y = res3D.Y
                rtn.z = res3D.Z
                Return rtn
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Rebuilds the shared lists layerlist, ViewportLayers and AreaMapViewportLayers from the
    ''' active drawing. Only layers whose IsUsed flag is set are listed. layerlist keeps layer-table
    ''' order, while the two observable collections get the same names in SortedList key order.
    ''' DoEvents lets the user interface update during both loops.
    ''' </summary>
    Public Function getDWGlayerlist() As List(Of BSD_Layers)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument()
        Dim db As Database
        Dim lyr As BSD_Layers = Nothing
        Dim sortedLayers As SortedList(Of String, ObjectId)
        Dim ltr As LayerTableRecord
        Try
            Try
                db = doc.Database
                ' The three shared collections are replaced with new instances, not cleared, so
                ' anything holding the old instances keeps the previous contents.
                layerlist = New List(Of BSD_Layers)
                ViewportLayers = New System.Collections.ObjectModel.ObservableCollection(Of Skyline_Globals.ViewportLayer)
                AreaMapViewportLayers = New System.Collections.ObjectModel.ObservableCollection(Of Skyline_Globals.AMViewportLayer)
                sortedLayers = New SortedList(Of String, ObjectId)
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                    For Each layerId As ObjectId In lt
                        System.Windows.Forms.Application.DoEvents()
                        ltr = tr.GetObject(layerId, OpenMode.ForWrite)
                        If ltr.IsUsed Then
                            lyr = New BSD_Layers
                            lyr.Name = ltr.Name
                            lyr.Description = ltr.Description
                            lyr.Color = ltr.Color
                            layerlist.Add(lyr)
                        End If
                    Next
                    sortedLayers.Clear()
                    For x As Integer = 0 To layerlist.Count - 1
                        ' Each name is resolved again through GetLayerByName, which takes its own
                        ' lock and transaction for every layer, to get the record's ObjectId for
                        ' the sorted list.
                        ltr = GetLayerByName(layerlist(x).Name)
                        sortedLayers.Add(ltr.Name, ltr.ObjectId)
                    Next
                End Using
                For Each kvp As KeyValuePair(Of String, ObjectId) In sortedLayers
                    Dim vpLayer As New Skyline_Globals.ViewportLayer
                    Dim amLayer As New Skyline_Globals.AMViewportLayer
                    vpLayer.LayerName = kvp.Key
                    amLayer.LayersName = kvp.Key
                    ViewportLayers.Add(vpLayer)
                    AreaMapViewportLayers.Add(amLayer)
                    System.Windows.Forms.Application.DoEvents()
                Next
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
            End Try
        Finally
            doc.LockMode(False)
        End Try
        End Using
        Return layerlist
    End Function

    ''' <summary>
    ''' Prompts for one entity and returns it opened for read, or Nothing if the prompt does not end
    ''' with OK. The transaction is disposed before the return, so the caller gets an object whose
    ''' transaction has already ended.
    ''' </summary>
    Public Function GetEntity(promptMessage As String, Optional typeRestriction As EntityTypeRestriction = EntityTypeRestriction.None) As Entity
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim peo As New PromptEntityOptions(promptMessage)
        Select Case typeRestriction
            Case EntityTypeRestriction.None
            Case EntityTypeRestriction.Line
                peo.SetRejectMessage(vbLf & "Please select a Line object.")
                peo.AddAllowedClass(GetType(Line), True)
            Case EntityTypeRestriction.Polyline
                peo.SetRejectMessage(vbLf & "Please select a Polyline object.")
                peo.AddAllowedClass(GetType(Polyline), True)
                peo.AddAllowedClass(GetType(Polyline2d), True)
                peo.AddAllowedClass(GetType(Polyline3d), True)
        End Select
        Dim per As PromptEntityResult = doc.Editor.GetEntity(peo)
        If Not per.Status = PromptStatus.OK Then
            Return Nothing
        Else
            Dim ent As Entity = Nothing
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                ent = tr.GetObject(per.ObjectId, OpenMode.ForRead)
            End Using
            Return ent
        End If
    End Function

    ''' <summary>
    ''' Case-insensitive lookup that walks the layer table and returns the first matching record. It
    ''' returns Nothing when no name matches or an AutoCAD exception occurs. The match is returned
    ''' from inside the Using block, so its transaction is disposed on the way out.
    ''' </summary>
    Public Function GetLayerByName(name As String) As LayerTableRecord
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument()
        Try
            Try
                Dim db As Database = doc.Database
                Dim ltr As LayerTableRecord
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                    For Each layerId As ObjectId In lt
                        ltr = tr.GetObject(layerId, OpenMode.ForWrite)
                        If ltr.Name.ToUpper = name.ToUpper Then
                            Return ltr
                        End If
                    Next
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        Finally
            doc.LockMode(False)
        End Try
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the layer name of the entity with the given id, under a document lock. An id for a
    ''' non-entity object fails the implicit cast and the exception reaches the caller.
    ''' </summary>
    Public Function GetLayerFromObjectID(ByVal id As ObjectId) As String

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using lockdoc = doc.LockDocument

            Dim db As Database = doc.Database

            '-  Retrieving the layer assigned to an entity

            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                Return ent.Layer
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns every extended data value the entity carries under a fixed application name,
    ''' starting with the 1001 name entry, or Nothing if it has none.
    ''' </summary>
    Public Function GetLDXData(ent As Entity) As TypedValue()
        Dim rb As ResultBuffer = ent.GetXDataForApplication("MELVOVO_LD_052412")
        If rb IsNot Nothing Then
            Dim tvs As TypedValue() = rb.AsArray()
            Return tvs
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Opens the object for read in a short transaction and returns it. An AutoCAD exception, such
    ''' as an erased id, gives Nothing.
    ''' </summary>
    Public Function GetObjectbyID(id As ObjectId) As DBObject
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Try
                If IsNothing(id) = False Then
                    Dim obj As DBObject = tr.GetObject(id, OpenMode.ForRead)
                    Return obj
                End If
                Return Nothing
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Creates single-line text at pPoint with the AutoCAD style stored in
    ''' textStyle.AcadTextStyleID, so CreateTextStyle must have run for that style first. Rotation
    ''' comes from textStyle.Angle unless overrideTextAngle is non-zero; that value replaces it
    ''' unchanged. Height is textStyle.Height times SF, so 2.5 and 40 give 100. The color is an ACI
    ''' index.
    ''' </summary>
    Public Function DrawText(pPoint As Point3d, strText As String, drawInMSpace As Boolean, textStyle As BSD_TextStyle, SF As Double, Optional xdata As ResultBuffer = Nothing, Optional overrideTextAngle As Double = 0, Optional forceAcadAttachementType As AttachmentPoint = Nothing) As DBObject
        Dim rtnObject As DBObject

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr As BlockTable
            btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim BlockTableRecord As BlockTableRecord = Nothing
            If drawInMSpace Then
                BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Else
                BlockTableRecord = tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
            End If
            Using oText As New DBText
                oText.TextStyleId = textStyle.AcadTextStyleID
                oText.SetFromStyle()
                ' For any justification other than left, AutoCAD places the text by
                ' AlignmentPoint; for left-justified text Position is used. Both are set to pPoint
                ' so either case lands at the same place.
                oText.Justify = GetAcadTextAlignment(textStyle.Just)
                oText.AlignmentPoint = pPoint

                If DoesLayerExist(textStyle.Layer) = False Then
                    CreateLayer(textStyle.Layer)
                End If
                oText.Layer = textStyle.Layer
                oText.Position = pPoint
                oText.Rotation = D2R(textStyle.Angle)
                If overrideTextAngle <> 0 Then
                    oText.Rotation = overrideTextAngle
                End If
                oText.WidthFactor = CDbl(textStyle.Width)

                oText.Height = CDbl(textStyle.Height) * SF
                oText.ColorIndex = textStyle.Color
                oText.TextString = strText

                ' xdata may be Nothing. Otherwise its application name must already be registered.
                oText.XData = xdata
                ' AppendEntity returns the new id, and GetObject reopens that same text for read
                ' through the open transaction. That object is what the caller receives.
                rtnObject = BlockTableRecord.AppendEntity(oText).GetObject(OpenMode.ForRead)
                tr.AddNewlyCreatedDBObject(oText, True)
                tr.Commit()
                Return rtnObject
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Sets a COM layer's true color from an ACI number given as text. If the COM color object
    ''' rejects the number, index 7 is used instead, and the assignment in Finally runs either way.
    ''' Text that is not numeric makes CInt throw InvalidCastException, which is not caught here.
    ''' </summary>
    Sub SetTextStyleColor(ByRef lyr As Autodesk.AutoCAD.Interop.Common.AcadLayer, stycolor As String)
        Dim cmTextColor As New Autodesk.AutoCAD.Interop.Common.AcadAcCmColor
        Try
            cmTextColor.ColorIndex = CInt(stycolor)
        Catch ex As System.Runtime.InteropServices.COMException
            cmTextColor.ColorIndex = 7
        Finally
            lyr.TrueColor = cmTextColor
        End Try
    End Sub


    ''' <summary>
    ''' Erases every entity that carries extended data under XdataAppName, found by SelectAll with a
    ''' filter on the application name. It returns True whether or not anything matched, and False
    ''' only after an AutoCAD exception.
    ''' </summary>
    Public Function EraseAllbyAppname(XdataAppName As String)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim Psr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
            Dim tvs(0) As TypedValue

            ' DxfCode.ExtendedDataRegAppName is group code 1001, so the filter matches entities
            ' that have any extended data under that name.
            tvs.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XdataAppName), 0)
            Dim sf_X As New SelectionFilter(tvs)
            Psr = ed.SelectAll(sf_X)

            If Psr.Status = PromptStatus.OK Then
                Dim doc_1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Using doc_1.LockDocument
                    Dim acCurDb__2 As Database = doc_1.Database
                    Using tr As Transaction = acCurDb__2.TransactionManager.StartTransaction()
                        ' All matches are erased in one locked transaction, and one Commit covers
                        ' them all.
                        For Each sel As ObjectId In Psr.Value.GetObjectIds
                            Dim frameObj As Entity = tr.GetObject(sel, OpenMode.ForWrite)
                            frameObj.Erase()
                        Next
                        tr.Commit()
                    End Using
                End Using
                Return True
            End If
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a justification word to an AttachmentPoint. "Left", "Right" and "Center" map to the
    ''' bottom row, so "Left" and "BottomLeft" give the same result. Any word not listed, including
    ''' Nothing, returns defaultAlignment.
    ''' </summary>
    Public Function GetAcadTextAlignment(alignment As String, Optional defaultAlignment As AttachmentPoint = AttachmentPoint.BottomLeft) As AttachmentPoint
        Select Case alignment
            Case "Left"
                Return AttachmentPoint.BottomLeft
            Case "Right"
                Return AttachmentPoint.BottomRight
            Case "Center"
                Return AttachmentPoint.BottomCenter
            Case "TopLeft"
                Return AttachmentPoint.TopLeft
            Case "TopRight"
                Return AttachmentPoint.TopRight
            Case "TopCenter"
                Return AttachmentPoint.TopCenter
            Case "MiddleLeft"
                Return AttachmentPoint.MiddleLeft
            Case "MiddleRight"
                Return AttachmentPoint.MiddleRight
            Case "MiddleCenter"
                Return AttachmentPoint.MiddleCenter
            Case "BottomLeft"
                Return AttachmentPoint.BottomLeft
            Case "BottomRight"
                Return AttachmentPoint.BottomRight
            Case "BottomCenter"
                Return AttachmentPoint.BottomCenter
        End Select
        Return defaultAlignment
    End Function

    ''' <summary>
    ''' Sets the current view to span the rectangle from minPoint to maxPoint. Width and height are
    ''' the coordinate differences, and the centre is the midpoint: (0,0) to (100,50) gives a 100 by
    ''' 50 view centred at (50,25). The view change itself is made by SetCurrentView, not by the
    ''' transaction.
    ''' </summary>
    Public Sub ZoomToWindow(minPoint As Point2d, maxPoint As Point2d)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Dim acCurDb As Database = acDoc.Database
        Dim ctView As Autodesk.AutoCAD.DatabaseServices.ViewTableRecord
        ctView = ed.GetCurrentView()

        Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
            ctView.Width = maxPoint.X - minPoint.X
            ctView.Height = maxPoint.Y - minPoint.Y
            ctView.CenterPoint = New Point2d(minPoint.X + (ctView.Width / 2.0), minPoint.Y + (ctView.Height / 2.0))
            ed.SetCurrentView(ctView)
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Adds a DBText at the paper-space origin with the style's AutoCAD text style, justification,
    ''' width factor and layer, commits it and returns it; the text stays in the drawing. Height is
    ''' not set from textStyle, so it comes from the AutoCAD style through SetFromStyle.
    ''' </summary>
    Public Function GetActualTextWidth(strText As String, ByVal textStyle As BSD_TextStyle, SF As Double) As DBObject
        Dim txtWidth As Double = 0
        Dim rtnobj As DBObject
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr As BlockTable
            btr = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim BlockTableRecord As BlockTableRecord
            BlockTableRecord = tr.GetObject(btr(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

            Using oText As New DBText
                oText.TextStyleId = textStyle.AcadTextStyleID
                oText.SetFromStyle()
                oText.Justify = GetAcadTextAlignment(textStyle.Just)

                If DoesLayerExist(textStyle.Layer) = False Then
                    CreateLayer(textStyle.Layer)
                End If

                oText.WidthFactor = CDbl(textStyle.Width)
                oText.Layer = textStyle.Layer
                oText.Position = New Point3d(0, 0, 0)
                oText.TextString = strText
                rtnobj = BlockTableRecord.AppendEntity(oText).GetObject(OpenMode.ForRead)
                tr.AddNewlyCreatedDBObject(oText, True)
                ' Bounds has a value because the text is already in the database. The span is the
                ' X distance across its box, so a box from 0 to 12.5 gives 12.5.
                txtWidth = Math.Abs(oText.Bounds.Value.MaxPoint.X - oText.Bounds.Value.MinPoint.X)

            End Using
            tr.Commit()
        End Using

        Return rtnobj
    End Function

    ''' <summary>
    ''' Prompts for a point and returns it as a Bsd_Point. An empty reply is accepted but returns
    ''' Nothing, the same as cancel or any other status.
    ''' </summary>
    Public Function GetPointFromUser(Prompt As String) As Bsd_Point
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim pso As New PromptSelectionOptions
        pso.MessageForAdding = "Select entities: "
        Dim pthres As PromptPointResult

        Dim opts As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbLf & Prompt)
        opts.AllowNone = True

        pthres = doc.Editor.GetPoint(opts)

        Select Case pthres.Status
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.None
                Return Nothing
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel
                Return Nothing
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK

                Dim basept As Point3d = pthres.Value
                Dim returnpnt As New Bsd_Point
                returnpnt.x = basept.X
                returnpnt.y = basept.Y
                returnpnt.z = basept.Z
                Return returnpnt
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Returns the direction halfway between the incoming segment ptPrev to ptCenter and the
    ''' outgoing segment ptCenter to ptNext. The value is passed through R2D, and through D2R again
    ''' when returnAsRadians is set.
    ''' </summary>
    Public Function GetTangentAngleAtPoint(ptPrev As Point3d, ptCenter As Point3d, ptNext As Point3d, Optional forceRightSideUp As Boolean = False, Optional returnAsRadians As Boolean = False) As Object
        Dim angPrevToCenter As Double = AngleFromXAxis(ptPrev, ptCenter)
        Dim angCenterToNext As Double = AngleFromXAxis(ptCenter, ptNext)
        Dim Angletan As Double
        ' IEEERemainder wraps the turn into the range minus pi to pi, so the average takes the
        ' short way round. An incoming 6.109 and outgoing 0.175 radians differ by -5.934, which
        ' wraps to 0.349. The halfway value is then 6.109 + 0.175 = 6.283 radians, not half of
        ' that.
        Dim angDiff As Double = Math.IEEERemainder(angCenterToNext - angPrevToCenter, 2 * Math.PI)
        Angletan = R2D(angPrevToCenter + 0.5 * angDiff)
        If forceRightSideUp Then
            ' When the R2D value lies strictly between 90 and 270 it gains 180, so text laid along
            ' the path is not upside down. The result is not wrapped afterward, so it can fall
            ' below 0 or pass 360.
            If Angletan > 90 AndAlso Angletan < 270 Then
                Angletan += 180
            End If
        End If

        If returnAsRadians Then
            Return D2R(Angletan)
        Else
            Return Angletan
        End If
    End Function

    ''' <summary>
    ''' For each id, shows one message box per extended data value with its type code and value.
    ''' Entities without extended data are skipped. It returns True whenever it finishes, and
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function GetXdata_NET(xdataType As Short(), xdata As Object(), all_oids As ObjectIdCollection) As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument
            Dim acCurDb__2 As Database = doc.Database
            Using tr As Transaction = acCurDb__2.TransactionManager.StartTransaction()
                For Each id As ObjectId In all_oids
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite)
                    Dim rb As ResultBuffer = ent.XData
                    If rb Is Nothing Then Continue For
                    Dim tvs() As TypedValue = rb.AsArray()
                    If Not tvs Is Nothing Then
                        For Eachtv As Integer = 0 To tvs.Length - 1
                            MsgBox(String.Format(vbLf & "TypeCode {0}, Value {1}", tvs(Eachtv).TypeCode, tvs(Eachtv).Value))
                        Next
                    End If
                Next
                tr.Commit()
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Returns the value at index 2 of element's extended data under appnamestr, as a string, or
    ''' Nothing on any failure. element is late-bound: its Handle is read as a hex string, parsed
    ''' and resolved in the active database. The entity must exist there and must not be erased.
    ''' </summary>
    Public Function GetXdata_NET_Str_Single(ByVal appnamestr As String, element As Object) As String
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tr As Transaction = Nothing
        Dim xdata As String = Nothing
        Try
            If element Is Nothing Then
                Return Nothing
            End If

            Dim handleStr As String = ""

            ' Each conversion step has its own Try, so a missing Handle member, a non-hex string
            ' or an unknown handle each end in Nothing rather than an exception.
            Try
                handleStr = element.Handle.ToString()
            Catch
                Return Nothing
            End Try

            Dim acadHandle As Handle

            Try
                acadHandle = New Handle(Convert.ToInt64(handleStr, 16))
            Catch
                Return Nothing
            End Try

            Dim acadId As ObjectId
            Try
                acadId = db.GetObjectId(False, acadHandle, 0)
            Catch
                Return Nothing
            End Try
            If acadId.IsNull OrElse Not acadId.IsValid Then
                Return Nothing
            End If

            If db IsNot acadId.Database Then
                Return Nothing
            End If

            tr = db.TransactionManager.StartTransaction()
            Dim ent As Entity = TryCast(tr.GetObject(acadId, OpenMode.ForRead, False), Entity)
            If ent Is Nothing OrElse ent.IsErased Then
                tr.Abort()
                Return Nothing
            End If

            Dim resbuf As ResultBuffer = ent.GetXDataForApplication(appnamestr)
            If resbuf Is Nothing Then
                tr.Commit()
                Return Nothing
            End If

            Dim data As TypedValue() = resbuf.AsArray()
            ' Index 0 is the 1001 name, so index 2 is the second value after it. For data written
            ' by CreateWipeout this is the alignID value. A buffer with fewer than three values
            ' returns Nothing.
            If data IsNot Nothing AndAlso data.Length >= 3 Then
                xdata = data(2).Value.ToString()
            End If
            tr.Commit()

            Return xdata
        Catch
            If tr IsNot Nothing Then
                tr.Abort()
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collects, in id order, the value at index 2 of each entity's extended data under appnamestr,
    ''' and adds an empty string for entities without such data. A buffer with fewer than three
    ''' values adds nothing, because the index error is swallowed. In that case the list is shorter
    ''' than all_oids and positions no longer match ids.
    ''' </summary>
    Public Function GetXdata_NET_Str(ByVal appnamestr As String, all_oids As ObjectIdCollection) As List(Of String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim rb As ResultBuffer = New ResultBuffer

        Dim all_Xdata As List(Of String) = New List(Of String)

        Using doc.LockDocument
            Dim acCurDb__2 As Database = doc.Database
            Using tr As Transaction = acCurDb__2.TransactionManager.StartTransaction()
                For Each id As ObjectId In all_oids
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                    rb = ent.GetXDataForApplication(appnamestr)
                    Dim tvs() As TypedValue
                    If Not rb Is Nothing Then
                        tvs = rb.AsArray()
                        If tvs IsNot Nothing Then
                            Try
                                all_Xdata.Add(tvs(2).Value.ToString)
                            Catch ex As System.Exception

                            End Try
                        End If
                    Else
                        all_Xdata.Add("")
                    End If
                Next
                tr.Dispose()
                Return all_Xdata
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Checks the layer table with Has. Any exception returns False after breaking into an attached
    ''' debugger.
    ''' </summary>
    Public Function LayerExists(ByVal layerName As String) As Boolean
        Dim result As Boolean = False

        Dim acadDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acadDB As Database = acadDoc.Database
        Try
            Using acadTrans As Transaction = acadDoc.TransactionManager.StartTransaction()

                Dim lyrTable As LayerTable = TryCast(acadTrans.GetObject(acadDB.LayerTableId, OpenMode.ForRead), LayerTable)

                If lyrTable.Has(layerName) Then
                    result = True
                End If
                acadTrans.Commit()
            End Using
        Catch ex As Exception
            If Debugger.IsAttached Then
                Debugger.Break()
            End If
            result = False
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Loads every linetype ("*") from the named file, located through AutoCAD's support search
    ''' paths, under a document lock. Failures are written to the command line and return False. A
    ''' FilerError is reported as a missing file, and DuplicateRecordName as linetypes that are
    ''' already defined.
    ''' </summary>
    Public Function LoadLinetypes(Filename As String) As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Try
            Dim strFile As String = HostApplicationServices.Current.FindFile(Filename, db, FindFileHint.Default)
            Using doc.LockDocument()
            db.LoadLineTypeFile("*", strFile)
            End Using
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.FilerError Then
                ed.WriteMessage(vbLf & "Could not find file ""{0}"".", Filename)
                Return False
            ElseIf ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.DuplicateRecordName Then
                ed.WriteMessage(vbLf & "Cannot load already defined linetypes.")
                Return False
            Else
                ed.WriteMessage(vbLf & "Exception: {0}", ex.Message)
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns 256 entries for ACI numbers 0 to 255. Numbers 0 to 7 get names, and from 8 on the
    ''' number itself is the name, so entry 42 is named "42".
    ''' </summary>
    Public Function LoadAcadColors() As List(Of LayerColor)
        Dim rtnLayerColors As New List(Of LayerColor)
        Dim l0 As New LayerColor
        l0.ColorNumber = 0
        l0.Name = "ByLayer"
        rtnLayerColors.Add(l0)

        Dim l1 As New LayerColor
        l1.ColorNumber = 1
        l1.Name = "Red"
        rtnLayerColors.Add(l1)

        Dim l2 As New LayerColor
        l2.ColorNumber = 2
        l2.Name = "Yellow"
        rtnLayerColors.Add(l2)

        Dim l3 As New LayerColor
        l3.ColorNumber = 3
        l3.Name = "Green"
        rtnLayerColors.Add(l3)

        Dim l4 As New LayerColor
        l4.ColorNumber = 4
        l4.Name = "Cyan"
        rtnLayerColors.Add(l4)

        Dim l5 As New LayerColor
        l5.ColorNumber = 5
        l5.Name = "Blue"
        rtnLayerColors.Add(l5)

        Dim l6 As New LayerColor
        l6.ColorNumber = 6
        l6.Name = "Magenta"
        rtnLayerColors.Add(l6)

        Dim l7 As New LayerColor
        l7.ColorNumber = 7
        l7.Name = "White"
        rtnLayerColors.Add(l7)

        For x As Short = 8 To 255
            Dim ln As New LayerColor
            ln.ColorNumber = x
            ln.Name = x
            rtnLayerColors.Add(ln)
        Next

        Return rtnLayerColors
    End Function

    ''' <summary>
    ''' Returns the point at distance from ptBase along angle in radians, in the XY plane, with Z
    ''' copied. From (1,2,3) at angle 0 and distance 5 the result is (6,2,3). ptBase needs at least
    ''' three elements.
    ''' </summary>
    Public Function PolarPoint(ptBase As Double(), angle As Double, distance As Double) As Double()
        Dim rtnArrray(2) As Double

        rtnArrray(0) = ptBase(0) + distance * Math.Cos(angle)
        rtnArrray(1) = ptBase(1) + distance * Math.Sin(angle)
        rtnArrray(2) = ptBase(2)

        Return rtnArrray
    End Function

    ''' <summary>
    ''' Point3d form of the same sum. From (0,0,7) at pi/2 and distance 4 the result is (0,4,7) up
    ''' to rounding, because Cos(pi/2) is a tiny non-zero number.
    ''' </summary>
    Public Function PolarPoint(ptBase As Point3d, angle As Double, distance As Double) As Point3d
        Dim rtn As Point3d

        rtn = New Point3d(ptBase.X + (distance * (Math.Cos(angle))), ptBase.Y + (distance * (Math.Sin(angle))), ptBase.Z)
        Return rtn
    End Function

    ''' <summary>
    ''' Lists the name and description of each linetype through the COM Linetypes collection,
    ''' indexed from 0. Any exception is swallowed, and the function then returns Nothing.
    ''' </summary>
    Public Function ReadLinetypes() As List(Of AcadLineType)
        Try
            Dim rtnList As New List(Of AcadLineType)
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = doc.GetAcadDocument
            For lts As Long = 0 To AcadDoc.Linetypes.Count - 1
                Dim newLinetype As New AcadLineType
                newLinetype.Name = AcadDoc.Linetypes.Item(lts).Name
                newLinetype.Description = AcadDoc.Linetypes.Item(lts).Description
                rtnList.Add(newLinetype)
            Next
            Return rtnList
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds a four-value buffer from matching type and value arrays, registers xdata(0) as an
    ''' application if needed, and replaces Ent's extended data. xdataType(0) should be 1001 so that
    ''' the first value is the name being registered. Both arrays need at least four elements, and
    ''' Ent must already be open for write, because this transaction does not open it.
    ''' </summary>
    Public Sub SetxData(xdataType As Short(), xdata As Object(), Ent As DBObject)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim tv() As TypedValue = New TypedValue() {New TypedValue(CType(xdataType(0), Integer), xdata(0)),
                                                   New TypedValue(CType(xdataType(1), Integer), xdata(1)),
                                                   New TypedValue(CType(xdataType(2), Integer), xdata(2)),
                                                   New TypedValue(CType(xdataType(3), Integer), xdata(3))}
        Dim rb As New ResultBuffer(tv)

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim regAppTable As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

            If Not regAppTable.Has(CStr(xdata(0))) Then
                regAppTable.UpgradeOpen()
                Dim regAppTableRecord As New RegAppTableRecord()
                regAppTableRecord.Name = CStr(xdata(0))
                regAppTable.Add(regAppTableRecord)
                tr.AddNewlyCreatedDBObject(regAppTableRecord, True)
            End If
            Ent.XData = rb
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Writes one four-value buffer to every entity in all_oids after registering the application
    ''' name, then unhighlights each entity. It returns True when it finishes, and False after an
    ''' AutoCAD exception.
    ''' </summary>
    Public Function SetXdata_NET(xdataType As Short(), xdata As Object(), all_oids As ObjectIdCollection) As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Decided once, before the loop. Since xdata(1) is then overwritten for each entity, every
        ' entity stores its own layer name, and the caller's array ends up holding the last
        ' entity's layer.
        Dim bUseLayer As Boolean = (xdata(1) = "<By Layer>")
        Try
            Using doc.LockDocument
                Dim acCurDb__2 As Database = doc.Database
                Using tr As Transaction = acCurDb__2.TransactionManager.StartTransaction()
                    Dim regAppTable As RegAppTable = CType(tr.GetObject(acCurDb__2.RegAppTableId, OpenMode.ForRead), RegAppTable)

                    If Not regAppTable.Has(CStr(xdata(0))) Then
                        regAppTable.UpgradeOpen()
                        Dim regAppTableRecord As New RegAppTableRecord()
                        regAppTableRecord.Name = CStr(xdata(0))
                        regAppTable.Add(regAppTableRecord)
                        tr.AddNewlyCreatedDBObject(regAppTableRecord, True)
                    End If
                    For Each id As ObjectId In all_oids
                        Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite)
                        If bUseLayer Then
                            xdata(1) = ent.Layer
                        End If

                        ' When the third value is Nothing, only the 1001 name is written, so
                        ' GetXdata_NET_Str finds fewer than three values for that entity.
                        If IsNothing(xdata(2)) Then
                            Dim rb As ResultBuffer
                            Dim tv() As TypedValue = New TypedValue() {New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), xdata(0))}
                            rb = New ResultBuffer(tv)
                            ent.XData = rb
                        Else
                            Dim xdataBuffer = New TypedValue() {New TypedValue(CType(xdataType(0), Integer), xdata(0)), New TypedValue(CType(xdataType(1), Integer), xdata(1)), New TypedValue(CType(xdataType(2), Integer), xdata(2)), New TypedValue(CType(xdataType(3), Integer), xdata(3))}
                            Dim rb2 As ResultBuffer = New ResultBuffer(xdataBuffer)
                            ent.XData = rb2
                        End If
                        ent.Unhighlight()
                    Next
                    tr.Commit()
                End Using
            End Using
            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Point3d cannot be changed in place, so this helper and the three below build a new point.
    ''' ptOld is ByRef but never assigned, so the caller's point stays the same.
    ''' </summary>
    Public Function SetXAtPoint(ByRef ptOld As Point3d, newXValue As Double) As Point3d
        Dim ptNew As Point3d = New Point3d(newXValue, ptOld.Y, ptOld.Z)

        Return ptNew
    End Function

    Public Function SetYAtPoint(ByRef ptOld As Point3d, newYValue As Double) As Point3d
        Dim ptNew As Point3d = New Point3d(ptOld.X, newYValue, ptOld.Z)

        Return ptNew
    End Function

    ''' <summary>
    ''' Adds to X instead of replacing it: (2,3,0) shifted by 5 gives (7,3,0).
    ''' </summary>
    Public Function ShiftXAtPoint(ByRef ptOld As Point3d, xdist As Double) As Point3d
        Dim ptNew As Point3d = New Point3d(ptOld.X + xdist, ptOld.Y, ptOld.Z)

        Return ptNew
    End Function

    Public Function ShiftYAtPoint(ByRef ptOld As Point3d, ydist As Double) As Point3d
        Dim ptNew As Point3d = New Point3d(ptOld.X, ptOld.Y + ydist, ptOld.Z)

        Return ptNew
    End Function

    ''' <summary>
    ''' Maps a model-space point into paper space through a viewport, by default the editor's
    ''' current one. mtxR takes view-plane coordinates to world coordinates, and its inverse brings
    ''' the world point into the view plane. mtxM2 then moves the view centre onto the viewport
    ''' centre and scales. After an AutoCAD exception, the default point is returned.
    ''' </summary>
    Public Function TranslatePointToPaperSpace(ptToTranslate() As Double, Optional vp As Viewport = Nothing) As Point3d
        Dim bsdPoint3d As Point3d = New Point3d(ptToTranslate)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Try
                If vp Is Nothing Then
                    vp = tr.GetObject(doc.Editor.CurrentViewportObjectId, OpenMode.ForRead)
                End If

                ' Get the parameters of interest from the viewport:
                Dim ptVpCenter As Point3d = vp.CenterPoint
                Dim vecVpNormal As Vector3d = vp.ViewDirection
                Dim ptVpView As Point2d = vp.ViewCenter
                Dim ptVpTarget As Point3d = vp.ViewTarget
                Dim dblVpTwist As Double = vp.TwistAngle
                Dim dblVpViewHeight As Double = vp.ViewHeight / 10
                Dim dblVpSizeRatio As Double = vp.ViewHeight * vp.Width / vp.Height


                ' Create a matrix that will take our point locations to WCS
                Dim mtxR As Matrix3d = Matrix3d.PlaneToWorld(vecVpNormal)
                ' PreMultiplyBy applies the new matrix after the existing one. So mtxR first maps
                ' the view plane to world, then moves it to the view target, then turns it by
                ' minus the twist about the target.
                mtxR = mtxR.PreMultiplyBy _
                                (Matrix3d.Displacement(ptVpTarget - Point3d.Origin))
                mtxR = mtxR.PreMultiplyBy _
                                (Matrix3d.Rotation(-dblVpTwist, vecVpNormal, ptVpTarget))

                ' Now create two vectors: one that takes our point to the viewport
                ' center, and the other that scales the model to the display size

                'Translate the Generated space point to Model Space
                Dim mtxM2 As Matrix3d =
                        Matrix3d.Displacement(ptVpCenter - New Point3d(ptVpView.X,
                                                                     ptVpView.Y, 0))
                ' The scale is viewport height over view height. A 100-unit-high viewport showing
                ' 400 units gives 0.25, so a point 40 units right of the view centre lands 10
                ' units right of the viewport centre.
                mtxM2 = mtxM2.PreMultiplyBy _
                        (Matrix3d.Scaling(vp.Height / vp.ViewHeight, ptVpCenter))

                ' Combine the two vectors into one
                Dim mtxL As Matrix3d = mtxR.Inverse
                ' The product applies mtxL, world to view plane, first and mtxM2 second.
                Dim mtxM As Matrix3d = mtxL.PreMultiplyBy(mtxM2)

                Dim ptTrans As Point3d
                ' Translate the point from generated Model Space
                ptTrans = bsdPoint3d.TransformBy(mtxM)
                Return ptTrans

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        End Using
    End Function
    ''' <summary>
    ''' Changes the state of the layer record with the given id. None clears frozen, locked and off
    ''' together, and each other value sets or clears a single flag. It returns False after an
    ''' AutoCAD exception, breaking into an attached debugger first.
    ''' </summary>
    Public Function EditLayerState(objIDLayer As ObjectId, Optional unlockType As BSD_Enums.LayerLockType = BSD_Enums.LayerLockType.None) As Boolean
        Dim bReturn As Boolean = True
        Try
            Dim acadDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using tr As Transaction = acadDoc.Database.TransactionManager.StartTransaction
                Dim ltr As LayerTableRecord = tr.GetObject(objIDLayer, OpenMode.ForWrite)
                Select Case unlockType
                    Case BSD_Enums.LayerLockType.None
                        ltr.IsFrozen = False
                        ltr.IsLocked = False
                        ltr.IsOff = False
                    Case BSD_Enums.LayerLockType.Freeze
                        ltr.IsFrozen = True
                    Case BSD_Enums.LayerLockType.Thaw
                        ltr.IsFrozen = False
                    Case BSD_Enums.LayerLockType.Lock
                        ltr.IsLocked = True
                    Case BSD_Enums.LayerLockType.Unlock
                        ltr.IsLocked = False
                    Case BSD_Enums.LayerLockType.TurnOn
                        ltr.IsOff = False
                    Case BSD_Enums.LayerLockType.TurnOff
                        ltr.IsOff = True

                End Select

                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Debugger.IsAttached Then
                Debugger.Break()
            End If
            bReturn = False
        End Try
        Return bReturn
    End Function

End Module
