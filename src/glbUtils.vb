' Database helpers that read and write a drawing's project database, mostly through ADODB. Lookups
' build SQL text and pass it to GetRecord, which opens the shared globalDbs connection from DwgDB
' when it is closed and returns the first matching row's fields. GetEntity and GetREFID turn that
' row into an id; GetEntity falls back to CreateEntity when no row matches. readAlign fills the
' class-level align* arrays with one alignment's points, sorted by station, for later code to use.
' Update helpers open the connection from a passed path only when globalDbs is closed; on failure
' they close it and rethrow.
Imports System.Data.OleDb
Imports ADODB
Imports BSD_DataTypes

Partial Public Class glbUtils

    Const pi As Double = 3.14159265358979
    Dim aligndir As Boolean = True ' set to true because of how a station is considered greater than another so that incline direction is always in positive direction regardless of chainage of two stations
    Public AllXLay(,) As String
    Public colUBItems As New Collection 'string collection of user block layers and blocks

    ''' <summary>
    ''' Lists the database's tables through an OleDb connection built from DwgDB. On any error the
    ''' message is shown and the function ends without a return, so callers get Nothing.
    ''' </summary>
    Public Function getallSC_tables() As DataTable

        Dim conn As New OleDbConnection
        Dim schema_table As DataTable = Nothing
        Try
            conn.ConnectionString = DwgDB
            conn.Open()
            schema_table = conn.GetSchema("Tables")
            conn.Close()
            Return schema_table
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

    End Function

    '20220113 for imports
    Sub readAlign(ByRef Aid As Integer, Optional ByRef OnlyStaDisp1 As Boolean = False, Optional includeDisplay As Boolean = False)

        On Error GoTo errHand

        Dim q As String
        Dim i As Object

        Dim myRsO_AID As New ADODB.Recordset
        Dim ftrwhere As String = ""

        i = 0

        ' i is 0 here, so each array becomes one element long, which drops any earlier alignment's
        ' values before the resize below.
        ReDim alignPIDs(CInt(i))
        ReDim alignSTAs(CInt(i))
        ReDim alignSSTAs(CInt(i))
        ReDim alignBulg(CInt(i))
        ' alignPTs rows 0 to 2 hold x, y and z; asking for display data adds row 3 for StaDisplay.
        Dim StartInd As Short = 2
        If includeDisplay Then
            StartInd = 3
        End If
        ReDim alignPTs(StartInd, CInt(i))
        ReDim alignSSID(CInt(i))
        ReDim alignLine_No(CInt(i))
        ReDim alignEvent_ID(CInt(i))
        ReDim alignLat(CInt(i))
        Dim FTRS(CInt(i)) As Object
        If OnlyStaDisp1 Then

            ftrwhere = " AND StaDisplay = 1 "
        End If
        ' Sorting by station keeps every array index in station order, so neighbouring indices are
        ' neighbouring points along the alignment.
        q = "select * from [point] WHERE [aid] = " & Aid & " AND [type] = 0 " & ftrwhere & " order by [station]"
        ' Wait For a moment to open Resurvey Database
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        myRsO_AID.Open(q, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If Not myRsO_AID Is Nothing Then
            Dim CntRec As Long
            CntRec = myRsO_AID.RecordCount
            ' Arrays are sized to the record count, so 5 rows give upper bound 4 and indices 0 to
            ' 4, matching the loop counter.
            ReDim Preserve alignPIDs(CntRec - 1)
            ReDim Preserve alignSTAs(CntRec - 1)
            ReDim Preserve alignSSTAs(CntRec - 1)
            ReDim Preserve alignBulg(CntRec - 1)
            ReDim Preserve alignPTs(StartInd, CntRec - 1)
            ReDim Preserve alignSSID(CntRec - 1)
            ReDim Preserve alignLine_No(CntRec - 1)
            ReDim Preserve alignEvent_ID(CntRec - 1)
            ReDim Preserve alignLat(CntRec - 1)
            ReDim Preserve alignLon(CntRec - 1)
        End If
        myRsO_AID.MoveFirst()

        Do While (Not (myRsO_AID.EOF))

            ' Lets the user interface repaint during long loads.
            System.Windows.Forms.Application.DoEvents()

            ' Guard so the counter can't run past the sized arrays if the cursor yields more rows
            ' than RecordCount reported.
            If i > (myRsO_AID.RecordCount) Then Exit Do

            alignPIDs(i) = myRsO_AID.Fields("PID").Value

            alignSTAs(i) = myRsO_AID.Fields("Station").Value
            ' A missing slope station falls back to the plan station, so both arrays always hold a
            ' number.
            If IsDBNull(myRsO_AID.Fields("SlopeStation").Value) Then
                alignSSTAs(i) = myRsO_AID.Fields("Station").Value
            Else
                alignSSTAs(i) = myRsO_AID.Fields("SlopeStation").Value
            End If
            alignBulg(i) = myRsO_AID.Fields("Bulge").Value
            alignPTs(0, i) = myRsO_AID.Fields("x").Value
            alignPTs(1, i) = myRsO_AID.Fields("y").Value
            alignPTs(2, i) = myRsO_AID.Fields("z").Value
            If includeDisplay Then
                alignPTs(3, i) = myRsO_AID.Fields("StaDisplay").Value
            End If
            ' Null optional columns are stored as 0 so the arrays never carry DBNull.
            If IsDBNull(myRsO_AID.Fields("SSID").Value) Then
                alignSSID(i) = 0
            Else
                alignSSID(i) = myRsO_AID.Fields("SSID").Value
            End If
            If IsDBNull(myRsO_AID.Fields("LINE_NO").Value) Then
                alignLine_No(i) = 0
            Else
                alignLine_No(i) = myRsO_AID.Fields("LINE_NO").Value
            End If
            If IsDBNull(myRsO_AID.Fields("Event_ID").Value) Then
                alignEvent_ID(i) = 0
            Else
                alignEvent_ID(i) = myRsO_AID.Fields("Event_ID").Value
            End If
            If IsDBNull(myRsO_AID.Fields("Lat").Value) Then
                alignLat(i) = 0
            Else
                alignLat(i) = myRsO_AID.Fields("Lat").Value
            End If
            If IsDBNull(myRsO_AID.Fields("Long").Value) Then
                alignLon(i) = 0
            Else
                alignLon(i) = myRsO_AID.Fields("Long").Value
            End If
            myRsO_AID.MoveNext()
            i += 1
        Loop

        myRsO_AID.Close()
        myRsO_AID = Nothing

        Exit Sub

errHand:

        If myRsO_AID.State = ADODB.ObjectStateEnum.adStateOpen Then myRsO_AID.Close()

        Exit Sub

    End Sub
    ''' <summary>
    ''' Inserts one row into the Code table using its own connection, so globalDbs is left as it
    ''' was. The code text also fills Description and layer; SymId is 1, subcode 0, and blank and
    ''' scan flags are off.
    ''' </summary>
    Function AddCode(ByRef code As String, ByRef EType As String) As Integer
        Dim cnCode As ADODB.Connection = New ADODB.Connection
        Dim myRs1 As ADODB.Recordset = New ADODB.Recordset  'add to the code table
        On Error GoTo errHand

        ' Wait For a moment to open Resurvey Database
        If cnCode.State = 0 Then
            cnCode.Open(DwgDB)
        End If

        myRs1.Open("Select * from Code", cnCode, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If myRs1.State = 1 Then  'open
            With myRs1
                .AddNew()
                .Fields("SymId").Value = 1
                .Fields("Code").Value = code
                .Fields("Description").Value = code
                .Fields("layer").Value = code
                .Fields("subcode").Value = 0
                .Fields("InclBlank").Value = False
                .Fields("Scan").Value = False
                .Fields("EntityType").Value = EType
                .Update()
            End With
        End If
        myRs1.Close()

        If cnCode.State = 1 Then cnCode.Close()

        Exit Function

' Errors close what was opened here and are passed on to the caller.
errHand:
        Dim errEx As Exception = Err.GetException()
        If myRs1.State = ADODB.ObjectStateEnum.adStateOpen Then myRs1.Close()
        If cnCode.State = ADODB.ObjectStateEnum.adStateOpen Then cnCode.Close()
        Throw errEx

    End Function

    ''' <summary>
    ''' Quotes in the code are doubled before being put into the SQL. Returns True when GetRecord
    ''' finds at least one row.
    ''' </summary>
    Function VerifyCode(ByRef code As String) As Boolean
        Dim Sql As String
        Sql = "Select CODE From CODE Where CODE='" & Replace(code, "'", "''") & "'"

        Dim CodeArr As Array
        CodeArr = GetRecord(Sql)

        If Not IsNothing(CodeArr) Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Writes the same AID to the Project row in two databases. FDBase is used only when globalDbs
    ''' is closed; SDBase is always opened on a fresh connection.
    ''' </summary>
    Sub UpdateProjectAID(ByRef PID As Long, ByRef AID As Long, ByRef FDBase As String, ByRef SDBase As String)
        '20240619 for a completed project
        Dim cn As New ADODB.Connection
        Try

            If globalDbs.State = 0 Then
                globalDbs.Open(FDBase)
            End If

            globalDbs.Execute("Update Project SET AID=" & AID & " WHERE (ProjID=" & PID & ")")

            cn.Open(SDBase)
            cn.Execute("Update Project SET AID=" & AID & " WHERE (ProjID=" & PID & ")")

            cn.Close()
            cn = Nothing
        Catch ex As Exception
            ' Both connections are closed before the error goes back to the caller.
            If globalDbs.State = 1 Then globalDbs.Close()
            If cn.State = ADODB.ObjectStateEnum.adStateOpen Then cn.Close()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' FDBase is used only if globalDbs is closed. On failure the connection is closed and the
    ''' error is rethrown.
    ''' </summary>
    Sub UpdateAlignmentGID(ByRef GID As Long, ByRef AID As Long, ByRef FDBase As String)
        '20240619 update groupid for alignment
        Try

            If globalDbs.State = 0 Then
                globalDbs.Open(FDBase)
            End If

            globalDbs.Execute("Update Alignment SET GroupID=" & GID & " WHERE (AID=" & AID & ")")

        Catch ex As Exception
            If globalDbs.State = 1 Then globalDbs.Close()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Adds an ANNOREF row for the drawing's path and file name and returns its ANNOREFID. It moves
    ''' to the last record after Update and reads the id from there.
    ''' </summary>
    Function CreateRefID(ByRef dbs As ADODB.Connection, ByRef DocName As String,
ByRef DocPath As String) As Integer

        Dim Myrs3 As New Recordset

        ' Wait For a moment to open Resurvey Database
        If dbs.State = 0 Then
            dbs.Open(DwgDB)
        End If

        Myrs3.Open("Select top 1 * from [ANNOREF]", dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim res As Integer
        With Myrs3
            .AddNew()

            .Fields("Path").Value = DocPath
            .Fields("filename").Value = DocName
            .Update()
            .MoveLast()
            res = .Fields("ANNOREFID").Value
            .Close()
        End With

        Myrs3 = Nothing
        Return res

    End Function

    ''' <summary>
    ''' Finds the entity row by drawing handle and reference id, and on SQL Server also by
    ''' ProjectID. If nothing matches, or ConnectionType is neither value, entarr stays Nothing and
    ''' a new entity is created.
    ''' </summary>
    Function GetEntity(ByRef dbs As ADODB.Connection, ByRef pFeature As Autodesk.AutoCAD.Interop.Common.AcadEntity,
    ByRef EntityType As Integer, ByRef IsCrossing As Boolean, ByRef REFID As Integer, ByRef SDate As String) As Integer

        Dim entarr As Array
        Dim Sql As String
        If ConnectionType = ConnectionType.SQLServer Then
            Sql = "Select Entity_ID From Entity Where Entity_Handle='" & pFeature.Handle & "' And REFID=" & REFID &
            " And ProjID=" & ProjectID
            entarr = GetRecord(Sql)
        ElseIf ConnectionType = ConnectionType.MSAccess Then
            Sql = "Select Entity_ID From Entity Where Entity_Handle='" & pFeature.Handle & "' And REFID=" & REFID
            entarr = GetRecord(Sql)
        End If

        ' entarr(0) is Entity_ID, the only selected column.
        If Not IsNothing(entarr) Then Return entarr(0) Else Return CreateEntity(dbs, pFeature, EntityType, IsCrossing, REFID, SDate)
    End Function

    '20210615 for RW
    Function GetREFID(ByRef DocName As String, ByRef DocPath As String) As Integer

        Dim Sql As String

        Sql = "Select ANNOREFID From ANNOREF Where (Path='" & Replace(DocPath, "'", "''") & "') And (FileName='" &
            Replace(DocName, "'", "''") & "')"
        Dim refarr As Array
        refarr = GetRecord(Sql)

        If Not IsNothing(refarr) Then Return refarr(0) Else Return 0

    End Function

    ''' <summary>
    ''' Returns the fields of the first row only, in query column order, as an object array, or
    ''' Nothing when the query returns no rows. globalDbs stays open for later calls.
    ''' </summary>
    Function GetRecord(ByRef Sql As String) As Array

        Dim myrs As New Recordset
        Dim i As Integer
        Dim arr As Object()

        ' Wait For a moment to open Resurvey Database
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        myrs.Open(Sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With myrs
            ' BOF and EOF are both true only for an empty result.
            If Not (.BOF And .EOF) Then

                ReDim arr(.Fields.Count - 1)

                For i = 0 To .Fields.Count - 1
                    arr(i) = .Fields(i).Value
                Next
                GetRecord = arr
                .Close()
            Else
                .Close()
            End If
        End With

    End Function


End Class
