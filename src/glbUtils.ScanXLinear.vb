' Turns linear-event crossings with a drawing alignment into station ranges in the Material table.
' ScanXLinear draws the alignment as a temporary lightweight polyline and intersects it with each
' drawing entity linked to the given material key through Event_Crossing. It stores the horizontal
' and slope station of each intersection through WriteXINGS. It then reads those crossings back
' per XID, pairs their stations into begin/end ranges and appends them to Material, after first
' clearing that alignment's Material rows for the key. DeleteXMaterial removes the same Material
' rows on its own, adjusting the delete syntax to the connection type.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports DevExpress.XtraGrid
Imports Path = System.IO.Path
Imports Object_Names
Imports TORRAVIO_DataTypes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports ZALVITROLicenseManagement
Imports System.Net.Mail
Imports TORRAVIO_Utility
Imports DevExpress.XtraCharts
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraSplashScreen


Partial Public Class glbUtils

    ''' <summary>
    ''' Relies on shared state already holding the alignment (alignPTs, alignBulg, alignID,
    ''' AlignBegSta, UnitSF, ProjectID). When UseSlope is True, the equation-station columns take
    ''' slope stations instead of horizontal ones. Errors after the drawing check are caught here
    ''' and shown in a message, not passed to the caller.
    ''' </summary>
    Public Function ScanXLinear(ByRef Hndl As String, matKey As Long,
                               Optional UseSlope As Boolean = False) As Integer
        Dim rstCTable As New ADODB.Recordset
        Dim Exy As Integer
        Dim Rty As Integer
        Dim xObjId As Object
        Dim i As Integer
        Dim j As Integer
        Dim Pline As AcadLWPolyline
        Dim ssEvents As AcadSelectionSet
        Dim vLinEvents(,) As Object
        Dim vXID() As Object
        Dim vPt As Object
        Dim Yt_0 As Object
        Dim Zt_0 As Object
        Dim vSSta As Double
        Dim xINGsCtr As Integer
        Dim StartP As Integer
        Dim EndP As Integer
        Dim vrow As Integer
        Dim vKey As String
        Dim newVal As Double
        Dim rst As New ADODB.Recordset
        Dim acPolyLwt As Autodesk.AutoCAD.DatabaseServices.Polyline
        xINGsCtr = 0
        j = 0
        Dim begSta, endSta As Double

        Try
            ' If no drawing is active this call throws, and the function leaves before touching
            ' the database or the drawing.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try

        Try


            Cursor.Current = Cursors.WaitCursor

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' The polyline is rebuilt from alignPTs so intersections are measured against the
            ' current alignment; alignPTs is two-dimensional, so its second bound gives the vertex
            ' count.
            plinepts = bsd_util.ConvertAll(alignPTs)

            Pline = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
            For i = 0 To UBound(alignPTs, 2)
                ' Only nonzero bulges are set, because a new vertex is already straight.
                If alignBulg(i) <> 0.0# Then Pline.SetBulge(i, alignBulg(i))
            Next
            Pline.Layer = "0"
            Pline.Update()
            ThisDrawing.Application.ZoomExtents()

            Dim Result = DeleteXINGS()

            ssEvents = CreateSelectionSet("SS3")


            ' --- this section is adding xInGs by sta equation events/Linear Event are stationing in both current project and differnt project station are in equation station .....
            Dim strSQL = "select [Handle], [RefTable_ID], [Entity_ID] " &
            " from [Event_Crossing] inner join [MatAttribute] on [MatAttribute].[ID] = [Event_Crossing].[RefTable_ID]" &
            " where [MatAttribute].[MatKey] = " & matKey & "  and  [Event_Crossing].[CADFile] = '" & ThisDrawing.FullName.Replace("'", "''") & "'" &
            " and [Event_Crossing].[RefTable] = 'MatAttribute'" &
            " and ([Event_Crossing].[ProjID] = " & ProjectID & " or [Event_Crossing].[ProjID] is Null)"

            ' Old Material rows for this alignment and key are removed before the event query, so
            ' a rescan replaces earlier results and leaves none even when no events are found.
            globalDbs.Execute("delete from [Material] Where [aid] = " & alignID & " and [MatKey] = " & matKey)
            rst.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' With no linked events, the selection set and temporary polyline are removed here,
            ' because this early exit skips the cleanup further down.
            If rst.RecordCount = 0 Then
                rst.Close()
                ThisDrawing.SelectionSets.Item("SS3").Delete()
                ssEvents = Nothing
                Pline.Delete()
                Pline = Nothing
                Cursor.Current = Cursors.Default
                MsgBox("There is no Linear Events crossings to be appended!", MsgBoxStyle.Information, "Scan Linear Events")
                Exit Function
            End If
            i = 0
            ' Each row becomes one column of vLinEvents: 0 holds the entity handle, 1 the
            ' MatAttribute ID written to each crossing, and 2 the entity ID passed to
            ' CalcAllENTDEF.
            While Not rst.EOF
                ReDim Preserve vLinEvents(2, i)
                vLinEvents(0, i) = rst.Fields(0).Value
                vLinEvents(1, i) = rst.Fields(1).Value
                vLinEvents(2, i) = CLng(rst.Fields(2).Value)
                i = i + 1
                rst.MoveNext()
            End While
            rst.Close()
            vrow = i - 1
            For i = 0 To vrow

                Try
                    ' A handle that no longer resolves in this drawing raises a COMException, and
                    ' that event is skipped entirely, including its CalcAllENTDEF call.
                    xObjId = ThisDrawing.HandleToObject(vLinEvents(0, i))
                Catch ex As COMException
                    Continue For
                End Try

                ' Check if you have a valid object ID.
                StartP = 1 'Start at the end of the polyline
                EndP = 0
                Exy = 0
                Rty = 0

                Try
                    ' StartP falls to 0 only for line, arc, polyline, spline or Mpolygon entities,
                    ' matched by type or by ObjectName; any other entity keeps StartP = 1 and gets
                    ' no crossings.
                    Select Case True
                        Case TypeOf xObjId Is AcadArc, TypeOf xObjId Is AcadPolyline, TypeOf xObjId Is AcadSpline, TypeOf xObjId Is AcadLine, TypeOf xObjId Is Autodesk.AutoCAD.DatabaseServices.Polyline2d
                            StartP = 0

                        Case StrComp(xObjId.ObjectName, "AcDbLine", vbTextCompare) = 0 Or StrComp(xObjId.ObjectName, "AcDb2dPolyline", vbTextCompare) = 0 Or StrComp(xObjId.ObjectName, "AcDbMpolygon", vbTextCompare) = 0
                            StartP = 0

                        Case StrComp(xObjId.ObjectName, "AcDbPolyline", vbTextCompare) = 0
                            StartP = 0

                        Case StrComp(xObjId.ObjectName, "AcDbArc", vbTextCompare) = 0
                            StartP = 0

                        Case StrComp(xObjId.ObjectName, "AcDbSpline", vbTextCompare) = 0
                            StartP = 0

                    End Select
                Catch ex As COMException
                    Continue For
                End Try

                If StartP = 0 Then
                    'Get all points of intersections on the line
                    Dim pts2d As Point3dCollection = New Point3dCollection
                    ' acPolyLwt is assigned in this method only through this call, and the station
                    ' math below uses it, so it must refer to the alignment curve once points are
                    ' found.
                    findIntersectPoints(xObjId, Pline, acPolyLwt, pts2d)
                    If pts2d.Count > 0 Then
                        For Each curpt As Point3d In pts2d
                            vPt = curpt.X
                            Yt_0 = curpt.Y
                            Zt_0 = curpt.Z
                            Rty = Rty + 2
                            Exy = Exy + 3 'For the rst xing table
                            ' ----- calculate Station of intersection point (pt) --------------
                            Dim opt2 = acPolyLwt.GetClosestPointTo(curpt, False)
                            ' The station is the distance along the alignment to the point nearest
                            ' the intersection, scaled by UnitSF and offset by AlignBegSta: for
                            ' example, a distance of 120 with UnitSF 1 and AlignBegSta 1000 gives
                            ' station 1120.
                            Dim Dist = acPolyLwt.GetDistAtPoint(opt2)
                            Dim vBStation = Dist * UnitSF
                            vBStation = vBStation + AlignBegSta

                            ' calc_SStaFromHSta is expected to leave the slope station in
                            ' ptSlopeSta, which is scaled by UnitSF in the same way as the
                            ' horizontal station.
                            calc_SStaFromHSta(vBStation, ptSlopeSta) 'Station on Slope
                            Dim ptSStation = ptSlopeSta * UnitSF

                            Result = WriteXINGS(alignID, vLinEvents(1, i), vBStation, ptSStation, "Linear")
                            ' j counts every crossing written, and only a nonzero count leads on
                            ' to building Material ranges.
                            j = j + 1 'For the XINGS table
                        Next
                    End If

                End If
                xObjId = Nothing
                ' Runs for every event whose handle resolved, whether or not it had a supported
                ' type or any intersections.
                Call CalcAllENTDEF(False, vLinEvents(2, i))
            Next i

            ThisDrawing.SelectionSets.Item("SS3").Delete()
            ssEvents = Nothing

            Pline.Delete()
            ' Clearing these references keeps the outer error handler from deleting the selection
            ' set or polyline a second time.
            Pline = Nothing

            If j > 0 Then
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                ' Each distinct XID is handled on its own below, so crossings from different
                ' events are never paired together.
                globalRst.Open("select Distinct [XID] from [XINGS] where aid = " & alignID & " order by [XID]", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                With globalRst
                    While Not .EOF
                        ReDim Preserve vXID(xINGsCtr)
                        vXID(xINGsCtr) = .Fields(0).Value
                        xINGsCtr = xINGsCtr + 1
                        .MoveNext()
                    End While
                    .Close()
                End With
                vKey = "select  top 1 * from [Material]"
                ' This recordset is opened only to append new Material rows with AddNew.
                rstCTable.Open(vKey, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Try
                    'Combine adjacent XInGs less than 2'
                    With globalRst
                        Dim lastSta As Double
                        For i = 0 To xINGsCtr - 1
                            lastSta = 0.0
                            .Open("select * from [XINGS] where aid = " & alignID & " and [XID] =" & vXID(i) &
                                  " AND AID = " & alignID & " order by [Station]", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                            ' With more than two crossings, they are paired in station order:
                            ' stations 100, 250, 400, 600 give the ranges 100–250 and 400–600, and
                            ' with 100, 250, 400 the unpaired 400 becomes the zero-length range
                            ' 400–400.
                            If .RecordCount > 2 Then
                                .MoveFirst()
                                While Not .EOF
                                    ' A station that rounds to within 2 of the previous one, and
                                    ' is not zero, ends processing for this XID; lastSta starts at
                                    ' 0, so the first row is always taken.
                                    If Math.Abs(CInt(lastSta) - CInt(.Fields("Station").Value)) < 2 And Not (.Fields("Station").Value = 0) Then
                                        Exit While
                                    End If
                                    begSta = .Fields("Station").Value
                                    vSSta = .Fields("SStation").Value
                                    lastSta = begSta
                                    .MoveNext()
                                    If .EOF Or .BOF Then
                                        endSta = begSta
                                        newVal = vSSta
                                    Else
                                        endSta = begSta
                                        newVal = vSSta
                                        ' This loop runs at most once; it takes the next row as
                                        ' the range end, unless that row is within 2 of the begin,
                                        ' in which case the range stays zero-length.
                                        While Not .EOF
                                            If Math.Abs(CInt(lastSta) - CInt(.Fields("Station").Value)) < 2 Then
                                                Exit While
                                            End If
                                            endSta = .Fields("Station").Value
                                            newVal = .Fields("SStation").Value
                                            lastSta = endSta
                                            Exit While
                                        End While
                                    End If
                                    With rstCTable
                                        .AddNew()
                                        .Fields("aid").Value = alignID
                                        .Fields("MatKey").Value = matKey
                                        .Fields("BegSta").Value = begSta
                                        If Not UseSlope Then .Fields("BegEquationSta").Value = begSta Else .Fields("BegEquationSta").Value = vSSta
                                        .Fields("BegSlopeSta").Value = vSSta
                                        .Fields("EndSta").Value = endSta
                                        If Not UseSlope Then .Fields("EndEquationSta").Value = endSta Else .Fields("EndEquationSta").Value = newVal
                                        .Fields("EndSlopeSta").Value = newVal
                                        .Update()
                                    End With
                                    ' Steps past the row used as the range end, so the next pass
                                    ' starts a new range.
                                    If Not .EOF And Not .BOF Then .MoveNext()
                                End While
                            Else
                                ' With one or two crossings, a single range runs from the first to
                                ' the last; a lone crossing gives equal begin and end stations.
                                .MoveFirst()
                                begSta = .Fields("Station").Value
                                vSSta = .Fields("SStation").Value
                                .MoveLast()
                                endSta = .Fields("Station").Value
                                newVal = .Fields("SStation").Value
                                With rstCTable
                                    .AddNew()
                                    .Fields("aid").Value = alignID
                                    .Fields("MatKey").Value = matKey
                                    .Fields("BegSta").Value = begSta
                                    If Not UseSlope Then .Fields("BegEquationSta").Value = begSta Else .Fields("BegEquationSta").Value = vSSta
                                    .Fields("BegSlopeSta").Value = vSSta
                                    .Fields("EndSta").Value = endSta
                                    If Not UseSlope Then .Fields("EndEquationSta").Value = endSta Else .Fields("EndEquationSta").Value = newVal
                                    .Fields("EndSlopeSta").Value = newVal
                                    .Update()
                                End With
                            End If
                            globalRst.Close()
                        Next i
                    End With
                Catch ex As Exception
                    ' On failure, any pending AddNew is cancelled and all Material rows for this
                    ' alignment and key are deleted, so no partial set of ranges stays behind
                    ' before the error is raised again.
                    If globalRst.State <> ADODB.ObjectStateEnum.adStateClosed Then globalRst.Close()
                    If rstCTable.EditMode = ADODB.EditModeEnum.adEditAdd Then rstCTable.CancelUpdate()
                    globalDbs.Execute("delete from [Material] Where [aid] = " & alignID & " and [MatKey] = " & matKey)
                    Throw
                End Try
                rstCTable.Close()
                rstCTable = Nothing
            End If
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ' Each cleanup step is guarded, because the error can occur before the polyline,
            ' recordset or selection set exist or after they have already been released.
            If Not IsNothing(Pline) Then
                Pline.Delete()
            End If
            If Not IsNothing(rstCTable) AndAlso rstCTable.State <> 0 Then
                rstCTable.Close()
            End If
            If Not IsNothing(ssEvents) Then
                ThisDrawing.SelectionSets.Item("SS3").Delete()
            End If
            MsgBox("Scan error! " & xINGsCtr & " Linear Events crossings imported!", MsgBoxStyle.Critical, "Scan Linear Events")
        End Try

    End Function
    ''' <summary>
    ''' Aid is taken ByRef but is only read.
    ''' </summary>
    Public Sub DeleteXMaterial(ByRef Aid As Integer, matKey As Long)
        Dim sqlS As String

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            sqlS = "delete * from [Material] WHERE [aid] = " & Aid & " and [MatKey] = " & matKey

            ' The statement is built with the "delete *" form, and for SQL Server the asterisk is
            ' replaced with a space to give a plain DELETE FROM statement.
            If ConnectionType = ConnectionType.SQLServer Then sqlS = sqlS.Replace("*", " ")
            globalDbs.Execute(sqlS)
        Catch ex As Exception
            Throw
        End Try
    End Sub


End Class
