' Turns the alignment vertices into a temporary lightweight polyline, intersects it with each
' wetland entity recorded in Event_Crossing, and records every crossing point's station through
' WriteXINGS. The crossings are then grouped by XID, sorted by station and paired into entry and
' exit spans that are written to WetLocation with their rod lengths. The routine relies on shared
' state: ThisDrawing, the open globalDbs connection, globalRst, alignID, alignPTs, alignBulg,
' UnitSF and AlignBegSta. DeleteXLay and DeleteEventXing clear point and crossing rows for one
' alignment, and return 1 on success or 0 when a database error is caught.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports ADODB
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop.Common.AcTransactionModeConstants
Imports Autodesk.AutoCAD.Windows
Imports Skyline.DataTypes_and_Utilities
Imports Microsoft.VisualBasic.Constants
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class glbUtils

    Public Function ScanXEnv(Optional UseSlope As Boolean = False) As Integer

        Try
            ' With no document open, the lookup throws, and the function exits with its default
            ' return of 0 before touching the drawing or the database.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try

        Dim M As Object
        Dim mpoint As Autodesk.AutoCAD.DatabaseServices.Polyline
        Dim Idx As Integer
        Dim I, K As Integer
        Dim xid(,) As Object, XIDList() As Object
        Dim RecCount As Integer, XRecCount As Integer, Prob As Object, STAT As Double, EQSTAT As Double
        Dim SS3 As AcadSelectionSet, strsql As String
        Dim rst As New ADODB.Recordset
        Dim rstWRITE As New ADODB.Recordset ' The WETLAND production table
        Dim qty As Integer
        RecCount = 0
        qty = 0

        ' Each vertex index along the second dimension of alignPTs has a matching alignBulg entry.
        ' A zero bulge is a straight segment and needs no SetBulge call.
        plinepts = bsd_util.ConvertAll(alignPTs)
        M = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
        For Idx = 0 To UBound(alignPTs, 2)
            If alignBulg(Idx) <> 0 Then
                M.SetBulge(Idx, alignBulg(Idx))
            End If
        Next
        M.layer = "0"
        M.Update()

        ThisDrawing.Application.ZoomExtents()

        ''delete any xing markers inside area where transOBscan will write to
        Prob = DeleteXINGS()
        ' SS3 is removed again by name at the end and in the error handler.
        SS3 = CreateSelectionSet("SS3")

        ' The shared connection is opened only when closed, so a connection left open by earlier
        ' calls is reused.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        ' Single quotes in the drawing path are doubled so the path stays a valid SQL string
        ' literal. Only wetland events for this drawing and this alignment are read.
        strsql = "select [Handle], [RefTable_ID], [Entity_ID] from [Event_Crossing] where [CADFile] = '" & ThisDrawing.FullName.Replace("'", "''") & "' and [RefTable] = 'Wetlands' and [AID] = " & alignID
        ' Cursor type 1 and lock type 3 are the ADO keyset cursor and optimistic locking.
        rst.Open(strsql, globalDbs, 1, 3)
        K = 0

        Do While Not rst.EOF
            ' ReDim Preserve can only grow the last dimension, so each record becomes a column of
            ' xid: row 0 is the handle, row 1 the reference ID passed to WriteXINGS, row 2 the
            ' entity ID.
            ReDim Preserve xid(2, K)
            xid(0, K) = rst.Fields(0).Value     'handle
            xid(1, K) = rst.Fields(1).Value     'regent id
            xid(2, K) = CLng(rst.Fields(2).Value)     'wetland id
            K = K + 1
            rst.MoveNext()
        Loop
        rst.Close()
        ' With no matching events, K stays 0, XRecCount becomes -1 and the scan loop does not run.
        XRecCount = K - 1

        Dim eNameG As Object, RefTable_ID As Integer
        For I = 0 To XRecCount
            Try
                ' A handle that no longer exists in the drawing throws a COMException. That event
                ' is skipped, including its CalcAllENTDEF call.
                eNameG = ThisDrawing.HandleToObject(xid(0, I))
            Catch ex As Runtime.InteropServices.COMException
                Continue For
            End Try


            ' The default of 1 marks the entity as not a curve. Only the type checks below reset
            ' it to 0, and only then is the entity intersected with the alignment.
            RefTable_ID = 1

            Dim Region As Integer = 0
            Dim Wetland As Integer = 0
            K = 0

            With eNameG
                Try
                    ' Entities are recognised either by interop type or by ObjectName, compared
                    ' case-insensitively. Any other object keeps RefTable_ID at 1.
                    If TypeOf eNameG Is AcadArc Or TypeOf eNameG Is AcadPolyline Or TypeOf eNameG Is AcadSpline Or TypeOf eNameG Is Autodesk.AutoCAD.Interop.Common.AcadLine Or TypeOf eNameG Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                        RefTable_ID = 0
                    ElseIf StrComp(.ObjectName, "AcDbLine", vbTextCompare) = 0 Or StrComp(.ObjectName, "AcDb2dPolyline", vbTextCompare) = 0 Or StrComp(.ObjectName, "AcDbMpolygon", vbTextCompare) = 0 Then 'line, polyline
                        RefTable_ID = 0
                    ElseIf StrComp(.ObjectName, "AcDbPolyline", vbTextCompare) = 0 Then 'polyline
                        RefTable_ID = 0
                    ElseIf StrComp(.ObjectName, "AcDbArc", vbTextCompare) = 0 Then 'arc
                        RefTable_ID = 0
                    ElseIf StrComp(.ObjectName, "AcDbSpline", vbTextCompare) = 0 Then  'spline
                        RefTable_ID = 0
                    End If

                Catch ex As Runtime.InteropServices.COMException
                    Continue For
                End Try

                If RefTable_ID = 0 Then 'line, arc, pline, spline, polyline
                    Dim XSectPointsCollection As New Autodesk.AutoCAD.Geometry.Point3dCollection  'Pointcollection
                    Dim MidPoint As Autodesk.AutoCAD.Geometry.Point3d
                    ' findIntersectPoints fills XSectPointsCollection with the points where the
                    ' entity meets M. Each point below is projected onto mpoint to measure its
                    ' distance along the alignment.
                    findIntersectPoints(eNameG, M, mpoint, XSectPointsCollection)
                    If VarType(XSectPointsCollection) <> vbEmpty Then
                        For Each point As Object In XSectPointsCollection
                            Dim X, Y As Object, Z As Double
                            X = point.X
                            Y = point.Y
                            Z = point.Z

                            K = K + 2
                            Region = Region + 3
                            Wetland = Wetland + 1

                            '''''''''''''''''******* UPDATE VALUES IN XING TABLE *******''''''''''''''''''

                            'Perform whatever functions we need to calculate the mileposts.
                            MidPoint = mpoint.GetClosestPointTo(CType(point, Point3d), False)
                            mpoint.GetDistAtPoint(MidPoint)

                            'LINE 1 *****
                            STAT = (mpoint.GetDistAtPoint(MidPoint) * UnitSF)
                            ' The distance along the polyline is scaled by UnitSF and offset by
                            ' the alignment's starting station. For example, a distance of 120
                            ' with a UnitSF of 1 and an AlignBegSta of 1000 gives STAT 1120.
                            STAT = STAT + AlignBegSta
                            ' The slope-based station is read from ptSlopeSta after
                            ' calc_SStaFromHSta runs on STAT, and is scaled by UnitSF into EQSTAT.
                            calc_SStaFromHSta(STAT, ptSlopeSta)
                            EQSTAT = (ptSlopeSta * UnitSF)
                            Prob = WriteXINGS(alignID, xid(1, I), STAT, EQSTAT, "ENV")

                            qty = qty + 1
                        Next

                    End If

                End If
            End With

            eNameG = Nothing
            ' This runs for every event whose handle resolved, whether or not the entity was a
            ' curve or produced any crossings.
            CalcPropertyLL.CalcAllENTDEF(False, xid(2, I))

        Next

        ' SS3 and the temporary polyline M are deleted before the crossing table is read back, so
        ' neither stays in the drawing.
        Try   ' Its better to use the document's SelectionSets
            ThisDrawing.SelectionSets.Item("SS3").Delete()
            SS3 = Nothing
            M.Delete()
            M = Nothing

            ' The WetLocation rows are built only if at least one crossing was written during this
            ' scan.
            If qty > 0 Then
                If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                    globalDbs.Open(DwgDB)
                End If
                'determine unique XID values
                globalRst.Open("select Distinct [XID] from [XINGS] where aid = " & alignID & " order by [XID]", globalDbs, 1, 3)
                With globalRst
                    Do Until .EOF
                        ReDim Preserve XIDList(RecCount)
                        XIDList(RecCount) = .Fields(0).Value
                        RecCount = RecCount + 1
                        .MoveNext()
                    Loop
                    .Close()
                End With

                strsql = "select * from [WetLocation]"
                rstWRITE.Open(strsql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' Each XID is read on its own, ordered by Station, so that consecutive records can
                ' be treated as the entry and exit of one wetland span.
                For K = 0 To RecCount - 1
                    globalRst.Open("select * from [XINGS] where [XID] =" & XIDList(K) & " AND AID = " & alignID & " order by [Station]", _
                                   globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    Dim END1 As Double
                    Dim SSTA As Double
                    Dim SSTA2 As Double
                    Dim LastSta As Double = 0
                    ' The keyset cursor gives a real RecordCount. Three or more crossings are
                    ' split into several spans; one or two become a single span.
                    If globalRst.RecordCount > 2 Then

                        'Start the first region
                        globalRst.MoveFirst()
                        Do While Not globalRst.EOF
                            ' Stations are compared after CInt rounding. If a new start lies
                            ' within 2 of the previous span's end, the rest of this XID is
                            ' dropped. For example, LastSta 1120.4 and Station 1121.2 round to
                            ' 1120 and 1121, a difference of 1. The zero test keeps a first record
                            ' at station 0 from matching the initial LastSta of 0.
                            If (Math.Abs(CInt(LastSta) - CInt(globalRst.Fields("Station").Value)) < 2 And Not (globalRst.Fields("Station").Value = 0)) Then
                                Exit Do
                            End If

                            STAT = CDbl(globalRst.Fields("Station").Value)
                            SSTA = CDbl(globalRst.Fields("SStation").Value)
                            LastSta = STAT
                            globalRst.MoveNext()
                            ' When the start record was the last one, the span starts and ends at
                            ' the same station and its rod lengths are 0.
                            If globalRst.EOF Or globalRst.BOF Then
                                END1 = STAT
                                SSTA2 = SSTA
                            Else
                                END1 = STAT
                                SSTA2 = SSTA
                                ' This inner loop runs at most once and acts as an If. A next
                                ' record within 2 of the start is not used as the end, so the span
                                ' collapses to the start station.
                                Do While Not globalRst.EOF
                                    If Math.Abs(CInt(LastSta) - CInt(globalRst.Fields("Station").Value)) < 2 Then
                                        Exit Do
                                    End If
                                    END1 = globalRst.Fields("Station").Value
                                    SSTA2 = CDbl(globalRst.Fields("SStation").Value)
                                    LastSta = END1
                                    Exit Do
                                Loop
                            End If

                            With rstWRITE
                                .AddNew()
                                .Fields("WETLANDID").Value = XIDList(K)
                                .Fields("aid").Value = alignID

                                .Fields("station1").Value = STAT
                                If Not UseSlope Then .Fields("eqstation1").Value = STAT Else .Fields("eqstation1").Value = SSTA
                                .Fields("slopestation1").Value = SSTA
                                .Fields("station2").Value = END1
                                If Not UseSlope Then .Fields("eqstation2").Value = END1 Else .Fields("eqstation2").Value = SSTA2
                                .Fields("slopestation2").Value = SSTA2
                                ' Lengths are divided by 16.5, the number of feet in a rod. For
                                ' example, a span from 1000 to 1330 gives Roddage 20.
                                .Fields("Roddage").Value = Math.Abs(END1 - STAT) / 16.5
                                .Fields("SlopeRoddage").Value = Math.Abs(SSTA2 - SSTA) / 16.5
                                .Update()
                            End With

                            ' This moves past the record used as the end, so the next pass starts
                            ' a new pair. The guard avoids calling MoveNext at EOF, which ADO
                            ' rejects.
                            If Not globalRst.EOF And Not globalRst.BOF Then
                                globalRst.MoveNext()
                            End If
                        Loop
                    Else
                        ' With one or two crossings, the first and last records in station order
                        ' bound the span. A single crossing gives equal ends.
                        globalRst.MoveFirst()
                        STAT = globalRst.Fields("Station").Value
                        SSTA = CDbl(globalRst.Fields("SStation").Value)
                        globalRst.MoveLast()
                        END1 = globalRst.Fields("Station").Value
                        SSTA2 = globalRst.Fields("SStation").Value

                        With rstWRITE
                            .AddNew()
                            .Fields("WETLANDID").Value = XIDList(K)
                            .Fields("aid").Value = alignID

                            .Fields("station1").Value = STAT
                            If Not UseSlope Then .Fields("eqstation1").Value = STAT Else .Fields("eqstation1").Value = SSTA
                            .Fields("slopestation1").Value = SSTA
                            .Fields("station2").Value = END1
                            If Not UseSlope Then .Fields("eqstation2").Value = END1 Else .Fields("eqstation2").Value = SSTA2
                            .Fields("slopestation2").Value = SSTA2
                            .Fields("Roddage").Value = Math.Abs(END1 - STAT) / 16.5
                            .Fields("SlopeRoddage").Value = Math.Abs(SSTA2 - SSTA) / 16.5
                            .Update()
                        End With
                    End If

                    ' globalRst is shared, so it must be closed before it is reopened for the next
                    ' XID.
                    globalRst.Close()
                Next K

                rstWRITE.Close()
            End If

            ' RecCount is the number of distinct XID values read back, not the number of crossing
            ' points.
            MsgBox("Scan successful! " & RecCount & " Environmental crossings imported!", MsgBoxStyle.Information, "Scan Environmental")
        Catch Ex As Exception
            ' Cleanup mirrors the success path: the temporary polyline, any open recordsets and
            ' SS3 are released before the error message is shown.
            If Not IsNothing(M) Then
                M.Delete()
            End If
            If Not IsNothing(rstWRITE) AndAlso rstWRITE.State <> ADODB.ObjectStateEnum.adStateClosed Then
                rstWRITE.Close()
            End If
            If Not IsNothing(globalRst) AndAlso globalRst.State <> ADODB.ObjectStateEnum.adStateClosed Then
                globalRst.Close()
            End If
            If Not IsNothing(SS3) Then
                ThisDrawing.SelectionSets.Item("SS3").Delete()
            End If
            MsgBox("Scan error! " & RecCount & " Environmental crossings imported!", MsgBoxStyle.Critical, "Scan Environmental")
        End Try

    End Function

    Public Function DeleteXLay(ByRef Aid As Integer, Optional ByRef Type22 As Boolean = False) As Integer
        Dim strSQL As String

        On Error GoTo ErrorHandler
        'SKETCH PTS
        strSQL = "delete * from [point] WHERE [aid] = " & Aid & " AND [type] = 21"
        ' Access accepts "delete *", while SQL Server needs the asterisk removed. Replace removes
        ' the only asterisk in this statement.
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            strSQL = strSQL.Replace("*", " ")
        End If

        On Error GoTo ErrorHandler

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        globalDbs.Execute(strSQL)
        ' Type 21 sketch points are always removed. The second delete removes either type 2 or
        ' type 22 points, depending on Type22.
        If Type22 = False Then
            'regular XINGS
            strSQL = "delete from [point] WHERE [aid] = " & Aid & " AND [type] = 2"
        Else
            'ALIGN SKETCH ON XING subalign
            strSQL = "delete from [point] WHERE [aid] = " & Aid & " AND [type] = 22"
        End If
        globalDbs.Execute(strSQL)

        ' On any database error, control jumps past this Return and the function yields its
        ' default of 0.
        Return 1

ErrorHandler:
    End Function

    Public Function DeleteEventXing(ByRef Aid As Integer, ByRef RefTable As String) As Integer
        Dim strSQL As String

        On Error GoTo ErrorHandler
        'SKETCH PTS
        strSQL = "delete * from [Event_Crossing] WHERE [RefTable] = '" & Replace(RefTable, "'", "''") & "' and [aid] = " & Aid
        ' On SQL Server, the delete is further limited to the current ProjectID, and the Access
        ' form with "delete *" is replaced.
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            strSQL = "delete from [Event_Crossing] WHERE [RefTable] = '" & Replace(RefTable, "'", "''") & "' and [aid] = " & Aid & " and [ProjID] = " & ProjectID
        End If

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        globalDbs.Execute(strSQL)
        Return 1

ErrorHandler:
        On Error Resume Next
    End Function

End Class
