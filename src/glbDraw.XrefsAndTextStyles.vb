' Attaches a drawing as an external reference in the active AutoCAD document and inserts it at a
' point in the current space. It can then bind the resolved xrefs and explode the named one into
' separate entities. It also maps justification names to COM alignment values, sets a layer color
' from a string index, and reads a text style row through ADO, filling defaults for empty fields.
' xrefmodelfile holds one document lock across both the attach and the optional bind, and calls
' BindAllXref only after its own transaction has committed. GetTextStyle uses the shared globalDbs
' connection, opening it when it is closed, and may write copied values back to the row.
Imports ADODB


Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Interop
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class glbDraw

    ''' <summary>
    ''' Returns the id of the xref block definition, or ObjectId.Null when AttachXref throws, since
    ''' acXrefId is then never assigned; errors are only shown in a message box and never passed to
    ''' the caller.
    ''' </summary>
    Public Function xrefmodelfile(ByRef modelfile As String, ByRef name As String, ByRef insertBasePt As Point3d, Optional ByRef bind As Boolean = False) As ObjectId
        Dim acCurDb As Database
        Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database
        ' The lock is released only at the end, after the optional bind, so both the attach and
        ' BindAllXref run while it is held.
        Dim docLock As DocumentLock = acDoc.LockDocument()
        Dim acXrefId As ObjectId
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim FileFullPath As String = modelfile
            Try
                'Load the DWG file defined in strXrefPath as an external reference 
                'and save its ObjectId 
                acXrefId = acCurDb.AttachXref(FileFullPath, name)
                'add the reference only if the ObjectId is valid  
                If Not acXrefId.IsNull Then
                    Try
                        ' The reference goes into whichever space is current, model or paper, at
                        ' insertBasePt with default scale and rotation.
                        Using acBlkRef As New BlockReference(insertBasePt, acXrefId)
                            Dim btr As BlockTableRecord = CType(acTrans.GetObject(acCurDb.CurrentSpaceId, _
                                                                                 OpenMode.ForWrite), BlockTableRecord)
                            btr.AppendEntity(acBlkRef)
                            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                        End Using
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        MsgBox(ex.Message)
                    Catch ex As System.Exception
                        MsgBox(ex.Message)
                    End Try
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                MsgBox(ex.Message)
            Catch ex As System.Exception

                MsgBox(ex.Message)
            End Try

            ' Commit runs even when the attach or the insert failed, so whatever part succeeded is
            ' kept.
            acTrans.Commit()
        End Using
        ' The xref name doubles as the block name that BindAllXref looks for when choosing which
        ' bound block to explode.
        If bind Then BindAllXref(name, insertBasePt)
        docLock.Dispose()

        Return acXrefId
    End Function
    ''' <summary>
    ''' Works in two passes: the first collects block records reported as resolved and binds them
    ''' all in one call; the second opens one transaction per collected id, and for the id that
    ''' matches blockToExplode it inserts a reference at insertPt, explodes it into the current
    ''' space and erases the reference.
    ''' </summary>
    Public Sub BindAllXref(ByVal blockToExplode As String, ByVal insertPt As Point3d)
        Dim acCurDb As Database
        Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database

        Dim acObjIdColl As New ObjectIdCollection
        Dim acDocLocal As Document = acApp.DocumentManager.MdiActiveDocument
        Dim objId As ObjectId
        Dim blkTab As BlockTable
        Dim blkTabRec As SymbolTableRecord
        Dim blkTabEnumerator As SymbolTableEnumerator

        Using acTransLocal As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                blkTab = acDocLocal.Database.BlockTableId.GetObject(OpenMode.ForRead)
                blkTabEnumerator = blkTab.GetEnumerator

                Do While blkTabEnumerator.MoveNext

                    blkTabRec = blkTabEnumerator.Current.GetObject(OpenMode.ForRead)

                    ' A "|" marks a symbol that depends on an xref drawing, such as a nested
                    ' block, so only top-level records are collected.
                    If blkTabRec.IsResolved And Not blkTabRec.Name.Contains("|") Then
                        acObjIdColl.Add(blkTabRec.Id)
                    End If

                Loop

                ' True requests insert-style binding. If this throws, Commit is skipped and the
                ' transaction is rolled back on dispose, but the second pass still runs over the
                ' collected ids.
                acDocLocal.Database.BindXrefs(acObjIdColl, True)
                acTransLocal.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
        End Using

        ' The match depends on the bound block keeping its collected id under the name passed in;
        ' ids that do not match still get their own empty transaction, which commits without
        ' changes.
        For n = 0 To acObjIdColl.Count - 1
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Try
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    ' Has is checked first so the indexer is never asked for a name that is not in
                    ' the table.
                    If acBlkTbl.Has(blockToExplode) AndAlso acObjIdColl(n) = acBlkTbl(blockToExplode) Then
                        Using acBlkRef As New BlockReference(insertPt, acObjIdColl(n))
                            Dim acBlkTblRec As BlockTableRecord
                            acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)

                            acBlkTblRec.AppendEntity(acBlkRef)
                            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                            Using objectcollection As New DBObjectCollection
                                ' Explode returns new entities that are not yet in the database;
                                ' each one is appended to the same space and registered with the
                                ' transaction so it is saved on commit.
                                acBlkRef.Explode(objectcollection)

                                For Each dbobj As DBObject In objectcollection
                                    Dim ent As Entity
                                    ent = dbobj

                                    acBlkTblRec.AppendEntity(ent)
                                    acTrans.AddNewlyCreatedDBObject(dbobj, True)
                                    ent = acTrans.GetObject(dbobj.ObjectId, OpenMode.ForWrite)
                                Next
                            End Using
                            ' Erasing the temporary reference leaves only the exploded entities in
                            ' the drawing; the block definition itself stays in the table.
                            acBlkRef.Erase()
                        End Using
                    End If

                    acTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox(ex.Message)
                Catch ex As System.Exception
                    MsgBox(ex.Message)
                End Try

            End Using
        Next

    End Sub

    ''' <summary>
    ''' Bare horizontal names map to the bottom row, so "Left" gives the same value as "BottomLeft"
    ''' and "Center" the same as "BottomCenter"; any name not listed, such as "Middle", returns
    ''' DefaultAlignment, which is acAlignmentLeft unless the caller passes another.
    ''' </summary>
    Public Function GetAcadTextAlignment(ByVal Style As String, Optional ByVal DefaultAlignment As Common.AcAlignment = Common.AcAlignment.acAlignmentLeft) As Common.AcAlignment
        Select Case Style
            Case "Left"
                Return Common.AcAlignment.acAlignmentBottomLeft
            Case "Right"
                Return Common.AcAlignment.acAlignmentBottomRight
            Case "Center"
                Return Common.AcAlignment.acAlignmentBottomCenter
            Case "TopLeft"
                Return Common.AcAlignment.acAlignmentTopLeft
            Case "TopRight"
                Return Common.AcAlignment.acAlignmentTopRight
            Case "TopCenter"
                Return Common.AcAlignment.acAlignmentTopCenter
            Case "MiddleLeft"
                Return Common.AcAlignment.acAlignmentMiddleLeft
            Case "MiddleRight"
                Return Common.AcAlignment.acAlignmentMiddleRight
            Case "MiddleCenter"
                Return Common.AcAlignment.acAlignmentMiddleCenter
            Case "BottomLeft"
                Return Common.AcAlignment.acAlignmentBottomLeft
            Case "BottomRight"
                Return Common.AcAlignment.acAlignmentBottomRight
            Case "BottomCenter"
                Return Common.AcAlignment.acAlignmentBottomCenter
            Case Else
                Return DefaultAlignment
        End Select
    End Function

    ''' <summary>
    ''' A string such as "3" sets color index 3. If the assignment raises a COMException the index
    ''' falls back to white, and the Finally block assigns tColor to the layer in every case.
    ''' </summary>
    Public Sub SetTextStyleColor(ByRef lyr As Common.AcadLayer, ByVal stycolor As String)
        Dim tColor As Common.AcadAcCmColor = New Common.AcadAcCmColor
        Try
            tColor.ColorIndex = CInt(stycolor)
        Catch ex As System.Runtime.InteropServices.COMException

            tColor.ColorIndex = Common.AcColor.acWhite

        Finally
            lyr.TrueColor = tColor
        End Try
    End Sub

    ''' <summary>
    ''' Reads the TSYMTable row for the id whose Class is 0 or null. For each property the column
    ''' ending in "acad" wins; when it is null, the plain column is used and also copied into the
    ''' acad column, and the row is saved once at the end. Any error jumps to ErrorHandler, which
    ''' returns the style with only the fields set before the error.
    ''' </summary>
    Function GetTextStyle(ByRef TextStyleID As Long) As BSD_TextStyle
        'Gets the TextStyle
        On Error GoTo ErrorHandler
        Dim sql As String

        GetTextStyle = New BSD_TextStyle
        Dim rstSty As Recordset = New Recordset
        Dim Update_Style As Boolean = False

        sql = "select * from [TSYMTable] WHERE [Tsymid] = " & CStr(TextStyleID) & " And ([Class] = 0 or Class is Null)"
        ' State 0 is adStateClosed, so the shared connection is opened with DwgDB only when needed
        ' and then left open for later calls.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        ' A keyset cursor with optimistic locking gives a usable RecordCount and lets the acad
        ' columns be edited and saved.
        rstSty.Open(sql, globalDbs, _
             CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' With no matching row, fixed defaults are used; note this path sets Just to "MiddleLeft",
        ' while a row with a null Justification gets "Left", and Style is not set here.
        If rstSty.RecordCount = 0 Then
            GetTextStyle.Name = "ALIGNDB"
            GetTextStyle.Layer = US.Default_TextLayer
            GetTextStyle.Color = "0"
            GetTextStyle.Width = CStr(US.Default_FontWidth)
            GetTextStyle.Angle = "90"
            GetTextStyle.Height = CStr(US.Default_FontHeight)
            GetTextStyle.Font = US.Default_Font
            GetTextStyle.Just = "MiddleLeft"
            GetTextStyle.Offset = "0"
            GetTextStyle.Chars = "100"
            GetTextStyle.Wrap = False
            GetTextStyle.Oblique = 0
        Else
            ' When Name is null only Name and Layer are set; every other property keeps the value
            ' it had after construction.
            If IsDBNull(rstSty.Fields("Name").Value) Then
                GetTextStyle.Name = "ALIGNDB"
                GetTextStyle.Layer = US.Default_TextLayer
            Else
                GetTextStyle.Name = rstSty.Fields("Name").Value
                If IsDBNull(rstSty.Fields("Layer").Value) Then
                    GetTextStyle.Layer = US.Default_TextLayer
                Else
                    GetTextStyle.Layer = CStr(rstSty.Fields("Layer").Value)
                End If
                If IsDBNull(rstSty.Fields("Color").Value) Then
                    GetTextStyle.Color = "256"
                Else
                    ' A stored color of 0 is treated like null and becomes 256, the ByLayer index,
                    ' so only indexes from 1 up pass through.
                    If rstSty.Fields("Color").Value = 0 Then
                        GetTextStyle.Color = "256"
                    Else
                        GetTextStyle.Color = rstSty.Fields("Color").Value
                    End If

                End If
                ' Example: Widthacad null and Width 0.8 gives Width "0.8", copies 0.8 into
                ' Widthacad and marks the row for update; the next call then reads Widthacad
                ' directly.
                If IsDBNull(rstSty.Fields("Widthacad").Value) Then
                    If IsDBNull(rstSty.Fields("Width").Value) Then
                        GetTextStyle.Width = CStr(US.Default_FontWidth)
                    Else
                        GetTextStyle.Width = CStr(rstSty.Fields("Width").Value)
                        rstSty.Fields("Widthacad").Value = rstSty.Fields("Width").Value
                        Update_Style = True
                    End If
                Else
                    GetTextStyle.Width = CStr(rstSty.Fields("Widthacad").Value)
                End If
                If IsDBNull(rstSty.Fields("Angle").Value) Then
                    GetTextStyle.Angle = "90"
                Else
                    GetTextStyle.Angle = CStr(rstSty.Fields("Angle").Value)
                End If
                If IsDBNull(rstSty.Fields("Heightacad").Value) Then
                    If IsDBNull(rstSty.Fields("Height").Value) Then
                        GetTextStyle.Height = CStr(US.Default_FontHeight)
                    Else
                        GetTextStyle.Height = CStr(rstSty.Fields("Height").Value)
                        rstSty.Fields("Heightacad").Value = rstSty.Fields("Height").Value
                        Update_Style = True
                    End If
                Else
                    GetTextStyle.Height = CStr(rstSty.Fields("Heightacad").Value)
                End If

                If IsDBNull(rstSty.Fields("Fontacad").Value) Then
                    If IsDBNull(rstSty.Fields("Font").Value) Then
                        GetTextStyle.Font = US.Default_Font
                    Else
                        GetTextStyle.Font = rstSty.Fields("Font").Value
                        rstSty.Fields("Fontacad").Value = rstSty.Fields("Font").Value
                        Update_Style = True
                    End If
                Else
                    GetTextStyle.Font = rstSty.Fields("Fontacad").Value
                End If

                ' Examples: "romans" becomes "romans.shx"; "Arial.TTF" is lowercased to
                ' "arial.ttf" and, having no backslash, is prefixed with the Windows Fonts folder;
                ' a TrueType name that already contains a path is left as it is.
                If InStr(1, GetTextStyle.Font, ".", CompareMethod.Text) = 0 Then
                    GetTextStyle.Font &= ".shx"
                End If
                GetTextStyle.Font = StrConv(GetTextStyle.Font, vbLowerCase)
                If GetTextStyle.Font.EndsWith(".ttf") Then
                    If GetTextStyle.Font.Contains("\") Then

                    Else
                        GetTextStyle.Font = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & GetTextStyle.Font
                    End If
                End If
                If IsDBNull(rstSty.Fields("Justification").Value) Then
                    GetTextStyle.Just = "Left"
                Else
                    GetTextStyle.Just = rstSty.Fields("Justification").Value
                End If
                If IsDBNull(rstSty.Fields("TOffset").Value) Then
                    ' With no stored offset, the offset equals the height string already chosen
                    ' above, so the two stay in step.
                    GetTextStyle.Offset = GetTextStyle.Height
                Else
                    GetTextStyle.Offset = CStr(rstSty.Fields("TOffset").Value)
                End If
                If IsDBNull(rstSty.Fields("MaxChar").Value) Then
                    GetTextStyle.Chars = "100"
                Else
                    GetTextStyle.Chars = CStr(rstSty.Fields("MaxChar").Value)
                End If
                If IsDBNull(rstSty.Fields("Style").Value) Then
                    GetTextStyle.Style = "DESC"
                Else
                    GetTextStyle.Style = CStr(rstSty.Fields("Style").Value)
                End If
                If IsDBNull(rstSty.Fields("WrapText").Value) Then
                    GetTextStyle.Wrap = False
                Else
                    GetTextStyle.Wrap = CBool(rstSty.Fields("Wraptext").Value)
                End If
                If IsDBNull(rstSty.Fields("Oblique").Value) Then
                    GetTextStyle.Oblique = 0
                Else
                    GetTextStyle.Oblique = CDbl(rstSty.Fields("Oblique").Value)
                End If

            End If
            ' One Update saves every acad column copied above; rows that already had all acad
            ' values are not written.
            If Update_Style = True Then rstSty.Update()
        End If

        rstSty.Close()

        rstSty = Nothing
        Exit Function
' Reached from any failing statement after On Error; the function still returns the partly filled
' style rather than raising the error.
ErrorHandler:
        rstSty.Close()
        Exit Function
    End Function

End Class
