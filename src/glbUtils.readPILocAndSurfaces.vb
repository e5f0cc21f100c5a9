' Reads alignment data from the drawing's database through ADODB and returns it in arrays: PI
' points as a field-by-row array, one sheet's begin and end stations, an alignment's surfaces, and
' a surface's station and elevation profile. readPILoc opens and closes its own connection. The
' other three functions share globalDbs and open it from DwgDB when its State is 0.
' readProgenDBProfile appends to the shared ProfStas and ProfElev arrays and widens ProfMnEl and
' ProfMxEl, so callers set those first and pass the running index on to later calls. Most
' functions return 1 on success and 0 on failure.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports SharedProject1
Imports SharedProject1.Skyline_Globals

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports DevExpress.XtraEditors
Imports SharedProject1.Shared
Imports DevExpress.Charts.Model
Imports DevExpress.Drawing
Imports DevExpress.XtraLayout.Converter
Imports DevExpress.XtraRichEdit.Model

Partial Public Class glbUtils

    ''' <summary>
    ''' Fills PITableLst as (field, row): index 0 holds fields 0 to 13 of the query, and index 1
    ''' holds the row. A station pair of "0","0" reads the whole alignment. Returns 1 on success and 0
    ''' on any error.
    ''' </summary>
    Public Function readPILoc(ByRef PITableLst As Object, Optional ByRef fromstation As String = "0", Optional ByRef tostation As String = "0", Optional ByRef ShowDisplayedOnly As Boolean = False) As Short

        Dim rst As New ADODB.Recordset
        Dim Db As New ADODB.Connection
        Dim strsql As String
        Dim Indx As Integer
        Dim Extrasql
        Dim StartPID As String
        Dim StartPIDSQL As String
        Dim rstStartPID As New ADODB.Recordset
        On Error GoTo FuncError
        Indx = 0
        ' When ShowDisplayedOnly is False, Extrasql stays Nothing, which concatenates as empty
        ' text, so no StaDisplay filter is added to either query.
        If ShowDisplayedOnly = True Then
            Extrasql = " And [StaDisplay] = 1 "
        End If
        If fromstation = "0" And tostation = "0" Then
            strsql = "select [Lat], [Long], [X], [Y], [EQStation], [DefAngle], [Bulge], [PID], " & _
                 "[Desc], [Z], [SlopeStation],[Station], [Vdefangle], [Offset] from [Point] Where " & _
                    "[AID] =" & alignID & " and [Type] = 0 " & Extrasql & " order by [PID]"

            StartPIDSQL = "Select count(pid) from point Where (Point.aid = " & alignID & " And Point.Type = 0 " & Extrasql & ")"

        Else
            ' The station bounds are widened by 0.001 so that PIs lying exactly on the requested
            ' stations are kept: a fromstation of "100" becomes Station > 99.999, which includes a
            ' PI at 100.0.
            strsql = "SELECT Point.Lat, Point.Long, Point.X, Point.Y, Point.EQStation, Point.DefAngle, Point.Bulge, point.pid , point.[desc], " & _
                    "point.[Z], point.[SlopeStation], point.[Station], point.[Vdefangle], point.[Offset] FROM Point where " & _
                    "(((Point.aid) = " & alignID & ") And ((Point.Type) = 0) And ((Point.Station) > " & (CDbl(fromstation) - 0.001) & ") And ((Point.Station) < " & (CDbl(tostation) + 0.001) & "))" & Extrasql & " ORDER BY Point.PID"


            ' Counts the PIs before fromstation with the same display filter, so StartPID becomes
            ' the ordinal of the first PI in the range.
            StartPIDSQL = "Select count(pid) from point Where (Point.aid = " & alignID & " And Point.Type = 0 And Point.Station < " & CDbl(fromstation) & Extrasql & ")"
        End If


        If Db.State = 0 Then
            Db.Open(DwgDB)
        End If
        rstStartPID.Open(StartPIDSQL, Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' The count plus one is stored as text and is converted back to a number where it is added
        ' to Indx.
        StartPID = rstStartPID.Fields(0).Value + 1
        rstStartPID.Close()
        rst.Open(strsql, Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' Going to the last record first makes RecordCount complete before it sizes the array. With
        ' no point in the range both moves fail, and the array is sized to no rows.
        On Error Resume Next
        rst.MoveLast()
        rst.MoveFirst()
        On Error GoTo FuncError

        ' The rows come from the query in PID order, and each field index matches its column
        ' position in the select list.
        ReDim PITableLst(13, rst.RecordCount - 1)
        While Not rst.EOF
            PITableLst(0, Indx) = rst.Fields(0).Value
            PITableLst(1, Indx) = rst.Fields(1).Value
            PITableLst(2, Indx) = rst.Fields(2).Value
            PITableLst(3, Indx) = rst.Fields(3).Value
            PITableLst(4, Indx) = rst.Fields(4).Value
            PITableLst(5, Indx) = rst.Fields(5).Value
            PITableLst(6, Indx) = rst.Fields(6).Value
            ' Field 7 receives a running number instead of the stored PID: if three PIs lie before
            ' fromstation, StartPID is 4 and the rows get 4, 5, 6 and so on.
            PITableLst(7, Indx) = StartPID + Indx
            PITableLst(8, Indx) = rst.Fields(8).Value
            PITableLst(9, Indx) = rst.Fields(9).Value
            PITableLst(10, Indx) = rst.Fields(10).Value
            PITableLst(11, Indx) = rst.Fields(11).Value
            PITableLst(12, Indx) = rst.Fields(12).Value
            PITableLst(13, Indx) = rst.Fields(13).Value
            Indx = Indx + 1
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
        ' The connection is closed only if it is open (State 1), because Close on a closed
        ' connection raises an error.
        If Db.State = 1 Then
            Db.Close()
        End If
        Db = Nothing
        Return 1
' Any failure after the first On Error GoTo lands here, so each object is closed only if it is
' still open before 0 is returned.
FuncError:
        If rstStartPID.State = ADODB.ObjectStateEnum.adStateOpen Then rstStartPID.Close()
        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        If Db.State = 1 Then Db.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Returns an untyped two-element string array holding Beg_Sta and End_Sta of the sheet that
    ''' matches the alignment, group and sheet IDs; GroupID is passed through CDbl, so a numeric
    ''' string is accepted.
    ''' </summary>
    Public Function getsheetstations(ByRef Aid As Integer, ByRef GroupID As Object, ByRef SID As Integer)
        Dim sqlstring As String
        Dim StaVals(1) As String
        sqlstring = "select [SID], [SheetNo], [Beg_Sta], [End_Sta] from [sheet] where [AID] = " & Aid & "   and [GroupID] = " & CDbl(GroupID) & "and sid = " & SID & " order by [sheetno]"

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        globalRst.Open(sqlstring, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' If no sheet matches, reading the fields at EOF throws, and the exception reaches the
        ' caller; Finally still closes globalRst and globalDbs in either case.
        Try
            StaVals(0) = globalRst.Fields("beg_sta").Value
            StaVals(1) = globalRst.Fields("End_sta").Value
        Finally
            globalRst.Close()
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
        End Try
        Return StaVals
    End Function

    ''' <summary>
    ''' Fills SurfLst with five fields per surface of the alignment (SID, Layer, Name, GenLine,
    ''' DrawFeatures) and leaves globalDbs open afterwards.
    ''' </summary>
    Public Function readSurfaces(ByRef Aid As Integer, ByRef SurfLst As Object) As Integer
        On Error GoTo FuncError
        Dim SQLString As String
        Dim Rst As New ADODB.Recordset
        Dim Indx As Integer
        SQLString = "select * from [Surface] WHERE [aid] = " & Aid
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        Rst.Open(SQLString, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Indx = 0
        ' On an alignment with no surfaces, MoveFirst fails and control jumps to FuncError, so the
        ' function returns 0 and SurfLst keeps its old contents.
        Rst.MoveFirst()
        ReDim SurfLst(4, Rst.RecordCount - 1)
        While Not Rst.EOF
            SurfLst(0, Indx) = Rst.Fields("SID").Value
            SurfLst(1, Indx) = Rst.Fields("Layer").Value
            SurfLst(2, Indx) = Rst.Fields("Name").Value
            SurfLst(3, Indx) = Rst.Fields("GenLine").Value
            SurfLst(4, Indx) = Rst.Fields("DrawFeatures").Value
            Rst.MoveNext()
            Indx = Indx + 1
        End While
        Rst.Close()
        Return 1
FuncError:
        If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then
            Rst.Close()
        End If
        Return 0
    End Function


    Public Function readProgenDBProfile(ByRef SurfID As Integer, Optional ByRef stSta As Double = 0, Optional ByRef endSta As Double = 0,
                                        Optional ByRef index As Long = 0) As Integer

        Dim rst As New ADODB.Recordset

        Dim alignverscale As String
        Dim sheetscale As Object
        Dim strsql As String
        Dim iRtn As Integer
        Dim VerticalExaggeration As Double
        alignverscale = US.GetSettings("AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
        sheetscale = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")

        If alignverscale > 0 Then
            VerticalExaggeration = CDbl(sheetscale) / alignverscale
        End If
        If VerticalExaggeration <= 0 Then
            VerticalExaggeration = 1
        End If


        ' Both stations at 0 read the whole surface; otherwise the station range is inclusive at
        ' both ends.
        If stSta = 0 And endSta = 0 Then
            strsql = "select * from [SurfDef] WHERE [SID] = " & SurfID & " order by [Station]"
        Else
            strsql = "select * from [SurfDef] WHERE [SID] = " & SurfID & " and ([Station] >= " & stSta & "and [Station] <= " & endSta & ") order by [Station]"
        End If

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        Try
            rst.Open(strsql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' With no rows, the shared arrays are left unchanged and the function still returns 1.
            If rst.RecordCount > 0 Then
                ' ReDim Preserve grows the arrays while keeping the entries 0 to index-1 from
                ' earlier calls: with index 10 and 5 records, the upper bound becomes 14 and slots
                ' 10 to 14 are filled.
                ReDim Preserve ProfStas(index + rst.RecordCount - 1)
                ReDim Preserve ProfElev(index + rst.RecordCount - 1)
                rst.MoveFirst()
                While Not rst.EOF
                    ' DoEvents lets the form process pending messages while long profiles load.
                    System.Windows.Forms.Application.DoEvents()
                    ProfStas(index) = rst.Fields("Station").Value
                    ProfElev(index) = rst.Fields("Elevation").Value

                    ' ProfMnEl and ProfMxEl can only widen here, so they carry the elevation
                    ' extremes across calls until the caller resets them.
                    If rst.Fields("Elevation").Value < ProfMnEl Then
                        ProfMnEl = rst.Fields("Elevation").Value
                    End If
                    If rst.Fields("Elevation").Value > ProfMxEl Then
                        ProfMxEl = rst.Fields("Elevation").Value
                    End If
                    ' index is passed ByRef, so after the loop the caller holds the next free slot
                    ' (15 in the example above) for the next call.
                    index = index + 1
                    rst.MoveNext()
                End While
            End If
            rst.Close()
            iRtn = 1
        Catch ex As System.Exception
            If rst.State = ADODB.ObjectStateEnum.adStateOpen Then
                rst.Close()
            End If
            iRtn = 0
        End Try

        Return iRtn


    End Function

End Class
