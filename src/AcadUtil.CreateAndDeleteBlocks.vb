' Builds and removes drawing objects in the active AutoCAD document: a bearing table and a locked
' viewport in paper space, a text style, and erasure of extra viewports, a block reference with
' its definition, xdata-tagged entities, a 3D polyline found by handle, and chosen paper-space
' entities. Each routine opens its own transaction on the active or working database, and the ones
' that create styles or viewports or delete blocks also take a document lock around it. Most
' errors are caught and dropped, so callers see Nothing, a null id, False or an unchanged drawing
' instead of an exception.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime

Partial Public Module AcadUtil

    ''' <summary>
    ''' Builds a paper-space Table from tblcontents, one row per dictionary plus a title row. Each
    ''' dictionary needs "Label" and "Bearing" keys. The Bearing text is split on "-" into a bearing
    ''' part and an optional quadrant part. ItemTextStyle names both the text style and the table
    ''' style. Returns Nothing when an AutoCAD exception stops the build.
    ''' </summary>
    Public Function CreateTable(ipt As Point3d, tblcontents As List(Of Dictionary(Of String, String)), maxrows As Integer, drawlayer As String, ItemTextStyle As String) As Table

        Dim tbl As Table = Nothing

        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            ' Cell text height comes from the style's FontSize when it is positive, otherwise from
            ' defaulttextsize.
            Dim txtStyle As TextStyle = GetTextStyleByName(ItemTextStyle)
            Dim textsize As Double = defaulttextsize
            If txtStyle.FontSize > 0 Then
                textsize = txtStyle.FontSize
            End If
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord

                Dim acDbDic As DBDictionary

                Dim acTblStyId As ObjectId

                acBlkTbl = TryCast(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

                ' The table is appended to paper space, not model space.
                acBlkTblRec = TryCast(tr.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                      OpenMode.ForWrite), BlockTableRecord)

                acDbDic = tr.GetObject(db.TableStyleDictionaryId,
                                                       OpenMode.ForRead)

                acTblStyId = ObjectId.Null

                ' A missing table style of that name is created with default settings. The
                ' dictionary is opened for write only for the add and then returned to read.
                If acDbDic.Contains(ItemTextStyle) = True Then
                    acTblStyId = acDbDic.GetAt(ItemTextStyle)
                Else

                Dim acTblSty As TableStyle = New TableStyle()
                acDbDic.UpgradeOpen()
                acTblStyId = acDbDic.SetAt(ItemTextStyle, acTblSty)
                tr.AddNewlyCreatedDBObject(acTblSty, True)
                acDbDic.DowngradeOpen()
                End If

                Dim acTxtStyTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' Falls back to the database's current text style when the named style is not in
                ' the table.
                Dim acTxtStyId As ObjectId = db.Textstyle
                If acTxtStyTbl.Has(ItemTextStyle) Then acTxtStyId = acTxtStyTbl(ItemTextStyle)

                ' Create the table object and set its properties
                Dim acTbl As Table = New Table()
                ' Every cell below uses acTxtStyId as its TextStyleId.
                acTbl.TableStyle = acTblStyId

                ' These first sizes are placeholders. The later SetSize replaces the grid, and
                ' only the widths of the first two columns are set here.
                acTbl.Width = 3.0
                acTbl.SetRowHeight(0.25)
                acTbl.SetSize(1, 2)
                acTbl.SetColumnWidth(3.0)

                acTbl.Columns(0).Width = 0.25

                acTbl.Columns(1).Width = 2.0

                If IsNothing(ipt) Then
                    ipt = New Point3d(ActiveBorder.BdrX, ActiveBorder.BdrY, 0)
                End If
                acTbl.Position = ipt

                ' Data rows start at 1 because row 0 holds the title.
                Dim cnt As Integer = 1
                Dim firstct As Dictionary(Of String, String)
                ' tblcontents must hold at least one entry, and its first Bearing fixes the column
                ' count for the whole table.
                firstct = tblcontents(0)
                Dim bear As String = firstct("Bearing")
                Dim bearcols() As String = bear.Split({"-"}, StringSplitOptions.None)

                ' Rows are entries plus one title row; columns are bearing parts plus one label
                ' column. Example: three entries whose first Bearing is "S10-W" split into 2
                ' parts, giving 4 rows by 3 columns.
                acTbl.SetSize(tblcontents.Count + 1, bearcols.Length + 1)

                acTbl.Cells(0, 0).TextString = "Bearing Table"


                acTbl.Cells(0, 0).TextHeight = 0.125
                acTbl.Cells(0, 0).TextStyleId = acTxtStyId
                acTbl.Cells(0, 0).Alignment = CellAlignment.MiddleCenter
                For Each ct As Dictionary(Of String, String) In tblcontents

                    Dim lab As String = ct("Label")
                    bear = ct("Bearing")
                    bearcols = bear.Split({"-"}, StringSplitOptions.None)
                    Dim quad As String = ""
                    ' bear is reused to hold only the text before the first "-".
                    bear = bearcols(0)
                    If bearcols.Length > 1 Then
                        quad = bearcols(1)

                    End If
                    Dim celalign As CellAlignment = CellAlignment.MiddleLeft
                    ' Only the first data row centres its bearing and quadrant cells; later rows
                    ' left-align them. The label column is always centred.
                    If cnt = 1 Then celalign = CellAlignment.MiddleCenter
                    acTbl.Cells(cnt, 0).TextString = lab
                    acTbl.Cells(cnt, 0).TextHeight = textsize
                    acTbl.Cells(cnt, 0).TextStyleId = acTxtStyId
                    acTbl.Cells(cnt, 0).Alignment = CellAlignment.MiddleCenter

                    acTbl.Cells(cnt, 1).TextHeight = textsize
                    acTbl.Cells(cnt, 1).TextString = bear
                    acTbl.Cells(cnt, 1).TextStyleId = acTxtStyId
                    acTbl.Cells(cnt, 1).Alignment = celalign

                    ' The quadrant column is written, and its width set to 0.75, only for rows
                    ' whose Bearing had a second part.
                    If quad <> "" Then
                        acTbl.Cells(cnt, 2).TextHeight = textsize
                        acTbl.Cells(cnt, 2).TextString = quad
                        acTbl.Cells(cnt, 2).TextStyleId = acTxtStyId
                        acTbl.Cells(cnt, 2).Alignment = celalign
                        acTbl.Columns(2).Width = 0.75
                    End If

                    cnt += 1
                Next
                ' Layout is generated after all cells are filled, so the row and column sizes set
                ' above are applied before the table enters the database.
                acTbl.GenerateLayout()

                'get layer
                If Not BSD_Acad_Utilities.DoesLayerExist(drawlayer) Then
                    ' The layer is created first when absent, so the following assignment names an
                    ' existing layer.
                    BSD_Acad_Utilities.CreateLayer(drawlayer, 0, "Continuous")
                End If
                acTbl.Layer = drawlayer

                tbl = acTbl
                acBlkTblRec.AppendEntity(acTbl)
                tr.AddNewlyCreatedDBObject(acTbl, True)

                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Finally
            ' Runs whether the table was built or not.
            GC.Collect()
        End Try

        Return tbl
    End Function

    ''' <summary>
    ''' Returns the id of the text style called name and makes it the database's current text style.
    ''' An existing style is returned unchanged, and FontName, FontHeight, oblique and FontWidth are
    ''' then ignored. Returns a null ObjectId if an AutoCAD exception is caught.
    ''' </summary>
    Public Function CreateTextStyle(name As String, FontName As String, Optional FontHeight As Double = 0, Optional oblique As Double = 0, Optional FontWidth As Double = 1.0) As ObjectId

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim docLock As DocumentLock = Nothing
        Try
            ' A trailing ".SHX" in any case is removed, e.g. "romans.SHX" becomes "romans".
            If FontName.ToUpper.EndsWith(".SHX") Then FontName = FontName.Substring(0, FontName.Length - 4)
            ' The lock is held until the Finally block releases it, covering both the transaction
            ' and the exit path.
            docLock = doc.LockDocument()
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim acTxtStyTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForWrite)

                ' Check to see if the text style already exists
                Dim txtStyId As ObjectId = Nothing
                Dim acTxtStyTblRec As TextStyleTableRecord
                If acTxtStyTbl.Has(name) Then
                    txtStyId = acTxtStyTbl(name)
                    db.Textstyle = txtStyId
                Else
                    ' Create a new text style and set its properties
                    acTxtStyTblRec = New TextStyleTableRecord
                    acTxtStyTblRec.Name = name
                    ' A FontHeight of 0 leaves the new style's TextSize at its default.
                    If FontHeight <> 0 Then acTxtStyTblRec.TextSize = FontHeight

                    ' The descriptor keeps the new record's default bold, italic, character set
                    ' and pitch values and replaces only the typeface name.
                    Dim acFontD As New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(FontName, acTxtStyTblRec.Font.Bold, acTxtStyTblRec.Font.Italic, acTxtStyTblRec.Font.CharacterSet, acTxtStyTblRec.Font.PitchAndFamily)
                    acTxtStyTblRec.Font = acFontD
                    ' Set the oblique angle and the width factor for the text style
                    acTxtStyTblRec.ObliquingAngle = oblique
                    acTxtStyTblRec.XScale = FontWidth

                    ' Add the new text style to the text style table and the transaction
                    txtStyId = acTxtStyTbl.Add(acTxtStyTblRec)
                    tr.AddNewlyCreatedDBObject(acTxtStyTblRec, True)

                    db.Textstyle = txtStyId
                End If
                tr.Commit()
                Return txtStyId
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            If docLock IsNot Nothing Then docLock.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Adds a locked viewport to paper space, centred at ctr with the given width and height,
    ''' looking down the Z axis. Scale is a ratio denominator: Scale 50 gives CustomScale 1/50 =
    ''' 0.02. target is applied only when Scale is positive. Returns a null id when an AutoCAD
    ''' exception rolls the work back.
    ''' </summary>
    Public Function CreateViewport(ctr As Point3d, width As Double, height As Double, twistangle As Double, Optional DrawLayer As String = "", Optional Scale As Double = 0, Optional target As Point3d = Nothing) As ObjectId

        ' Default result, kept when the work fails before the id is read.
        CreateViewport = Nothing

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim docLock As DocumentLock = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Try
                docLock = doc.LockDocument()

                Dim acBlkTbl As BlockTable

                acBlkTbl = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = DirectCast(tr.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                 OpenMode.ForWrite), BlockTableRecord)
                ' The editor is switched to paper space before the viewport is made and back to
                ' model space before returning.
                ed.SwitchToPaperSpace()

                ' Create a viewport in the layout tab

                Using acVport As New Viewport
                    acVport.CenterPoint = ctr
                    acVport.Width = width
                    acVport.Height = height
                    acVport.ViewDirection = New Vector3d(0, 0, 1)

                    'get layer
                    If DrawLayer <> "" AndAlso Not BSD_Acad_Utilities.DoesLayerExist(DrawLayer) Then
                        BSD_Acad_Utilities.CreateLayer(DrawLayer, 0, "Continuous")
                    End If
                    If DrawLayer <> "" Then acVport.Layer = DrawLayer

                    ' Add it to the block table record
                    acBlkTblRec.AppendEntity(acVport)

                    ' Visibility, twist, scale and lock are set only after the viewport has been
                    ' appended and registered with the transaction.
                    tr.AddNewlyCreatedDBObject(acVport, True)

                    ' Make it visible
                    acVport.On = True

                    ' Set the twist angle and the custom scale value
                    acVport.TwistAngle = twistangle
                    If Scale > 0 Then
                        acVport.CustomScale = 1.0 / Scale
                        acVport.ViewTarget = target
                    End If
                    acVport.Locked = True

                    ed.SwitchToModelSpace()
                    ' The id is read inside the Using block, while the viewport object is still in
                    ' hand.
                    CreateViewport = acVport.ObjectId
                End Using

                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Rolls back everything done in this transaction, leaving the caller with the null
                ' id.
                tr.Abort()
            Finally
                If docLock IsNot Nothing Then docLock.Dispose()
            End Try

        End Using

    End Function


    ''' <summary>
    ''' On the layout whose name matches GetCurrentLayout, keeps the first id returned by
    ''' GetViewports and erases every later one. Other layouts are opened for write but left
    ''' unchanged. All exceptions are swallowed, and an AutoCAD exception inside the transaction
    ''' skips the commit, so no viewport is erased.
    ''' </summary>
    Public Sub DeleteAllViewportsFromLayout()
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            ' Reads the working database while taking the editor from the active document.
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
            Dim ed As Editor = doc.Editor

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Try
                    ' Get the layout dictionary of the current database
                    Dim acLyDict As DBDictionary = DirectCast(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, False), DBDictionary)
                    ' Step through every item in the Dictionary
                    Dim acLayoutMgr As LayoutManager = LayoutManager.Current
                    Dim lay As Layout = Nothing
                    Dim paperlay As Layout = GetCurrentLayout()

                    For Each acDbDicEnt As DBDictionaryEntry In acLyDict
                        ' Get the current layout using its name

                        lay = tr.GetObject(acDbDicEnt.Value, OpenMode.ForWrite)

                        'Keep only first viewport since we can add more later by scripting
                        If paperlay.LayoutName = lay.LayoutName Then
                            ' Acts as a flag: it goes from 0 to 1 after the first viewport is
                            ' skipped and never rises further.
                            Dim iCount As Integer = 0
                            Dim collIDs As ObjectIdCollection = lay.GetViewports
                            For Each ID As ObjectId In collIDs
                                If iCount > 0 Then
                                    Dim vp As Viewport = tr.GetObject(ID, OpenMode.ForWrite)
                                    vp.Erase()
                                Else
                                    iCount += 1
                                End If
                            Next

                        End If
                    Next
                    ' Commits once, after all layouts have been scanned.
                    tr.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    doc.LockMode(False)

                End Try
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Scans the block record of every layout for the first block reference whose Name equals
    ''' dwgname. It erases that reference, marks its definition unloaded, erases the definition,
    ''' commits and returns at once. When no reference matches, nothing is committed and the drawing
    ''' is unchanged.
    ''' </summary>
    Public Sub deleteBlock(dwgname As String)

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        ' The transaction is managed by hand, and the Finally block disposes it on every path,
        ' including the early return.
        Dim tr As Transaction = db.TransactionManager.StartTransaction()
        Try
            Using doc.LockDocument
                ' Get the layout dictionary of the current database
                Dim layoutDict As DBDictionary = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead)

                For Each entry As DBDictionaryEntry In layoutDict ' Get the layout object
                    Dim lay As Layout = tr.GetObject(entry.Value, OpenMode.ForRead)
                    ' Open the associated block table record
                    Dim btr As BlockTableRecord = tr.GetObject(lay.BlockTableRecordId, OpenMode.ForWrite)
                    ' Guards against records that are not layout blocks before their entities are
                    ' opened.
                    If btr.IsLayout Then
                        ' Process entities in the layout
                        Dim iter As BlockTableRecordEnumerator = btr.GetEnumerator()
                        Do While iter.MoveNext()
                            ' Every entity in the layout is opened for write, even those that are
                            ' not block references.
                            Dim ent As Entity = tr.GetObject(iter.Current, OpenMode.ForWrite)
                            If TypeOf ent Is BlockReference Then
                                Dim br As BlockReference = CType(ent, BlockReference)
                                If br.Name = dwgname Then
                                    br.Erase()
                                    Dim blkDef As BlockTableRecord = tr.GetObject(br.BlockTableRecord, OpenMode.ForWrite)
                                    blkDef.IsUnloaded = True
                                    blkDef.Erase()
                                    tr.Commit()
                                    Return
                                End If

                            End If
                        Loop
                    End If
                Next
            End Using
        Catch ex As System.Exception
            ' Any exception rolls back all erasures made so far.
            tr.Abort()

        Finally
            tr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads enty's xdata registered under appname. If any string item (DXF code 1000) equals
    ''' xdataStr, enty's id is handed to deleteEntity; otherwise an empty list is passed. The
    ''' transaction only reads and is never committed, and deletion happens after it closes. Each
    ''' matching item adds the id again, so two matches put it in the list twice.
    ''' </summary>
    Public Sub DeleteByXDATA(enty As Entity, appname As String, xdataStr As String)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim acObjIdColl As List(Of ObjectId) = New List(Of ObjectId)
        Dim ent As Entity
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        Dim mydoc As Document = Application.DocumentManager.MdiActiveDocument

        Using tr As Transaction = db.TransactionManager.StartTransaction

            ent = TryCast(tr.GetObject(enty.ObjectId, OpenMode.ForRead), Entity)
            Dim resbuf1 As ResultBuffer = ent.GetXDataForApplication(appname)

            If Not IsNothing(resbuf1) Then

                Dim tv As TypedValue() = resbuf1.AsArray()
                For Each TV1 As TypedValue In tv
                    Dim tpValue1 As Short = TV1.TypeCode
                    Select Case tpValue1

                        Case 1000
                            ' TypedValue.Value is an Object, so this comparison is resolved at run
                            ' time.
                            If TV1.Value = xdataStr Then acObjIdColl.Add(enty.ObjectId)
                    End Select
                Next
            End If
        End Using
        deleteEntity(acObjIdColl)

    End Sub

    ''' <summary>
    ''' Erases the entity that GetEntityByHandle returns for enthandle. Returns True after the
    ''' commit and False on an AutoCAD exception. Any other exception is swallowed, and the function
    ''' then returns its default, False.
    ''' </summary>
    Public Function DeleteEntiityByHandle(enthandle As String) As Boolean
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The lookup runs before the transaction starts, and only its ObjectId is used afterwards.
        Dim pl3d As Polyline3d = GetEntityByHandle(enthandle)

        Try
            Using trans As Transaction = db.TransactionManager.StartTransaction( _
            )

                Try

                    ' We first open the entity in write mode, so that we can erase it
                    Dim ent As Entity = CType(trans.GetObject( _
                    pl3d.ObjectId, _
                    OpenMode.ForWrite, False _
                    ), Entity)

                    ' Erase it...
                    ent.Erase(True)
                    ' Return inside the Using still disposes the transaction after the commit.
                    trans.Commit()
                    Return True
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Return False
                End Try

            End Using
        Catch ex As System.Exception

        End Try


    End Function

    ''' <summary>
    ''' Erases those ids from objIdsErase that belong to the paper-space block record. Ids anywhere
    ''' else are skipped without error. Each paper-space entity is checked against the list by a
    ''' linear search. All exceptions are swallowed, and an AutoCAD exception skips the commit, so
    ''' nothing is erased.
    ''' </summary>
    Sub deleteEntityFromPaperSpace(objIdsErase As List(Of ObjectId))
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim docLock As DocumentLock = Nothing

            ' Use a transaction to wrap database operations
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Try
                    ' Lock the document
                    docLock = doc.LockDocument()

                    ' Access the block table
                    Dim blkTbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)

                    ' Access the "Paper Space" block table record
                    Dim paperSpaceBlock As BlockTableRecord = tr.GetObject(blkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

                    ' Iterate through all objects in Paper Space
                    For Each objId As ObjectId In paperSpaceBlock

                        ' Only listed ids are opened for write; other paper-space entities are
                        ' left closed.
                        If objIdsErase.Contains(objId) Then
                            ' Open the object for write and erase it
                            Dim obj As Entity = objId.GetObject(OpenMode.ForWrite)
                            obj.Erase()
                        End If
                    Next

                    ' Commit the transaction
                    tr.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                Finally
                    If docLock IsNot Nothing Then docLock.Dispose()
                End Try
            End Using
        Catch ex As System.Exception

        End Try
    End Sub



End Module
