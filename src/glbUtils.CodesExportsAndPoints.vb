' Looks up material symbols, renumbers and totals bill-of-material rows in MatBySheet, deletes
' layer records, exports grids, builds attribute blocks and draws polylines from a shared point
' list. Database methods open the shared globalDbs connection from DwgDB on demand and work
' through ADODB recordsets. The point methods share the class array EntDefPTs, whose rows 0, 1 and
' 2 hold x, y and a third value for each column. ReSequence reorders that array with ArrayDis,
' ArrayDisMin and removePt. ConvertEntDef flattens it into plinepts, which DrawPLineCode then
' hands to AutoCAD.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Partial Public Class glbUtils

    ''' <summary>
    ''' Binds value as the only input parameter for the single "?" in sql. The declared size is
    ''' never below one character, even for an empty string. The keyset, optimistic cursor lets
    ''' callers update rows. globalDbs must already be open, and rs must be closed before it is
    ''' passed in again.
    ''' </summary>
    Private Sub OpenParamRecordset(ByVal rs As ADODB.Recordset, ByVal sql As String, ByVal value As String)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = globalDbs
        cmd.CommandText = sql
        cmd.Parameters.Append(cmd.CreateParameter("p1", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(value)), value))
        rs.Open(cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
    End Sub

    ''' <summary>
    ''' Resolves a category name to a symbol id in two steps: MatCategory gives a MATCODE, and that
    ''' code's row in Code gives SymID. Only the first matching row of each query is read. A missing
    ''' row makes the field read throw, so the catch returns 0. A null value also yields 0.
    ''' </summary>
    Public Function FindCatSymbol(ByRef Cat As String) As Integer
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Dim Matcode As String
        Dim Symid As Integer
        Try
            sql = "select [MATCODE] from [MatCategory] WHERE [MatCategory] = ?"
            Symid = 0
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            OpenParamRecordset(rs, sql, Cat)
            ' Exit Function returns the function's default value of 0; the assignment to Symid
            ' does not set the result.
            If IsDBNull(rs.Fields("MATCODE").Value) Then Symid = 0 : rs.Close() : Exit Function
            Matcode = rs.Fields("MATCODE").Value
            rs.Close()
            sql = "select [SymID] from [Code] WHERE [Code] = ?"
            OpenParamRecordset(rs, sql, Matcode)
            If IsDBNull(rs.Fields("SymID").Value) Then Symid = 0 : rs.Close() : Exit Function
            Symid = rs.Fields("SymID").Value
            rs.Close()
            Return Symid
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Renumbers MatItem for one sheet so that every distinct MatDesc gets a 1-based number in
    ''' BOMOrder sequence, matched case-insensitively. MatItemDesc is refilled with those
    ''' descriptions in first-seen order, and the count is returned, or 0 on error. Example:
    ''' descriptions A, B, a, C produce items 1, 2, 1, 3 and a list of A, B, C, and the function
    ''' returns 3.
    ''' </summary>
    Public Function SetItemNums(ByRef SID As Integer, ByRef MatItemDesc As List(Of String)) As Integer
        Dim RS As New ADODB.Recordset
        Dim sql As String
        ' While the list is empty, the first row is compared with this single space. A row whose
        ' description equals it is not added, and its MatItem is written as 0.
        Dim mdesc As String = " " 'initialize as not null to prevent null entry from listing
        Dim i As Integer


        Dim matnum As Integer
        Dim itemf As Boolean
        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            matnum = 0
            MatItemDesc.Clear()
            Dim therecs As New List(Of String)
            ' Only rows whose MatItem is already positive and whose description has a positive
            ' BOMOrder are renumbered, and BOMOrder fixes the numbering sequence.
            sql = "select [MatBySheet].[MatItem], [MatBySheet].[MatDesc] from [MatDesc] inner join [MatBySheet] on [MatDesc].[MatDesc] = [MatBySheet].[MatDesc] where ([MatBySheet].[SID] = " & SID & " and CInt([MatBySheet].[MatItem]) > 0 and [MatDesc].[BOMOrder] > 0) order by [MatDesc].[BOMOrder]"
            RS.Open(sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            With RS
                Do While Not .EOF
                    ' A MatItem that is not numeric makes CDbl throw, and the catch then returns
                    ' 0. Rows updated before that point stay changed.
                    If CDbl(.Fields("MatItem").Value) >= 0 Then
                        If MatItemDesc.Count = 0 Then
                            If StrComp(mdesc, .Fields("MatDesc").Value, CompareMethod.Text) <> 0 Then
                                MatItemDesc.Add(.Fields("MatDesc").Value)
                                matnum = MatItemDesc.Count 'Find which item and load num
                            End If
                        Else
                            ' Linear search of the descriptions already seen; on a match, matnum
                            ' becomes that entry's 1-based position.
                            For i = 0 To MatItemDesc.Count - 1
                                mdesc = MatItemDesc(i) 'Find which item and load num
                                If StrComp(mdesc, .Fields("MatDesc").Value, CompareMethod.Text) <> 0 Then
                                    itemf = False
                                Else
                                    itemf = True
                                    matnum = i + 1
                                    Exit For
                                End If
                            Next i
                            If itemf = False Then
                                MatItemDesc.Add(.Fields("MatDesc").Value)
                                matnum = MatItemDesc.Count 'Find which item and load num
                            End If
                        End If
                        ' Each row is written back through the keyset cursor as soon as its number
                        ' is known.
                        .Fields("MatItem").Value = matnum
                        .Update()
                    End If
                    .MoveNext()
                Loop
            End With
            RS.Close()
            Return MatItemDesc.Count
        Catch ex As Exception

        End Try
        Return 0

    End Function
    ''' <summary>
    ''' Adds up Qty over every row of sheet SID whose MatItem equals item. MatItem is compared as
    ''' text. strTemp and MatNum receive MatDesc and MatNum from the last row read, and are left
    ''' unchanged when no row matches. Example: quantities 2.5 and 4 return 6.5. Any error returns
    ''' 0.
    ''' </summary>
    Public Function SumByItem(ByRef SID As Integer, ByRef item As Integer, ByRef strTemp As String, ByRef MatNum As String) As Double
        Dim RS As New ADODB.Recordset
        Dim qty As Double
        Dim sql As String
        Dim recs As Integer
        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            recs = 1
            qty = 0.0#
            sql = "select * from [MatBySheet] where ([SID] = " & SID & ") and ([MatItem] ='" & item & "')"
            RS.Open(sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            With RS
                Do While Not .EOF
                    qty = CDbl(RS.Fields("Qty").Value) + qty
                    strTemp = RS.Fields("MatDesc").Value
                    MatNum = RS.Fields("MatNum").Value
                    .MoveNext()

                Loop
            End With
            RS.Close()
            Return qty
        Catch ex As Exception

        End Try
        Return 0.0#

    End Function
    ''' <summary>
    ''' An empty file name does nothing. After writing the file, the method asks whether to open it;
    ''' Yes opens it with the program associated with its type. Any error is shown in a message box.
    ''' </summary>
    Public Sub ExportGridToExcel(ByVal gridv As GridView, ByVal Fname As String)

        If Fname = "" Then Exit Sub
        Try
            gridv.ExportToXls(Fname)

            If MsgBox("Exported " & Fname, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Export XLS") = MsgBoxResult.Yes Then
                Process.Start(New ProcessStartInfo(Fname) With {.UseShellExecute = True})
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as ExportGridToExcel, but writes a PDF.
    ''' </summary>
    Public Sub ExportGridToPDF(ByVal gridv As GridView, ByVal Fname As String)

        Try
            If Fname = "" Then Exit Sub
            gridv.ExportToPdf(Fname)

            If MsgBox("Exported " & Fname, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Export PDF") = MsgBoxResult.Yes Then
                Process.Start(New ProcessStartInfo(Fname) With {.UseShellExecute = True})
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' LID selects what to delete. 0 removes every layer row, and -1 to -5 remove rows whose
    ''' LayerType equals the absolute value, so -3 deletes LayerType 3. Any other value, including
    ''' -7, deletes the row with that LID. The method returns 1 once the statement runs, and 0 on
    ''' error.
    ''' </summary>
    Public Function DeleteLayer(ByRef LID As Integer) As Integer
        Dim sql As String

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            sql = ""
            If LID = 0 Then
                sql = "delete * from [layer]"
            ElseIf LID = -5 Then
                sql = "delete * from [layer] WHERE [LayerType] = " & Math.Abs(LID)
            ElseIf LID = -4 Then
                sql = "delete * from [layer] WHERE [LayerType] = " & Math.Abs(LID)
            ElseIf LID = -3 Then
                sql = "delete * from [layer] WHERE [LayerType] = " & Math.Abs(LID)
            ElseIf LID = -2 Then
                sql = "delete * from [layer] WHERE [LayerType] = " & Math.Abs(LID)
            ElseIf LID = -1 Then
                sql = "delete * from [layer] WHERE [LayerType] = " & Math.Abs(LID)
            Else
                sql = "delete * from [layer] WHERE [LID] = " & LID
            End If
            ' SQL Server does not accept the "delete * from" form, so the asterisk is blanked out
            ' for that connection.
            If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then sql = sql.Replace("*", " ")
            globalDbs.Execute(sql)
            Return 1
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Reads every Code row and scans them on the client for the first code equal to strCode,
    ''' ignoring case and surrounding spaces. Its Layer is returned trimmed and uppercased. If
    ''' nothing matches, or an error occurs, the result is "0".
    ''' </summary>
    Public Function chkCodeLayer(ByRef strCode As String) As String
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Dim cncnt As Object
        Dim Layer As String = "0"
        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            sql = "select [Code], [Layer] from [Code]"
            rs.Open(sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            cncnt = 0
            chkCodeLayer = "0"
            Do Until rs.EOF = True
                If Not IsDBNull(rs.Fields("code").Value) Then
                    If UCase(Trim(rs.Fields("code").Value)) = UCase(Trim(strCode)) Then
                        Layer = UCase(Trim(rs.Fields("Layer").Value))
                        Exit Do
                    End If
                End If
                rs.MoveNext()
                cncnt = cncnt + 1
            Loop
            rs.Close()
            rs = Nothing
            Return Layer
        Catch ex As Exception
            Return "0"
        End Try

    End Function
    ''' <summary>
    ''' Defines a block named "SC_" plus the trimmed code, with its base at the origin and a point
    ''' on layer 0. It then adds one attribute per Attribute row for the code, in Column order.
    ''' Without an active drawing it shows a message and returns 0. It returns 1 on success; other
    ''' errors show a message and return 0.
    ''' </summary>
    Public Function CreateCodeBlock(ByRef code As String) As Integer
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Dim block As AcadBlock
        Dim bPt(0 To 2) As Double
        Dim pt As AcadPoint
        Dim pPt(0 To 2) As Double
        Dim attrib As AcadAttribute
        Dim AttHt As Double
        Dim attMode As Integer
        Dim AttPrompt As String
        Dim AttSetback As Double
        Dim AttIns(0 To 2) As Double
        Dim Tag As String
        Dim val As String
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try
        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            AttSetback = 0.08
            sql = "select [Column], [Attribute], [Dictionary] from [Attribute] where [Code] = ? order by [Column]"
            bPt(0) = 0
            bPt(1) = 0
            bPt(2) = 0
            OpenParamRecordset(rs, sql, Trim(code))
            block = ThisDrawing.Blocks.Add(bPt, "SC_" & Trim(code))
            pPt(0) = 0
            pPt(1) = 0
            pPt(2) = 0
            pt = block.AddPoint(pPt)
            pt.Layer = "0"
            Do While Not rs.EOF
                ' Attributes stack downward at x 0.08, 0.08 apart: the first sits at y 0.08, the
                ' second at 0 and the third at -0.08. Each has height 0.06, verify mode and a
                ' single-space default.
                AttHt = 0.06
                AttPrompt = "Enter " & rs.Fields(1).Value
                attMode = AcAttributeMode.acAttributeModeVerify
                AttIns(0) = 0.08
                AttIns(1) = AttSetback
                AttIns(2) = 0
                Tag = rs.Fields(1).Value
                ' The tag turns spaces, slashes and backslashes into underscores and doubles
                ' single quotes.
                Tag = Tag.Replace(" ", "_")
                Tag = Tag.Replace("'", "''")
                Tag = Tag.Replace("/", "_")
                Tag = Tag.Replace("\", "_")
                val = " "
                attrib = block.AddAttribute(AttHt, attMode, AttPrompt, AttIns, Tag, val)
                ' Each attribute goes on a layer named after its attribute, with slashes and
                ' backslashes replaced by underscores. Spaces are kept, so the layer name can
                ' differ from the tag.
                ThisDrawing.Layers.Add(Replace(Replace(rs.Fields(1).Value, "/", "_"), "\", "_", 1, -1, CompareMethod.Text))
                attrib.Layer = Replace(Replace(rs.Fields(1).Value, "/", "_"), "\", "_", 1, -1, CompareMethod.Text)
                AttSetback = AttSetback - 0.08
                rs.MoveNext()
            Loop
            attrib = Nothing
            rs.Close()
            Return 1
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Orders EntDefPTs into a nearest-neighbour chain. It starts at the point farthest from the
    ''' first point, then repeatedly takes the remaining point closest to the last one taken. Each
    ''' chosen point is removed from EntDefPTs, so the array shrinks to nothing before Temppts is
    ''' copied back. Example: points at x 0, 10 and 3 (y 0) come out as 10, 3, 0. Errors are
    ''' swallowed.
    ''' </summary>
    Public Sub ReSequence()
        Dim UBNum As Long
        Dim XX As Double, yy As Double, dis As Double
        Dim fnd As Long
        Dim Temppts(0 To 2, 0) As Double
        Dim pt As Long
        Dim idx As Long

        Try
            UBNum = UBound(EntDefPTs, 2)
            pt = 0
            fnd = ArrayDis()
            ReDim Preserve Temppts(0 To 2, 0 To UBNum)
            Temppts(0, pt) = EntDefPTs(0, fnd)
            Temppts(1, pt) = EntDefPTs(1, fnd)
            Temppts(2, pt) = EntDefPTs(2, fnd)
            UBNum = removePt(fnd)
            XX = Temppts(0, pt) : yy = Temppts(1, pt) : dis = Temppts(2, pt)
            idx = 1
            ' The loop runs once for every point still left after the first removal, so every
            ' point is placed exactly once.
            For pt = 0 To UBNum
                fnd = ArrayDisMin(XX, yy)
                Temppts(0, idx) = EntDefPTs(0, fnd)
                Temppts(1, idx) = EntDefPTs(1, fnd)
                Temppts(2, idx) = EntDefPTs(2, fnd)
                removePt(fnd)
                XX = Temppts(0, idx) : yy = Temppts(1, idx) : dis = Temppts(2, idx)
                idx = idx + 1
            Next pt
            UBNum = UBound(Temppts, 2)
            ReDim Preserve EntDefPTs(0 To 2, 0 To UBNum)
            For pt = 0 To UBNum
                EntDefPTs(0, pt) = Temppts(0, pt)
                EntDefPTs(1, pt) = Temppts(1, pt)
                EntDefPTs(2, pt) = Temppts(2, pt)
            Next pt
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the index of the point farthest in 2D from point 0, and also stores it in the shared
    ''' variable which. With a single point, the result is 0. The starting maximum of -100000 lets
    ''' the first distance always win. Any error returns 0.
    ''' </summary>
    Public Function ArrayDis() As Long
        On Error GoTo err001
        Dim dst As Double
        Dim jj As Long
        Dim ubnum As Long
        Dim PrevPtX As Double, PrevPtY As Double
        Dim distmax As Double
        distmax = -1 * 100000
        ReDim dislst(0 To 0)
        PrevPtX = 0.0#
        PrevPtY = 0.0#
        ubnum = UBound(EntDefPTs, 2)
        PrevPtX = EntDefPTs(0, 0)
        PrevPtY = EntDefPTs(1, 0)
        which = 0
        If ubnum > 0 Then
            For jj = 1 To ubnum
                dst = TORRAVIO_Cmath.Dis2D(PrevPtX, PrevPtY, EntDefPTs(0, jj), EntDefPTs(1, jj))
                If dst > distmax Then
                    which = jj
                    distmax = dst
                End If
            Next jj
        End If
        Return which
err001:
        ArrayDis = 0
    End Function
    ''' <summary>
    ''' Shifts every column after fnd one place left, then shrinks the array by one column. Example:
    ''' with upper bound 4 and fnd 2, columns 3 and 4 move to 2 and 3, and 3 is returned. Removing
    ''' the last point leaves an upper bound of -1.
    ''' </summary>
    Public Function removePt(ByVal fnd As Long) As Long
        On Error GoTo err001
        Dim UBNum As Long
        Dim pt As Long
        UBNum = UBound(EntDefPTs, 2)
        If UBNum > 0 Then
            For pt = fnd To (UBNum - 1)
                EntDefPTs(0, pt) = EntDefPTs(0, pt + 1)
                EntDefPTs(1, pt) = EntDefPTs(1, pt + 1)
                EntDefPTs(2, pt) = EntDefPTs(2, pt + 1)
            Next pt
        End If
        ReDim Preserve EntDefPTs(0 To 2, 0 To UBNum - 1)
        removePt = UBNum - 1
        Exit Function
err001:
        removePt = (UBNum - 1)
    End Function
    ''' <summary>
    ''' Returns the index of the stored point closest in 2D to (PtX, PtY). It scans only when two or
    ''' more points remain; with one point left it returns 0, which is that point. A point wins only
    ''' if it is closer than the starting 10,000,000; otherwise 0 is returned.
    ''' </summary>
    Public Function ArrayDisMin(ByVal PtX As Double, ByVal PtY As Double) As Long
        On Error GoTo err001
        Dim dst As Double
        Dim jj As Long
        Dim ubnum As Long
        Dim PrevPtX As Double, PrevPtY As Double
        Dim distmin As Double, whichmin As Long
        whichmin = 0
        distmin = 10000000
        ReDim dislst(0 To 0)
        PrevPtX = 0.0#
        PrevPtY = 0.0#
        ubnum = UBound(EntDefPTs, 2)
        If ubnum > 0 Then
            For jj = 0 To ubnum
                PrevPtX = EntDefPTs(0, jj)
                PrevPtY = EntDefPTs(1, jj)
                dst = TORRAVIO_Cmath.Dis2D(PrevPtX, PrevPtY, PtX, PtY)
                If dst < distmin Then
                    whichmin = jj
                    distmin = dst
                End If
            Next jj
        End If
        Return whichmin
err001:
        ArrayDisMin = 0
    End Function
    ''' <summary>
    ''' Returns in X and Y the centre of the bounding box of all points. X and Y also serve as
    ''' scratch values inside the loop. Example: (0, 0) and (4, 2) give (2, 1). With no points, the
    ''' starting extremes give 49,500,000 for both.
    ''' </summary>
    Public Sub ArrayCTR(ByRef X As Double, ByRef Y As Double)
        On Error GoTo err001
        Dim UBNum As Long
        Dim pt As Long
        Dim Xmin As Double
        Dim ymin As Double
        Dim Xmax As Double
        Dim ymax As Double
        Xmin = 100000000.0#
        ymin = 100000000.0#
        Xmax = -1000000.0#
        ymax = -1000000.0#
        UBNum = UBound(EntDefPTs, 2)
        If UBNum >= 0 Then
            For pt = 0 To UBNum
                X = EntDefPTs(0, pt)
                Y = EntDefPTs(1, pt)

                If X < Xmin Then Xmin = X
                If X > Xmax Then Xmax = X
                If Y < ymin Then ymin = Y
                If Y > ymax Then ymax = Y
            Next pt
        End If
        X = (Xmax + Xmin) * 0.5
        Y = (ymax + ymin) * 0.5
        Exit Sub
err001:
    End Sub
    ''' <summary>
    ''' Flattens EntDefPTs with ConvertEntDef and draws a lightweight polyline on layer lyr, adding
    ''' that layer first. It draws only when ConvertEntDef reports at least two points. With zoomto
    ''' set, it zooms the view to the polyline's bounding box.
    ''' </summary>
    Public Function DrawPLineCode(ByRef lyr As String, Optional ByRef zoomto As Boolean = False) As String
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            Dim l As AcadLayer
            Dim cancel As Integer
            cancel = ConvertEntDef()
            If cancel = 1 Then


                l = ThisDrawing.Layers.Add(lyr)
                Dim LWP As AcadLWPolyline
                LWP = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
                LWP.Layer = lyr
                LWP.Update()
                If zoomto = True Then
                    Dim Apt0 As Object
                    Dim Apt1 As Object
                    LWP.GetBoundingBox(Apt0, Apt1)

                    ' Model becomes the active layout before the zoom, so the window applies to
                    ' model space, where the polyline was added.
                    ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
                    ThisDrawing.Application.ZoomWindow(Apt0, Apt1)
                End If
                LWP = Nothing
                l = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Adds layer lyr, fills plinepts with ConvertEntDef3D and draws a 3D polyline from it, with an
    ''' optional zoom to its extent. Add3DPoly reads plinepts as consecutive x, y, z triples.
    ''' </summary>
    Public Sub Draw3DPLineCode(ByRef lyr As String, Optional ByRef zoomto As Boolean = False)
        Try
            ThisDrawing = DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

            Dim l As AcadLayer
            l = ThisDrawing.Layers.Add(lyr)

            Dim cancel As Integer
            cancel = ConvertEntDef3D()
            Dim PL3d As Acad3DPolyline
            PL3d = ThisDrawing.ModelSpace.Add3DPoly(plinepts)
            PL3d.Layer = lyr
            PL3d.Update()

            If zoomto = True Then
                Dim Apt0 As Object
                Dim Apt1 As Object
                PL3d.GetBoundingBox(Apt0, Apt1)

                ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
                ThisDrawing.Application.ZoomWindow(Apt0, Apt1)
            End If
            PL3d = Nothing
            l = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the x and y of each point into plinepts as alternating values (x0, y0, x1, y1 and so
    ''' on) and drops the third row. Example: three points give six values. It returns 1 when there
    ''' are at least two points. Otherwise it returns 0 and leaves plinepts as a single zero
    ''' element.
    ''' </summary>
    Public Function ConvertEntDef() As Long
        Dim ubnum As Long
        Dim pt As Long
        Dim tt As Long
        ReDim plinepts(0 To 0)
        ubnum = UBound(EntDefPTs, 2)
        tt = 0
        If ubnum > 0 Then
            For pt = 0 To ubnum
                ReDim Preserve plinepts(0 To tt)
                plinepts(tt) = EntDefPTs(0, pt)
                tt = tt + 1

                ReDim Preserve plinepts(0 To tt)
                plinepts(tt) = EntDefPTs(1, pt)
                tt = tt + 1
            Next pt
            Return 1
        End If
        Return 0
    End Function
End Class
