' Repairs reversed station ranges in the Material and PropLocation tables, checks whether a
' drawing file exists, marks a sheet as built and reads a sheet's user-defined tag/value pairs.
' All database work goes through ADODB recordsets opened with keyset cursors and optimistic locks,
' so rows are edited in place and saved one at a time. Every method except ValidateMatStas and
' FindExistDrawing uses the shared globalDbs connection, opening it with DwgDB when its State is 0
' and leaving it open afterwards. Errors are caught locally, so callers see 0 or nothing rather
' than an exception.
Imports ADODB

Partial Public Class glbUtils

#Region "PERFORM DATA INTEGRATIY CHECKS"
    ''' <summary>
    ''' Returns how many Material rows had their beginning and ending stations swapped, or 0 if any
    ''' step fails.
    ''' </summary>
    Public Function ValidateMatStas() As Integer
        On Error GoTo Err_Renamed

        Dim SQLselect As String
        Dim dbsMat As ADODB.Connection
        Dim rstMat As ADODB.Recordset
        Dim begsta As Double
        Dim endsta As Double
        Dim begslopesta As Double
        Dim endslopesta As Double
        Dim begEquationSta As Double
        Dim endEquationSta As Double
        Dim itemCnt As Integer
        Dim RecID As Integer

        dbsMat = New ADODB.Connection
        rstMat = New ADODB.Recordset

        On Error GoTo Err_Renamed

        ' GroupStaType picks which pair decides that a row is reversed: the plain stations when it
        ' is 0, the equation stations otherwise.
        If GroupStaType = 0 Then
            SQLselect = "select [Material].[BegSta], [Material].[EndSta], [Material].[BegSlopeSta], [Material].[EndSlopeSta], [Material].[BegEquationSta], [Material].[EndEquationSta] from [Material] where ([Material].[BegSta] > [Material].[EndSta])"
        Else
            SQLselect = "select [Material].[BegSta], [Material].[EndSta], [Material].[BegSlopeSta], [Material].[EndSlopeSta], [Material].[BegEquationSta], [Material].[EndEquationSta] from [Material] where ([Material].[BegEquationSta] > [Material].[EndEquationSta])"
        End If

        ' This method opens its own connection from DwgDB on each call and closes it before
        ' returning, unlike the methods below that share globalDbs.
        If dbsMat.State = 0 Then dbsMat.Open(DwgDB)
        rstMat.Open(SQLselect, dbsMat, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        itemCnt = 0

        With rstMat
            Do Until .EOF

                ' All six values are copied to locals first because the writes below overwrite the
                ' fields they came from.
                endsta = .Fields("EndSta").Value
                begsta = .Fields("BegSta").Value
                endslopesta = .Fields("EndSlopeSta").Value
                begslopesta = .Fields("BegSlopeSta").Value
                endEquationSta = .Fields("EndEquationSta").Value
                begEquationSta = .Fields("BegEquationSta").Value

                ' Every pair is swapped, not only the pair that failed the filter. For example,
                ' BegSta 120, EndSta 100, BegSlopeSta 105 and EndSlopeSta 115 become 100, 120, 115
                ' and 105.
                .Fields("begsta").Value = endsta
                .Fields("endsta").Value = begsta
                .Fields("begslopesta").Value = endslopesta
                .Fields("endslopesta").Value = begslopesta
                .Fields("BegEquationSta").Value = endEquationSta
                .Fields("EndEQuationSta").Value = begEquationSta
                ' Each row is saved as soon as it is updated, so a later failure returns 0 while
                ' the earlier swaps stay in the table.
                .Update()
                itemCnt = itemCnt + 1

                .MoveNext()
            Loop
        End With

        rstMat.Close()
        If dbsMat.State = 1 Then dbsMat.Close()
        rstMat = Nothing
        dbsMat = Nothing

        Return itemCnt

Err_Renamed:
        ' Resume Next lets the cleanup run even when the recordset or connection never opened.
        On Error Resume Next
        rstMat.Close()
        If dbsMat.State = 1 Then dbsMat.Close()

        Return 0

    End Function

    ''' <summary>
    ''' Does the same swap on PropLocation's Station, SlopeStation and EqStation pairs through the
    ''' shared globalDbs connection, and returns the count of rows changed or 0 on failure.
    ''' </summary>
    Public Function ValidatePropStas() As Integer
        On Error GoTo Err_Renamed

        Dim SQLselect As String
        Dim rstMat As ADODB.Recordset
        Dim begsta As Double
        Dim endsta As Double
        Dim begslopesta As Double
        Dim endslopesta As Double
        Dim begEquationSta As Double
        Dim endEquationSta As Double
        Dim itemCnt As Integer
        Dim RecID As Integer

        rstMat = New ADODB.Recordset

        On Error GoTo Err_Renamed

        If GroupStaType = 0 Then
            SQLselect = "select [Station1], [Station2], [SlopeStation1], [SlopeStation2], [EqStation1], [EqStation2] from [PropLocation] where ([Station1] > [Station2])"
        Else
            ' In this mode the slope-station pair decides which rows are selected.
            SQLselect = "select [Station1], [Station2], [SlopeStation1], [SlopeStation2], [EqStation1], [EqStation2] from [PropLocation] where ([SlopeStation1] > [SlopeStation2])"
        End If

        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        rstMat.Open(SQLselect, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        itemCnt = 0

        With rstMat
            Do Until .EOF

                endsta = .Fields("Station2").Value
                begsta = .Fields("Station1").Value
                endslopesta = .Fields("SlopeStation2").Value
                begslopesta = .Fields("SlopeStation1").Value
                endEquationSta = .Fields("EqStation2").Value
                begEquationSta = .Fields("EqStation1").Value

                .Fields("Station1").Value = endsta
                .Fields("Station2").Value = begsta
                .Fields("SlopeStation1").Value = endslopesta
                .Fields("SlopeStation2").Value = begslopesta
                .Fields("EqStation1").Value = endEquationSta
                .Fields("EqStation2").Value = begEquationSta
                .Update()
                itemCnt = itemCnt + 1

                .MoveNext()
            Loop
        End With

        ' Only the recordset is closed, and globalDbs stays open for later callers.
        rstMat.Close()

        Return itemCnt

Err_Renamed:
        On Error Resume Next
        rstMat.Close()

        Return 0

    End Function

#End Region

    ''' <summary>
    ''' Dir returns the matched file name, or an empty string when nothing matches, and any error
    ''' falls through to return 0.
    ''' </summary>
    Public Function FindExistDrawing(ByVal FName As String) As Long

        'RETURNS 1 IF FILE EXISTS, 0 IF NOT

        Dim DynamicBlkStrg As String
        On Error GoTo Exception_Renamed
        FindExistDrawing = 0
        DynamicBlkStrg = Dir(FName, FileAttribute.Normal)
        ' A returned name must be longer than one character, so "a.dwg" gives 1 and an empty
        ' result gives 0.
        If (Len(DynamicBlkStrg) > 1) Then
            FindExistDrawing = 1
        Else
            GoTo Exit_Renamed
        End If
        Exit Function

Exception_Renamed:
Exit_Renamed:
        Exit Function
    End Function

    ''' <summary>
    ''' Sets Built to 1 on the Sheet row whose SID matches. BLTFile is not used in the query or the
    ''' update.
    ''' </summary>
    Public Sub UpdateBuiltSheetStatus(ByRef SID As Integer, ByRef BLTFile As String)

        On Error GoTo Exception_Renamed

        Dim strSql As String
        Dim rst As ADODB.Recordset
        Dim ExistsBLTFlg
        rst = New ADODB.Recordset
        ExistsBLTFlg = 0

        strSql = "select [Built], [BuiltFile] from [Sheet] " & "WHERE [SID] = " & SID

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        rst.Open(strSql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rst
            ' When no row matches, nothing is written and no error is raised.
            If Not .EOF Then
                .Fields("Built").Value = 1
                .Update()
            End If
        End With

        rst.Close()

        Exit Sub

Exception_Renamed:
    End Sub

    ''' <summary>
    ''' Fills AttLst with the tag and value of each UserDefVal row for the sheet and returns how
    ''' many pairs it stored.
    ''' </summary>
    Public Function readUserAtts(ByRef SID As Integer, ByRef AttLst(,) As String) As Integer

        On Error GoTo Exception_Renamed

        Dim rst As ADODB.Recordset
        Dim SQLStr As String
        Dim atts As Integer
        Dim attstr As String

        readUserAtts = 0
        atts = 0
        ' The array is reset to one empty slot, so a return of 0 still leaves AttLst(1, 0) in
        ' place, and callers should rely on the count rather than the array bounds.
        ReDim AttLst(1, 0)

        SQLStr = "select [Tag], [Value] from [UserDefVal] " & "where [SID] = " & SID

        rst = New ADODB.Recordset

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        rst.Open(SQLStr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rst
            Do Until .EOF
                attstr = .Fields(0).Value
                ' Rows with an empty Value are skipped and not counted.
                If .Fields(1).Value <> "" Then
                    ' Only the last dimension can grow with Preserve, so each column i is one
                    ' pair: AttLst(0, i) holds the tag and AttLst(1, i) holds the value.
                    ReDim Preserve AttLst(1, atts)
                    AttLst(0, atts) = .Fields(0).Value
                    AttLst(1, atts) = .Fields(1).Value
                    atts = atts + 1
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        readUserAtts = atts

        Exit Function

Exception_Renamed:
        ' On failure the array is reset to one empty slot and 0 is returned, so any pairs read
        ' before the error are discarded.
        On Error Resume Next
        rst.Close()
        ReDim AttLst(1, 0)
        Return 0
    End Function

End Class
