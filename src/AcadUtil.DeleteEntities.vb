' Erases AutoCAD drawing objects chosen in one of several ways: by an ObjectId list, by a string
' stored in extended data (xdata) under a registered application name, by group membership, by
' layout, or by layer. It also finds one entity by layout and xdata without erasing it. Most
' routines open a Transaction of their own, and their changes last only when that transaction
' commits; DeleteEntitybyXData instead relies on one the caller has started. The xdata routines
' share one test: an entity matches when any ASCII-string value in its xdata for the given
' application equals the given string. Most routines catch exceptions and return quietly, so
' callers learn of failure only through a Boolean or String result where one exists.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports ADODB
Imports BusinessLogic1
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DBTYPE = Autodesk.AutoCAD.DatabaseServices.DBType
Imports Layout = Autodesk.AutoCAD.DatabaseServices.Layout

Partial Public Module AcadUtil

#Region "Delete"

    ''' <summary>
    ''' Erases every model-space entity whose ObjectId appears in objIdsErase. Ids that are not in
    ''' model space are ignored. The active document is locked for the duration of the write.
    ''' </summary>
    Public Sub deleteEntityFromModelSpace(objIdsErase As List(Of ObjectId))

        Dim acDoc As Document, acCurDb As Database
        Try
            '<Delete>

            'Get the current document and database
            acDoc = Core.Application.DocumentManager.MdiActiveDocument
            acCurDb = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLckDoc As DocumentLock = Nothing
                Try
                    ' Open the Block table for read
                    acLckDoc = acDoc.LockDocument()
                    Dim acBlkTbl As BlockTable
                    ' ObjectId.GetObject opens through the database's top transaction, which here
                    ' is acTrans.
                    acBlkTbl = acCurDb.BlockTableId.GetObject(OpenMode.ForRead)

                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)

                    ' Walks model space rather than the list, so an id is erased only if it lives
                    ' in model space. Contains scans the whole list, so the cost grows with both
                    ' the model-space count and the list length.
                    For Each objID As ObjectId In acBlkTblRec
                        If objIdsErase.Contains(objID) Then
                            Dim acEnt As Entity
                            acEnt = objID.GetObject(OpenMode.ForWrite)

                            ' Erase each entity in the block definition
                            acEnt.Erase()
                        End If
                    Next

                    ' Save the new object to the database
                    acTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' An exception has occurred.
                    Return
                Finally
                    acDoc.LockMode(False)
                    ' The lock is released whether the commit ran or an AutoCAD exception returned
                    ' early. In the early-return case the Using block then disposes the
                    ' uncommitted transaction, which undoes any erasures already made.
                    If acLckDoc IsNot Nothing Then acLckDoc.Dispose()
                End Try
            End Using
        Catch ew As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Does the same model-space erase as deleteEntityFromModelSpace, but against
    ''' HostApplicationServices.WorkingDatabase, which may differ from the active document's
    ''' database. It also takes no document lock.
    ''' </summary>
    Public Sub deleteEntity(objIdsErase As List(Of ObjectId))

        Dim acCurDb As Database
        Try
            '<Delete>

            'Get the current document and database
            acCurDb = HostApplicationServices.WorkingDatabase

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acCurDb.BlockTableId.GetObject(OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)

                For Each objID As ObjectId In acBlkTblRec
                    If objIdsErase.Contains(objID) Then
                        Dim acEnt As Entity
                        acEnt = objID.GetObject(OpenMode.ForWrite)

                        ' Erase each entity in the block definition
                        acEnt.Erase()
                    End If
                Next

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' An exception has occurred.
            Return
        Catch ew As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Erases every entity in the drawing that carries the given xdata string, and it always
    ''' returns Nothing. No transaction is started here. ObjectId.GetObject uses the database's top
    ''' transaction, so a caller must have one open, and the erasures stand only when that
    ''' transaction commits.
    ''' </summary>
    Public Function DeleteEntitybyXData(appname As String, xdatastr As String) As Object
        DeleteEntitybyXData = Nothing
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim Ed As Editor = acDoc.Editor
        Dim acSSPrompt As PromptSelectionResult
        Dim AllObjectIDArray As ObjectId()

        'Select on all,get all entities key is appname
        Dim values(1) As TypedValue
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, appname), 0)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdatastr), 1)
        Dim Filter As SelectionFilter = New SelectionFilter(values)
        ' SelectAll with this filter pre-selects entities that have xdata for appname and an ASCII
        ' string equal to xdatastr. A status other than OK, as when nothing matches, returns
        ' Nothing with nothing erased.
        acSSPrompt = Ed.SelectAll(Filter)

        Dim acSSet As SelectionSet
        If acSSPrompt.Status = PromptStatus.OK Then
            acSSet = acSSPrompt.Value
            AllObjectIDArray = acSSet.GetObjectIds()
        Else
            Return Nothing
        End If

        Dim acEnt As Entity
        ' Each candidate is still checked value by value. With appname "APP" and xdatastr "A1",
        ' xdata of (1001 "APP")(1000 "X")(1000 "A1") matches at the second string, so the entity
        ' is erased and Exit For skips its remaining values.
        For zx As Integer = 0 To AllObjectIDArray.Length - 1
            acEnt = AllObjectIDArray(zx).GetObject(OpenMode.ForRead)

            Dim acResBuf As ResultBuffer
            acResBuf = acEnt.GetXDataForApplication(appname)

            If Not IsNothing(acResBuf) Then
                Dim astTypedValue() As TypedValue
                astTypedValue = acResBuf.AsArray

                For Each tv As TypedValue In astTypedValue
                    Select Case tv.TypeCode
                        Case DxfCode.ExtendedDataAsciiString
                            If tv.Value = xdatastr Then
                                ' The entity was opened for read, so it must be upgraded to write
                                ' before Erase can change it.
                                acEnt.UpgradeOpen()
                                acEnt.Erase()
                                Exit For
                            End If
                    End Select

                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Finds the group named Groupname and erases those of its members whose xdata for appname
    ''' holds xdataStr. It also erases the group itself unless deletegroup is False. Returns True
    ''' once the transaction commits, which includes the case where no group has that name. Any
    ''' exception leaves the result False, and because the transaction is then uncommitted, the
    ''' erasures are undone.
    ''' </summary>
    Public Function DeleteGroupEntityByXData(Groupname As String, appname As String, xdataStr As String, Optional deletegroup As Boolean = True) As Boolean
        DeleteGroupEntityByXData = False

        'get layout by scale
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Dim AllObjectIDArray As ObjectId()
        'Select on all,get all entities key is appname
        Dim Ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Using objTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                ' Commit runs before this Using closes and releases the lock. Both
                ' happen before the transaction is disposed.
                Using acLckDoc As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                    ' The group dictionary and each group are opened for write because the
                    ' matching group may be erased below.
                    Dim dbDic As DBDictionary = objTrans.GetObject(acCurDb.GroupDictionaryId, OpenMode.ForWrite)
                    For Each dicE As DBDictionaryEntry In dbDic
                        Dim g As DatabaseServices.Group = TryCast(objTrans.GetObject(dicE.Value, OpenMode.ForWrite), DatabaseServices.Group)
                        If g.Name = Groupname Then
                            AllObjectIDArray = g.GetAllEntityIds()
                            If AllObjectIDArray.Count > 0 Then
                                For i As Integer = 0 To AllObjectIDArray.Count - 1
                                    Dim item1 As ObjectId = AllObjectIDArray(i)
                                    ' Members for which GetObjectbyID returns Nothing are skipped
                                    ' before they are opened in this transaction.
                                    If Not IsNothing(GetObjectbyID(item1)) Then
                                        Dim acEnt As Entity = TryCast(objTrans.GetObject(item1, OpenMode.ForWrite), Entity)
                                        Dim acResBuf As ResultBuffer
                                        acResBuf = acEnt.GetXDataForApplication(appname)

                                        If Not IsNothing(acResBuf) Then
                                            Dim astTypedValue() As TypedValue
                                            astTypedValue = acResBuf.AsArray

                                            For Each tv As TypedValue In astTypedValue
                                                Select Case tv.TypeCode
                                                    Case DxfCode.ExtendedDataAsciiString
                                                        If tv.Value = xdataStr Then
                                                            acEnt.Erase()
                                                            Exit For
                                                        End If
                                                End Select

                                            Next
                                        End If
                                    End If
                                Next

                            End If
                            If deletegroup Then
                                g.Erase()
                            End If
                            ' Only the first group with a matching name is processed.
                            Exit For
                        End If
                    Next

                    objTrans.Commit()
                End Using
            End Using
            DeleteGroupEntityByXData = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Deletes a layer after first erasing every entity on it. Returns an empty string on success,
    ''' or a message explaining why the layer was not deleted.
    ''' </summary>
    Public Function DeleteLayer(layerName As String, Optional removeentities As Boolean = False) As String
        Dim errormess As String = ""
        ' Layer 0 is refused before any database access, since AutoCAD never allows it to be
        ' erased.
        If layerName = "0" Then
            errormess = "Layer '0' cannot be deleted."
            Return errormess
        End If
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim Ed As Editor = acDoc.Editor

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the Layer table for read
            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)

            If Not acLyrTbl.Has(layerName) Then
                errormess = "Layer '" & layerName & "' not found."
                ' Returning here leaves the Using block, which disposes the uncommitted
                ' transaction; nothing has been changed yet.
                Return errormess
            End If

            ' The current layer (CLAYER) cannot be erased, so it is refused with a message before
            ' anything is opened for write.
            Try
                ' Get the layer table record
                Dim tblRecId = acLyrTbl.Item(layerName)
                'Check if the layer is the current layer
                If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("Clayer") = layerName Then
                    errormess = "Current layer cannot be deleted."
                    Return errormess
                End If

                ' Open the layer table record for write
                Dim acLyrTblRec As LayerTableRecord = acTrans.GetObject(tblRecId, OpenMode.ForWrite)
                ' The layer is unlocked first so that its entities can be upgraded to write and
                ' erased. The record is already open for write, so no upgrade is needed for this
                ' change.
                acLyrTblRec.IsLocked = False
                ' Remove all entities on the layer
                Dim acEntRec As BlockTableRecord
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' Every block table record is scanned, so entities on the layer are erased from
                ' block definitions and from all layouts, not only from model space.
                For Each tblrecord In acBlkTbl
                    ' Open the block table record for read
                    acEntRec = acTrans.GetObject(tblrecord, OpenMode.ForRead)
                    For Each entId In acEntRec
                        ' Entities are opened for read and upgraded only when they are on the
                        ' layer, which keeps write opens to the ones being erased.
                        Dim ent As Entity = acTrans.GetObject(entId, OpenMode.ForRead)
                        If ent.Layer = layerName Then
                            ent.UpgradeOpen()
                            ent.Erase()
                        End If
                    Next
                Next
                ' Erase the layer table record
                acLyrTblRec.Erase()

                ' Save the new object to the database
                acTrans.Commit()
            Catch es As System.Exception
                ' On an exception the transaction is disposed without Commit, so entities erased
                ' so far are restored and the layer stays. The message is returned to the caller.
                errormess = "Error: " & es.Message
            End Try
        End Using
        Return errormess
    End Function

    ''' <summary>
    ''' Returns the first entity on layout Layoutname whose xdata for appname has an ASCII string
    ''' equal to xdataStr, opened for write. Returns Nothing when nothing matches or an exception
    ''' occurs.
    ''' </summary>
    Public Function SelectByXData(Layoutname As String, appname As String, xdataStr As String) As Entity
        SelectByXData = Nothing
        'get layout by scale
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        'Select on all,get all entities key is appname
        Dim values(0) As TypedValue
        ' DxfCode.LayoutName (group code 410) restricts SelectAll to entities owned by the named
        ' layout, such as Model or a paper-space layout.
        values.SetValue(New TypedValue(DxfCode.LayoutName, Layoutname), 0)

        Try
            Dim objIdsErase As New List(Of ObjectId)
            Dim Ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim Filter As SelectionFilter = New SelectionFilter(values)
            Dim acSSPrompt As PromptSelectionResult = Ed.SelectAll(Filter)
            If acSSPrompt.Status = PromptStatus.OK Then

                ' Start a transaction
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Using acLckDoc As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                        ' The order of ids in the selection set decides which matching entity
                        ' counts as the first one returned.
                        Dim items() As ObjectId = acSSPrompt.Value.GetObjectIds()
                        For Each item1 As ObjectId In items
                            Dim acEnt As Entity = TryCast(acTrans.GetObject(item1, OpenMode.ForRead), Entity)
                            Dim acResBuf As ResultBuffer
                            acResBuf = acEnt.GetXDataForApplication(appname)

                            If Not IsNothing(acResBuf) Then
                                Dim astTypedValue() As TypedValue
                                astTypedValue = acResBuf.AsArray

                                For Each tv As TypedValue In astTypedValue
                                    Select Case tv.TypeCode
                                        Case DxfCode.ExtendedDataAsciiString
                                            If tv.Value = xdataStr Then
                                                Dim acEnti As Entity = item1.GetObject(OpenMode.ForWrite)
                                                SelectByXData = acEnti
                                                ' Committed, not aborted, so a caller's own
                                                ' transaction keeps the entity open; Exit Function
                                                ' then leaves both Using blocks, releasing the lock.
                                                acTrans.Commit()
                                                Exit Function
                                            End If
                                    End Select

                                Next
                            End If
                        Next

                    End Using

                End Using
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Erases every entity on layout Layoutname whose xdata for appname holds xdataStr. Returns
    ''' True after the commit, even when no entity matched. Returns False when SelectAll finds
    ''' nothing on the layout or an exception occurs.
    ''' </summary>
    Public Function DeleteLayoutEntityByXData(Layoutname As String, appname As String, xdataStr As String) As Boolean
        DeleteLayoutEntityByXData = False

        'get layout by scale
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database
        'Select on all,get all entities key is appname
        Dim values(0) As TypedValue
        values.SetValue(New TypedValue(DxfCode.LayoutName, Layoutname), 0)

        Try
            Dim objIdsErase As New List(Of ObjectId)
            Dim Ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim Filter As SelectionFilter = New SelectionFilter(values)
            Dim acSSPrompt As PromptSelectionResult = Ed.SelectAll(Filter)
            If acSSPrompt.Status = PromptStatus.OK Then

                ' Start a transaction
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Using acLckDoc As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                        Dim items() As ObjectId = acSSPrompt.Value.GetObjectIds()
                        For Each item1 As ObjectId In items
                            Dim acEnt As Entity = TryCast(acTrans.GetObject(item1, OpenMode.ForRead), Entity)
                            Dim acResBuf As ResultBuffer
                            acResBuf = acEnt.GetXDataForApplication(appname)

                            If Not IsNothing(acResBuf) Then
                                Dim astTypedValue() As TypedValue
                                astTypedValue = acResBuf.AsArray

                                For Each tv As TypedValue In astTypedValue
                                    Select Case tv.TypeCode
                                        Case DxfCode.ExtendedDataAsciiString
                                            If tv.Value = xdataStr Then
                                                Dim acEnti As Entity = item1.GetObject(OpenMode.ForWrite)
                                                ' Exit For stops scanning this entity's xdata after
                                                ' the erase, and the outer loop moves on to the next
                                                ' selected id.
                                                acEnti.Erase()
                                                Exit For
                                            End If
                                    End Select

                                Next
                            End If
                        Next

                        ' Commit comes before the lock's Using closes, as in
                        ' DeleteGroupEntityByXData.
                        acTrans.Commit()
                    End Using
                    DeleteLayoutEntityByXData = True
                End Using
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try
    End Function

#End Region

End Module
