' Scans the active drawing for places where property linework crosses the current alignment and
' turns them into parcel station spans in the PropLocation table. ScanXProp draws a temporary
' polyline from the shared alignment vertices and bulges, reads the Event_Crossing rows that link
' drawing handles to parcels, intersects each linework entity with the alignment and writes each
' crossing station to XINGS through WriteXINGS. It then groups the XINGS rows by XID, orders them
' by station and appends start and end stations, slope stations and rod lengths to PropLocation.
' DeleteXINGS and DeleteEquation remove rows, open the shared globalDbs connection when it is
' closed, and adjust the DELETE syntax for SQL Server.
Imports Autodesk.Aec
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Imports ADODB
Imports System.Math
Imports System.IO
Imports System.Security

Imports Microsoft
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Internal


Partial Public Class glbUtils
    ''' <summary>
    ''' Returns without assigning a result, so callers get 0. OnlyNewProperties keeps the existing
    ''' PropLocation rows and scans only parcels that are not yet located on this alignment. When
    ''' [auto] is True the success message is suppressed. UseSlope writes slope stations instead of
    ''' horizontal stations into the eqstation fields.
    ''' </summary>
    Function ScanXProp(ByRef Hndl As String, Optional ByRef OnlyNewProperties As Boolean = False, Optional ByRef [auto] As Boolean = False, Optional UseSlope As Boolean = False) As Integer
        Dim i As Integer
        Dim finalStation As Double
        Dim finalSlopeStation As Double
        Dim PropID As Integer
        Dim ThisEntity As Entity
        Dim r As New ADODB.Recordset
        Dim NewCADNum As String
        Dim PropertyID As Long
        Dim ParcelID As Object
        Dim p1 As Object
        Dim dx As Object
        Dim dy As Object
        Dim newString As String
        Dim XINGS() As Object
        Dim StaEq1 As Double
        Dim StaEq2 As Double
        Dim InterStop As Double
        Dim ArcData() As Object
        Dim dde As Object
        Dim mValue As Object
        Dim LineStart As Double
        Dim LineEnd As Double
        Dim RadiiC As Double
        Dim [Ctype] As String
        Dim ata As Double
        Dim StatMC As Double
        Dim thir As Double
        Dim jhg As Object
        Dim CenterX As Double
        Dim CenterY As Double
        Dim ss1 As Object

        Dim alCur As AcadLWPolyline
        Dim PcurPline As Polyline
        Dim pCurveo As Polyline
        Dim pCenterPT As Point3d
        Dim RadP1 As Object
        Dim RadP2 As Object
        Dim RadP3 As Object

        Dim intPts As Autodesk.AutoCAD.Geometry.Point3dCollection
        Dim PtIntersect As Autodesk.AutoCAD.Geometry.Point3d
        Dim mp As Point3d

        Dim distS As Double
        Dim DistanceList() As Double
        Dim howmanyVolumes As Integer
        Dim er As Object
        Dim t As Object
        Dim totalarea As Double
        Dim t1 As Object
        Dim ObjName As String
        Dim ssPickPts() As Double
        Dim arcArea As Double
        Dim EscapeKey As Boolean
        Dim str1 As Object

        Dim XB As Double
        Dim YB As Double
        Dim staz As Double
        Dim strNum As String
        Dim ScanCADFileTbl As New ADODB.Recordset
        Dim CountCommas3 As Integer
        Dim PCData As Object
        Dim touch As Long
        Dim ob(,) As Object
        Dim EQID As Long
        Dim ind As Integer
        Dim k As Integer
        Dim k1 As Integer
        Dim k2 As Integer
        Dim s1 As Object
        Dim intoStation As Double
        Dim EndStation As Double
        Dim EndSstation As Double
        ind = 0 : PropID = 0
        Dim i3 As Integer
        Dim i2 As Integer
        Dim i1 As Integer
        Dim stax As Double
        Dim staxx As Double
        Dim int2Pts As Autodesk.AutoCAD.Geometry.Point3dCollection
        Dim int1Pts As Autodesk.AutoCAD.Geometry.Point3dCollection
        Try
            ' GetAcadDocument throws when no drawing is open, so the scan stops here before any
            ' temporary object exists that would need cleanup.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument
        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbInformation, "Information")
            Exit Function
        End Try
        Cursor.Current = Cursors.WaitCursor

        ' alCur is a temporary copy of the alignment in model space. Bulges are applied by vertex
        ' index along the second dimension of alignPTs, so arcs in the alignment stay arcs. Every
        ' exit path after this line deletes it.
        plinepts = bsd_util.ConvertAll(alignPTs)
        alCur = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
        For i3 = 0 To UBound(alignPTs, 2)
            If alignBulg(i3) <> 0 Then
                alCur.SetBulge(i3, alignBulg(i3))
            End If
        Next i3
        alCur.Layer = "0"
        alCur.Update()

        ThisDrawing.Application.ZoomExtents()
        ' Clears earlier crossings for AlignID, so the XINGS rows grouped later come only from
        ' this scan.
        jhg = DeleteXINGS()

        Dim ss As Autodesk.AutoCAD.Interop.AcadSelectionSet
        ss = CreateSelectionSet("SS3")

        Dim FieldString As String

        ' Single quotes in the drawing path are doubled so that the path stays a valid SQL string
        ' literal. Rows with a Null ProjID are included alongside those of the current project.
        FieldString = "select [Handle], [RefTable_ID], [Entity_ID] from [Event_Crossing] where [CADFile] = '" & ThisDrawing.FullName.Replace("'", "''") & "' and [RefTable] = 'Property' and ([ProjID] = " & ProjectID & " or [ProjID] is Null)"

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        If OnlyNewProperties Then
            ' Only crossings whose parcel has no PropLocation row for this alignment are selected.
            ' This query has no ProjID filter.
            FieldString = "SELECT Event_Crossing.Handle, Event_Crossing.RefTable_ID, Event_Crossing.Entity_ID FROM Event_Crossing WHERE (((Event_Crossing.CADFile)='" & ThisDrawing.FullName.Replace("'", "''") & "') AND ((Event_Crossing.RefTable)='property') AND Event_Crossing.RefTable_ID NOT IN (SELECT PropLocation.PARCEL_ID FROM PropLocation WHERE PropLocation.AID = " & AlignID & " AND PropLocation.PARCEL_ID Is Not Null));"
        Else
            ' A full rescan removes every PropLocation row for the alignment first. If no
            ' crossings are found afterwards, the table is left empty for that alignment.
            globalDbs.Execute("delete from [PropLocation] Where [aid] = " & AlignID)
        End If
        ' Cursor type 1 (keyset) and lock type 3 (optimistic) give a real RecordCount for the test
        ' below and allow updates.
        ScanCADFileTbl.Open(FieldString, globalDbs, 1, 3)

        If ScanCADFileTbl.RecordCount = 0 And OnlyNewProperties = True Then
            ScanCADFileTbl.Close()
            ThisDrawing.SelectionSets.Item("SS3").Delete()
            alCur.Delete()
            Cursor.Current = Cursors.Default
            MsgBox("There is no Property crossings to be appended!", vbInformation, "Scan Ownership")
            Exit Function
        End If

        While Not ScanCADFileTbl.EOF()
            ' ReDim Preserve can only grow the last dimension, so each row adds a column holding
            ' the handle, parcel id and entity id.
            ReDim Preserve ob(2, i)
            ob(0, i) = ScanCADFileTbl.Fields(0).Value 'entity handle
            ob(1, i) = ScanCADFileTbl.Fields(1).Value 'Parcel_id
            ob(2, i) = CType(ScanCADFileTbl.Fields(2).Value, Long) 'entity id
            i += 1
            ScanCADFileTbl.MoveNext()
        End While
        ScanCADFileTbl.Close()
        ' With no rows this becomes -1 and the entity loop is skipped.
        howmanyVolumes = i - 1
        For i = 0 To howmanyVolumes
            Try
                ' A handle that no longer resolves in the drawing skips the entity entirely,
                ' including CalcAllENTDEF.
                dde = ThisDrawing.HandleToObject(ob(0, i))
            Catch ex As System.Runtime.InteropServices.COMException
                Continue For
            End Try

            Dim goodent As Integer = 1
            k2 = 0
            k = 0
            k1 = 0
            With dde
                Try
                    ' Lines, arcs, splines, polylines and MPolygons are checked both as COM types
                    ' and by ObjectName. Only these are intersected. Other entities fall through
                    ' with goodent still 1.
                    If (TypeOf dde Is AcadArc Or TypeOf dde Is AcadPolyline Or TypeOf dde Is AcadSpline Or TypeOf dde Is AcadLine Or TypeOf dde Is Polyline2d) Then
                        goodent = 0
                    ElseIf StrComp(.ObjectName, "AcDbLine", vbTextCompare) = 0 Or StrComp(.ObjectName, "AcDb2dPolyline", vbTextCompare) = 0 Or StrComp(.ObjectName, "AcDbMpolygon", vbTextCompare) = 0 Then
                        goodent = 0
                    ElseIf StrComp(.ObjectName, "AcDbPolyline", vbTextCompare) = 0 Then
                        goodent = 0
                    ElseIf StrComp(.ObjectName, "AcDbArc", vbTextCompare) = 0 Then
                        goodent = 0
                    ElseIf StrComp(.ObjectName, "AcDbSpline", vbTextCompare) = 0 Then
                        goodent = 0
                    End If
                Catch ex As System.Runtime.InteropServices.COMException
                    Continue For
                End Try

                If goodent = 0 Then
                    Dim allptsintersect As Double
                    intPts = New Autodesk.AutoCAD.Geometry.Point3dCollection()
                    ' pCurveo is assigned nowhere else in the shown code, and it is used below as
                    ' the curve that distances are measured along.
                    findIntersectPoints(dde, alCur, pCurveo, intPts)
                    If intPts.Count > 0 Then

                        For Each PtIntersect In intPts

                            XB = PtIntersect.X
                            YB = PtIntersect.Y
                            staz = PtIntersect.Z
                            k2 = k2 + 2
                            k = k + 3
                            k1 = k1 + 1
                            mp = pCurveo.GetClosestPointTo(PtIntersect, False)
                            Dim mpip As Double
                            ' Distance along pCurveo is scaled by UnitSF and offset by
                            ' AlignBegSta. For example, a crossing 250 units along the curve with
                            ' UnitSF 1 and AlignBegSta 1000 gives station 1250.
                            mpip = pCurveo.GetDistAtPoint(mp)
                            Dim distwner As Double
                            distwner = pCurveo.GetDistAtPoint(mp) * UnitSF
                            distwner = distwner + AlignBegSta
                            ' ptSlopeSta is read after this call as the slope station for
                            ' distwner, and it is scaled by UnitSF in the same way.
                            Call calc_SStaFromHSta(distwner, ptSlopeSta)
                            Dim finalSstation As Double
                            finalSstation = ptSlopeSta * UnitSF
                            ' Each intersection point becomes one XINGS row tagged "PROP", so a
                            ' parcel line that crosses twice gives two rows for that parcel.
                            ' PropID counts the rows written.
                            jhg = WriteXINGS(AlignID, ob(1, i), distwner, finalSstation, "PROP")
                            PropID = PropID + 1
                        Next PtIntersect

                    End If
                End If
            End With

            dde = Nothing
            ' Runs for every entity that resolved and passed the type check, whether or not it
            ' crossed the alignment.
            CalcAllENTDEF(False, (ob(2, i)))
        Next i

        Try
            ThisDrawing.SelectionSets.Item("SS3").Delete()
            ' ss and alCur are set to Nothing after deletion so the outer Catch does not try to
            ' delete them a second time.
            ss = Nothing
            alCur.Delete()
            alCur = Nothing

            If PropID > 0 Then
                If globalDbs.State = 0 Then
                    globalDbs.Open(DwgDB)
                End If


                ' Each distinct XID is used as a parcel id when rows are written to PropLocation.
                globalRst.Open("select Distinct [XID] from [XINGS] where aid = " & AlignID & " order by [XID]", globalDbs, 1, 3)
                While Not globalRst.EOF
                    ReDim Preserve XINGS(ind)
                    XINGS(ind) = globalRst.Fields(0).Value
                    ind = ind + 1
                    globalRst.MoveNext()
                End While
                globalRst.Close()
                ' The TOP 1 query opens an updatable recordset that is used only for AddNew, not
                ' for reading.
                s1 = "select  top 1 * from [PropLocation]"
                r.Open(s1, globalDbs, 1, 3)

                Try
                    For k = 0 To ind - 1
                        intoStation = 0
                        globalRst.Open("select * from [XINGS] where aid = " & AlignID & " and [XID] =" & XINGS(k) & " AND AID = " & AlignID & " order by [Station]", globalDbs, 1, 3)
                        ' With more than two crossings, consecutive rows in station order are
                        ' paired as separate spans. With one or two crossings, the first and last
                        ' rows form a single span.
                        If globalRst.RecordCount > 2 Then
                            globalRst.MoveFirst()
                            While Not globalRst.EOF
                                ' A row that rounds to within 2 of the previous end station stops
                                ' the pairing, except at station 0. For example, with stations
                                ' 100, 300, 450 and 600 the spans are 100–300 and 450–600. With
                                ' 100, 300, 300.4 and 500, pairing stops after 100–300. A first
                                ' station such as 1, which rounds to within 2 of the starting
                                ' value 0, ends the loop before any span is written.
                                If Abs(CInt(intoStation) - CInt(globalRst.Fields("Station").Value)) < 2 And Not globalRst.Fields("Station").Value = 0 Then
                                    Exit While
                                Else
                                    finalStation = globalRst.Fields("Station").Value
                                    finalSlopeStation = globalRst.Fields("SStation").Value
                                    intoStation = finalStation
                                End If

                                globalRst.MoveNext()

                                If globalRst.EOF Or globalRst.BOF Then
                                    ' A start row with no following row becomes a zero-length
                                    ' span.
                                    EndStation = finalStation
                                    EndSstation = finalSlopeStation
                                Else
                                    ' Runs at most once: the next record becomes the end station
                                    ' unless it rounds to within 2 of the start, in which case
                                    ' the span has zero length.
                                    Do While Not globalRst.EOF
                                        If Abs(CInt(intoStation) - CInt(globalRst.Fields("Station").Value)) < 2 Then
                                            EndStation = finalStation
                                            EndSstation = finalSlopeStation
                                            Exit Do
                                        Else
                                            EndStation = globalRst.Fields("Station").Value
                                            EndSstation = globalRst.Fields("SStation").Value
                                            intoStation = EndStation
                                            Exit Do
                                        End If
                                    Loop
                                End If
                                With r
                                    .AddNew()
                                    .Fields("Parcel_ID").Value = XINGS(k)
                                    .Fields("aid").Value = AlignID
                                    .Fields("station1").Value = finalStation
                                    If Not UseSlope Then
                                        .Fields("eqstation1").Value = finalStation
                                    Else
                                        .Fields("eqstation1").Value = finalSlopeStation
                                    End If
                                    .Fields("slopestation1").Value = finalSlopeStation
                                    .Fields("station2").Value = EndStation
                                    If Not UseSlope Then
                                        .Fields("eqstation2").Value = EndStation
                                    Else
                                        .Fields("eqstation2").Value = EndSstation
                                    End If
                                    .Fields("slopestation2").Value = EndSstation
                                    ' A rod is 16.5 feet, so a span from 100 to 300 gives 200 /
                                    ' 16.5 ≈ 12.12.
                                    .Fields("Roddage").Value = Math.Abs(EndStation - finalStation) / 16.5
                                    .Fields("SlopeRoddage").Value = Math.Abs(EndSstation - finalSlopeStation) / 16.5
                                    .Update()
                                End With
                                ' Moves past the row used as the end, including a near-duplicate
                                ' that produced a zero-length span, so the next pass starts a new
                                ' pair.
                                If Not globalRst.EOF And Not globalRst.BOF Then
                                    globalRst.MoveNext()
                                End If
                            End While
                        Else
                            ' With a single crossing, MoveLast stays on the same row, so the start
                            ' and end are equal and both rod lengths are 0.
                            globalRst.MoveFirst()
                            finalStation = globalRst.Fields("Station").Value
                            finalSlopeStation = globalRst.Fields("SStation").Value
                            globalRst.MoveLast()
                            EndStation = globalRst.Fields("Station").Value
                            EndSstation = globalRst.Fields("SStation").Value
                            With r
                                .AddNew()
                                .Fields("Parcel_ID").Value = XINGS(k)
                                .Fields("aid").Value = AlignID
                                .Fields("station1").Value = finalStation
                                If Not UseSlope Then
                                    .Fields("eqstation1").Value = finalStation
                                Else
                                    .Fields("eqstation1").Value = finalSlopeStation
                                End If
                                .Fields("slopestation1").Value = finalSlopeStation
                                .Fields("station2").Value = EndStation
                                If Not UseSlope Then
                                    .Fields("eqstation2").Value = EndStation
                                Else
                                    .Fields("eqstation2").Value = EndSstation
                                End If
                                .Fields("slopestation2").Value = EndSstation
                                .Fields("Roddage").Value = Math.Abs(EndStation - finalStation) / 16.5
                                .Fields("SlopeRoddage").Value = Math.Abs(EndSstation - finalSlopeStation) / 16.5
                                .Update()
                            End With
                        End If
                        globalRst.Close()
                    Next

                Catch ex As System.Exception
                    ' Closes the shared recordset before rethrowing, so the outer Catch can clean
                    ' up the drawing objects and report the error.
                    If globalRst.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        globalRst.Close()
                    End If
                    Throw
                End Try
                r.Close()
                r = Nothing
            End If
            Cursor.Current = Cursors.Default
            If Not [auto] Then
                ' ind counts the distinct parcels found in XINGS, not the individual crossings.
                MsgBox("Scan successful! " & ind & " Property crossings imported!", vbInformation, "Scan Ownership")
            End If

        Catch ex As System.Exception

            ' Removes the temporary alignment and the SS3 selection set when an error occurs
            ' before the normal cleanup has run.
            If Not IsNothing(alCur) Then
                alCur.Delete()
            End If
            If Not IsNothing(ss) Then
                ThisDrawing.SelectionSets.Item("SS3").Delete()
            End If
            MsgBox("Scan error! " & ind & " Property crossings imported!", vbCritical, "Scan Ownership")
        End Try
    End Function

    ''' <summary>
    ''' Access uses "delete *" and SQL Server uses plain "delete", so the statement is chosen by
    ''' ConnectionType. Always returns True.
    ''' </summary>
    Public Function DeleteXINGS() As Boolean
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            globalDbs.Execute("delete  from [XINGS] Where aid = " & AlignID)
        Else
            globalDbs.Execute("delete * from [XINGS] Where aid = " & AlignID)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 after the delete runs and 0 if any step raises an error. For SQL Server the "*" is
    ''' replaced by a space, which leaves valid DELETE FROM syntax.
    ''' </summary>
    Public Function DeleteEquation(ByRef EQid As Integer) As Integer
        On Error GoTo L0
        Dim strSQL As String = "delete * from [Equation] WHERE [EQID] = " & EQid
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            strSQL = strSQL.Replace("*", " ")
        End If
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        globalDbs.Execute(strSQL)
        DeleteEquation = 1
        Exit Function
L0:
        On Error Resume Next
        DeleteEquation = 0
    End Function


End Class
