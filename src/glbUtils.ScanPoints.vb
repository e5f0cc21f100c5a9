' Imports point entities from the active AutoCAD drawing into the drawing's database as point rows
' for the current alignment. ScanPoints can first clear earlier scanned points with DeletePts,
' then loads the ignore-layer list into the shared AllIGLay array with readIgnoreLayers. It then
' selects every point entity and, for each one, works out station and offset, appends a [point]
' row and a [defpoints] row that share its pid, and tags the entity with extended data holding the
' alignment id and that pid. Each routine opens the shared connection globalDbs when it finds it
' closed, and a status form shows progress and lets the user cancel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.IO
Imports ADODB
Partial Public Class glbUtils
    ''' <summary>
    ''' Removes the points of one type for one alignment, returning 1 on success and 0 if any
    ''' exception is raised.
    ''' </summary>
    Function DeletePts(ByRef Aid As Integer, ByRef Ptype As Integer) As Integer
        Try
            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB)
            End If
            Dim sqlstr As String = "delete * from [point] WHERE [aid] = " & Aid & " AND [type] = " & Ptype

            ' SQL Server rejects the Access form "delete * from", so the star is blanked out
            ' there, leaving "delete   from".
            If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then sqlstr = sqlstr.Replace("*", " ")

            globalDbs.Execute(sqlstr)

            DeletePts = 1
        Catch ex As Exception
            DeletePts = 0
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Fills AllIGLay with the name and description of every layer whose LayerType is 1, returning
    ''' 1 on success and 0 if any exception is raised.
    ''' </summary>
    Function readIgnoreLayers() As Integer

        Dim globalRst As Recordset = New Recordset

        Try

            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB)
            End If
            Dim strSql As String = "select * from [layer] WHERE [LayerType] = 1"

            ' AllIGLay is laid out as (field, row) because ReDim Preserve can only grow the last
            ' dimension. Row 0 of the first index holds names and row 1 holds descriptions.
            ReDim AllIGLay(1, 0)
            globalRst.Open(strSql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Dim i As Object = 0
            globalRst.MoveFirst()
            Do Until globalRst.EOF()
                ReDim Preserve AllIGLay(1, i)
                AllIGLay(0, i) = globalRst.Fields("LayerName").Value
                AllIGLay(1, i) = globalRst.Fields("LayerDesc").Value
                globalRst.MoveNext()
                i += 1
            Loop
            globalRst.Close()
            globalRst = Nothing
            readIgnoreLayers = 1
        Catch ex As Exception
            ' The recordset is closed on failure only if it is still open, so the handler does not
            ' raise a second error.
            If globalRst.State <> ADODB.ObjectStateEnum.adStateClosed Then globalRst.Close()
            readIgnoreLayers = 0
        End Try
    End Function

    Function ScanPoints(Optional ByRef ReplaceScan As Boolean = True)
        Dim frm As New frmStatus, iX, n, retVal, eventid, rws, ptType As Integer
        Dim List As Object, Px As Object, cX, cY, slag As Object
        Dim Layer As String, RST2 As New Recordset, sqlstr As Object, bas As Double, veoff As Object
        Dim retypes(2) As Short, redata(2) As Object, rst1 As String
        Dim RCode, RValue As Object
        Dim str As Integer
        Dim tmppt As New Bsd_Point
        Dim refid As Integer
        Dim EntCreationTime As String
        Dim Elev As Double
        Dim SS As AcadSelectionSet
        Dim ErrorCount As Integer
        iX = 0

        rws = 0
        ' Type 3 marks scanned points. The same value selects which rows DeletePts clears and is
        ' written into each new row.
        ptType = 3
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        If ReplaceScan Then
            retVal = DeletePts(alignID, ptType)
        Else
            If retVal = 2 Then
                Exit Function
            End If
        End If

        readIgnoreLayers()

        ' Fetching at most one row keeps the open cheap, since both recordsets are used only to
        ' append rows with AddNew.
        sqlstr = "select top 1 * from [point]"
        rst1 = "select top 1 * from [defpoints]"

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        globalRst.Open(sqlstr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        RST2.Open(rst1, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        frm.Show()
        frm.Text = "Scan Points"
        frm.txtStatus.Text = "0 Points Imported!"
        frm.Refresh()
        ' The timestamp is formatted once, so every entity recorded in this scan carries the same
        ' creation time.
        EntCreationTime = Format(Now, "MM/dd/yyyy HH:mm")

        ' The reference id is looked up by drawing name and path, and a new one is created when
        ' the lookup returns 0.
        refid = GetREFID(ThisDrawing.Name, ThisDrawing.Path)
        If refid = 0 Then
            refid = CreateRefID(globalDbs, ThisDrawing.Name, ThisDrawing.Path)
        End If

        Dim filterType(0) As Short
        Dim filterData(0) As Object
        ' DXF group code 100 is the subclass marker, so this filter limits the selection to point
        ' entities.
        filterType(0) = 100
        filterData(0) = "AcDbPoint"

        ' Errors are skipped while the selection set is made. Add fails when a set named "ss" already
        ' exists, so the existing set is reused and emptied.
        On Error Resume Next
        SS = ThisDrawing.SelectionSets.Add("ss")
        If Err.Number <> 0 Then
            SS = ThisDrawing.SelectionSets.Item("ss")
            SS.Clear()
        End If
        ' From here on, any runtime error jumps to AbortScan, which cleans up and reports how many
        ' rows were already saved.
        On Error GoTo AbortScan

        frm.Action.Text = "Creating Selection Set"
        SS.Select(AcSelect.acSelectionSetAll, , , filterType, filterData)
        For Each List In SS
            ' DoEvents lets the status form process clicks, so cancelling either by setting
            ' glbExit to 1 or by closing the form takes effect between entities.
            System.Windows.Forms.Application.DoEvents()
            If glbExit = 1 Or frm.Visible = False Then
                GoTo AbortScan
            End If

            frm.IncreaseProgress(1, SS.Count)
            frm.Action.Text = "Scanning Points"
            With List

                If StrComp(.EntityName, "AcDbPoint", CompareMethod.Text) = 0 Then
                    frm.Action.Text = "Point Found"
                    eventid = GetEntity(globalDbs, List, 0, False, refid, EntCreationTime)
                    List.GetXData("AD_SHT032404" & alignID, RCode, RValue)
                    Px = .Coordinates
                    cX = Px(0)
                    cY = Px(1)
                    frm.Action.Text = "Point Found @ " & cX & "," & cY
                    Elev = Px(2)
                    Layer = .layer
                    ' iX becomes 1 when the point's layer matches an ignore layer,
                    ' case-insensitively. For example, layer "Grid" matching a stored name "GRID"
                    ' gives stadisplay 0 below, while any other layer gives 1.
                    iX = 0
                    For n = 0 To UBound(AllIGLay, 2)
                        If StrComp(Layer, AllIGLay(0, n), CompareMethod.Text) = 0 Then
                            iX = 1
                            If iX = 1 Then Exit For
                        End If
                    Next
                    bas = 0
                    veoff = 0.0
                    ' The station, slope station and offset fields below are read from the shared
                    ' values ptStation, ptSlopeSta and ptOffset right after these two calls.
                    retVal = calcdis(cX, cY)
                    retVal = calcsta(cX, cY, Elev, retVal, False)
                    With globalRst
                        .AddNew()
                        frm.Action.Text = "Adding Point Record"
                        .Fields("x").Value = cX
                        .Fields("Y").Value = cY
                        .Fields("z").Value = Elev
                        If ProjectionParam <> "" Then
                            tmppt = calc_LL(cX, cY, -1, -1)
                            .Fields("lat").Value = tmppt.latitude
                            .Fields("long").Value = tmppt.longitude
                        End If
                        .Fields("desc").Value = Layer
                        .Fields("code").Value = Layer
                        .Fields("type").Value = ptType
                        .Fields("Event_ID").Value = eventid
                        .Fields("aid").Value = alignID
                        ' Stations are stored scaled by UnitSF. For example, ptStation 100 with
                        ' UnitSF 0.3048 stores 30.48.
                        .Fields("station").Value = (ptStation * UnitSF)

                        ' The equation station uses the slope station only when the alignment is a
                        ' 3D polyline and useSlope is set. In every other case it uses the plan
                        ' station.
                        If AlignEType <> "AcDb3dPolyline" Then
                            .Fields("EqStation").Value = (ptStation * UnitSF)
                        Else
                            If Not useSlope Then
                                .Fields("EqStation").Value = (ptStation * UnitSF)
                            Else
                                .Fields("EqStation").Value = (ptSlopeSta * UnitSF)
                            End If
                        End If

                        .Fields("slopestation").Value = (ptSlopeSta * UnitSF)

                        If iX = 0 Then
                            .Fields("stadisplay").Value = 1
                        Else
                            .Fields("stadisplay").Value = 0
                        End If
                        .Fields("offset").Value = ptOffset

                        .Update()
                    End With
                    ' After Update, the new row is read back as the last record to get its pid,
                    ' which links the defpoints row and the entity's extended data to it.
                    globalRst.MoveLast()
                    str = globalRst.Fields("pid").Value
                    ' In extended data, code 1001 names the registered application and code 1000
                    ' holds strings. Here the strings are the alignment id and the pid.
                    retypes(0) = 1001
                    redata(0) = "AD_SHT032404" & alignID
                    retypes(1) = 1000
                    redata(1) = alignID
                    retypes(2) = 1000
                    redata(2) = str
                    List.SetXData(retypes, redata)
                    ' The defpoints row shares the pid with its point row and stores the layer.
                    ' Scale and rotation are always written as 0 here.
                    With RST2
                        .AddNew()
                        frm.Action.Text = "Adding DefPoint Record"
                        .Fields("Pnt").Value = slag
                        .Fields("layer").Value = Layer
                        .Fields("scale").Value = veoff
                        .Fields("rotation").Value = bas
                        .Fields("pid").Value = str
                        .Update()
                    End With

                    rws += 1
                End If
            End With
            frm.Action.Text = "Scanning Points " & frm.PBC.Text & " Of " & SS.Count
            frm.txtStatus.Text = rws & " Points Imported!"
        Next
        ' On normal completion, the recordsets are closed, the summary is shown, and the named
        ' selection set is deleted so the next scan can create it again.
        globalRst.Close()
        RST2.Close()

        iX = 0
        frm.Hide()
        MsgBox("Scan successful! " & vbLf & rws & " points imported!" & vbLf & "With " & ErrorCount & " errors." & vbLf & "See Error Log for More Details!", MsgBoxStyle.Information, "Scan points")
        System.Threading.Thread.Sleep(1000)
        frm.Close()
        ThisDrawing.SelectionSets.Item("ss").Delete()

        Exit Function
' Rows that were already updated stay in the database. Only an AddNew still in progress is
' cancelled before the recordsets are closed.
AbortScan:
        ThisDrawing.SelectionSets.Item("ss").Delete()
        If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
        If RST2.EditMode <> EditModeEnum.adEditNone Then RST2.CancelUpdate()
        globalRst.Close()
        RST2.Close()
        frm.Hide()
        If glbExit = 0 Then
            MsgBox("Scan error! " & rws & " points imported!", MsgBoxStyle.Critical, "Scan points")
        Else
            MsgBox("Scan Canceled! " & rws & " points imported!", MsgBoxStyle.Critical, "Scan points")
            ' glbExit is reset so that the next scan is not cancelled as soon as it starts.
            glbExit = 0
        End If

        frm.Close()

    End Function
End Class
