' Fills in latitude and longitude on EntDef rows over ADODB, storing what glbU.calc_LL returns for
' each row's X and Y. CalcPropLL covers points of entities whose Event_Crossing row has RefTable
' 'Property' and AID equal to alignID; CalcAllENTDEF covers one entity's rows. Both open a
' connection to DwgDB, walk a recordset, write back, then close the recordset and the connection
' through the Bye0 and Bye labels, and show two message boxes only when an error occurred.
Imports ADODB
Module CalcPropertyLL
    Dim glbU As New glbUtils
    Function CalcPropLL(ByRef ALL)
        Dim SQL As String
        Dim Entcnn As Connection
        Dim rs As Recordset
        Dim rsUPD As Recordset
        ' An empty ALL does nothing; "*" recomputes every matching point; any other value updates
        ' only points whose Latitude is still Null.
        If ALL = "" Then
            Exit Function
        End If
        Entcnn = New Connection
        rs = New Recordset
        rsUPD = New Recordset
        On Error GoTo ErrHandler
        Dim objLL As New Bsd_Point
        ' Until the query is open, any error skips to closing the connection, then to the message.
        On Error GoTo bye
        If Entcnn.State = ADODB.ObjectStateEnum.adStateClosed Then
            Entcnn.Open(DwgDB)
        End If
        SQL = ("SELECT EntDef.X, EntDef.Y, EntDef.Z, Entdef.eid, Event_Crossing.RefTable, Event_Crossing.AID, EntDef.Latitude, EntDef.Longitude FROM (Entity INNER JOIN EntDef ON Entity.Entity_ID = EntDef.Entity_ID) INNER JOIN Event_Crossing ON Entity.Entity_ID = Event_Crossing.Entity_ID WHERE (((Event_Crossing.RefTable)='Property') AND ((Event_Crossing.AID)= " & alignID & " ) AND ((EntDef.Latitude) Is Null));")
        If ALL = "*" Then
            SQL = ("SELECT EntDef.X, EntDef.Y, EntDef.Z, entdef.eid, Event_Crossing.RefTable, Event_Crossing.AID, EntDef.Latitude, EntDef.Longitude FROM (Entity INNER JOIN EntDef ON Entity.Entity_ID = EntDef.Entity_ID) INNER JOIN Event_Crossing ON Entity.Entity_ID = Event_Crossing.Entity_ID WHERE (((Event_Crossing.RefTable)='Property') AND ((Event_Crossing.AID)= " & alignID & " ))")
        End If
        rs.Open(SQL, Entcnn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        ' Once the query is open, errors jump to Bye0 so the recordset is closed before the
        ' connection.
        On Error GoTo Bye0
        Do Until rs.EOF
            objLL = glbU.calc_LL(rs.Fields("x").Value, rs.Fields("y").Value, -1, -1)
            ' Each point is written through its own recordset, keyed by eid and opened and closed
            ' per row, rather than through the joined rs.
            rsUPD.Open("Select * from Entdef where Eid = " & rs.Fields("eid").Value, Entcnn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            rsUPD.Fields("Latitude").Value = objLL.latitude
            rsUPD.Fields("Longitude").Value = objLL.Longitude
            rsUPD.Update()
            rsUPD.Close()
            rs.MoveNext()
        Loop

Bye0:
        rs.Close()
Bye:
        If Entcnn.State = ADODB.ObjectStateEnum.adStateOpen Then
            Entcnn.Close()
        End If
        ' A run without errors leaves here; after an error, execution falls through to the
        ' messages.
        If Err.Number = 0 Then Exit Function
ErrHandler:
        MsgBox("Error updateing Sheet Table!", vbCritical Or vbOKOnly, "Adding LL to Sheet table")
        MsgBox(Err.Description)
    End Function
    Function CalcAllENTDEF(ByRef ReCalc As Boolean, ByVal EntID As Long)
        Dim SQL As String = ""
        Dim Entcnn As Connection
        Dim rs As Recordset
        Entcnn = New Connection
        rs = New Recordset
        Dim Objll As New Bsd_Point
        On Error GoTo ErrHandler
        On Error GoTo bye
        If Entcnn.State = ADODB.ObjectStateEnum.adStateClosed Then
            Entcnn.Open(DwgDB)
        End If
        ' ReCalc True overwrites every EntDef row of the entity; False fills only rows whose
        ' Latitude is Null.
        If ReCalc = True Then
            SQL = "SELECT EntDef.X, EntDef.Y, EntDef.Z, EntDef.Latitude, EntDef.Longitude, EntDef.EID FROM EntDef Where Entity_ID = " & EntID & ";"
        End If
        If ReCalc = False Then
            SQL = "SELECT EntDef.X, EntDef.Y, EntDef.Z, EntDef.Latitude, EntDef.Longitude, EntDef.EID FROM EntDef WHERE ((EntDef.Latitude) Is Null) and (Entity_ID = " & EntID & ");"
        End If

        rs.Open(SQL, Entcnn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        On Error GoTo Bye0
        Do Until rs.EOF
            Objll = glbU.calc_LL(rs.Fields("x").Value, rs.Fields("y").Value, -1, -1)
            ' Here values are written back through rs itself, which selects from EntDef alone.
            rs.Fields("Latitude").Value = Objll.latitude
            rs.Fields("Longitude").Value = Objll.Longitude
            rs.Update()
            rs.MoveNext()
        Loop

Bye0:
        rs.Close()
Bye:
        If Entcnn.State = ADODB.ObjectStateEnum.adStateOpen Then
            Entcnn.Close()
        End If
        If Err.Number = 0 Then Exit Function
ErrHandler:
        MsgBox("Error updateing Sheet Table!", vbCritical Or vbOKOnly, "Adding LL to Sheet table")
        MsgBox(Err.Description)
    End Function
End Module
