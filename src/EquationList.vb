Imports ADODB
''' <summary>
''' Holds one station equation of an alignment: the station and milepost on each side, plus the
''' bump, which is the ahead station minus the behind station.
''' </summary>
Public Class EquationList
    Public Aid As Long = 0
    Public StaBehind As Double = 0
    Public StaAhead As Double = 0
    Public MpBehind As Double = 0
    Public MpAhead As Double = 0
    Public EqType As Long = 0
    Public bump As Double = 0
    'get the eqation list of the current alignment

    Public Sub GetEquationList(ByRef eqList As List(Of EquationList), ByRef EndSta As Double)
        ' Loads the active equations of alignID whose behind station is below EndSta, sorted by
        ' behind station. eqList is replaced only when rows come back. Any error jumps to closing
        ' the recordset and connection, which can leave the list partly filled.
        Dim cn As Connection = New Connection
        Dim rs As Recordset = New Recordset
        Dim eachEq As EquationList
        Dim strSQL As String

        On Error GoTo ErrorPart
        If cn.State = ADODB.ObjectStateEnum.adStateClosed Then cn.Open(DwgDB)

        ' Rows with Active NULL, -1 or 1 count as active.
        strSQL = "SELECT Equation.AID, Equation.StaBehind, Equation.StaAhead, Equation.MPBehind, Equation.MPAhead, Equation.EQType, ([staahead]-[stabehind]) AS BUMP FROM Equation WHERE (((Equation.AID)=" & alignID & ")) AND ((Active IS NULL OR Active IN(-1,1)) and staBehind < " & EndSta & ") ORDER by stabehind;"

        rs.Open(strSQL, cn, 1, 3)

        ' The keyset cursor (type 1) makes RecordCount available here.
        If rs.RecordCount > 0 Then
            eqList.Clear()
            While Not rs.EOF
                eachEq = New EquationList
                eachEq.Aid = rs.Fields(0).Value
                eachEq.StaBehind = rs.Fields(1).Value
                eachEq.StaAhead = rs.Fields(2).Value
                eachEq.MpBehind = rs.Fields(3).Value
                eachEq.MpAhead = rs.Fields(4).Value
                eachEq.EqType = rs.Fields(5).Value
                eachEq.bump = rs.Fields(6).Value
                eqList.Add(eachEq)
                rs.MoveNext()
            End While
        End If
ErrorPart:
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        If cn.State = ADODB.ObjectStateEnum.adStateOpen Then cn.Close()


    End Sub
    ''' <summary>
    ''' Returns the bump of the last equation at or before station, which relies on the list being
    ''' sorted by StaBehind. For example, with behind stations 100 and 500, station 300 gives the
    ''' first bump and 600 gives the second. A station before 100, or an empty list, returns 0.
    ''' </summary>
    Public Function GetCurrentBump(ByRef station As Double, ByRef eql As List(Of EquationList)) As Double
        Dim i As Integer
        'returns 0 if it not found

        On Error GoTo ErrorPart
        For i = 0 To eql.Count - 1
            If eql(i).StaBehind = station Or eql(i).StaBehind < station Then
                If i = eql.Count - 1 Then Return eql(i).bump
                If eql(i + 1).StaBehind > station Then Return eql(i).bump
            End If
        Next
ErrorPart:
        Return (0)
    End Function
End Class
