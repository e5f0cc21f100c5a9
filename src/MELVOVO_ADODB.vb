' Wraps ADODB connection and recordset handling: building a connection string for a chosen
' database type, opening a connection with a message box on failure, and opening recordsets with
' keyset or forward-only cursors. ValidateAsAlignDB opens its own connection to check that a
' database has an "alignment" table.
Option Explicit On
Imports ADODB

Public Class MELVOVO_ADODB

    Enum DataBaseType
        'Jet db
        Access
        Access2007
        'Sqlserver db
        MsSQL
        Orcale
    End Enum
    Public GlbDb As ADODB.Connection
    Public Sub New()
        GlbDb = New ADODB.Connection
    End Sub

    Public Function OpenAlignDBDatabase(ByVal DatabaseName As String, Optional ByVal Driver As DataBaseType = DataBaseType.Access, Optional ByVal TrustedConnection As Boolean = False) As ADODB.Connection

        OpenAlignDBDatabase = Nothing
        Dim Connstr As String = ""
        Dim ConnObj As ADODB.Connection
        ConnObj = New ADODB.Connection()

        If Driver = DataBaseType.MsSQL Then
            ' The database is opened on the local server, and the Boolean is written as "True" or
            ' "False".
            Connstr = "Server=(local);Database=" & DatabaseName & ";Trusted_Connection=" & TrustedConnection & ";"
        ElseIf Driver = DataBaseType.Access Then
        ElseIf Driver = DataBaseType.Access2007 Then
        ElseIf Driver = DataBaseType.Orcale Then

        End If
        ' globalDbs is passed ByVal, so Opendatabase's new connection replaces only its local
        ' copy. The opened connection reaches the caller through the return value, not through
        ' globalDbs.
        ConnObj = Opendatabase(globalDbs, Connstr)
        OpenAlignDBDatabase = ConnObj
    End Function

    ''' <summary>
    ''' The connection is returned even when opening fails, after a message box, so callers should
    ''' check its State before use.
    ''' </summary>
    Public Function Opendatabase(ByVal Db As ADODB.Connection, ByVal ConStr As String) As ADODB.Connection
        Try
            Db = New ADODB.Connection
            Db.ConnectionString = ConStr
            Db.Open()

            If Db.State = ObjectStateEnum.adStateOpen Then
            Else
                MsgBox("Error Opening Database", MsgBoxStyle.Critical, "Error")
            End If
        Catch ex As Exception
            MsgBox("Unable to connect to database", MsgBoxStyle.ApplicationModal)
        End Try

        Opendatabase = Db

    End Function

    Public Function OpenRecordSet(ByVal dbs As ADODB.Connection, ByVal SQL As String) As ADODB.Recordset
        Dim RecordSet = New ADODB.Recordset
        ' The values 1 and 3 are adOpenKeyset and adLockOptimistic, which give a scrollable,
        ' updatable recordset whose RecordCount is available.
        RecordSet.Open(SQL, dbs, 1, 3)
        OpenRecordSet = RecordSet
    End Function

    Public Function OpenRecordSetFWD(ByVal dbs As ADODB.Connection, ByVal SQL As String) As ADODB.Recordset
        Dim RecordSetFWD = New ADODB.Recordset
        ' The value 0 is adOpenForwardOnly, for a single forward pass, with optimistic locking
        ' (3).
        RecordSetFWD.Open(SQL, dbs, 0, 3)
        OpenRecordSetFWD = RecordSetFWD
    End Function

    Public Function ValidateAsAlignDB(ByVal ConStr As String) As Boolean
        Dim TableCount = 1
        Dim ValidDB = New ADODB.Connection
        ' Open is outside any Try, so a bad connection string raises an error to the caller rather
        ' than returning False.
        If ValidDB.State = ObjectStateEnum.adStateClosed Then ValidDB.Open(ConStr)
        Dim TableList As ADODB.Recordset
        Dim SchemaColletion As Collection
        If ValidDB.State = ADODB.ObjectStateEnum.adStateClosed Then
            Return False
        Else
            TableList = New ADODB.Recordset
            TableList = ValidDB.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
            SchemaColletion = New Collection
            While Not TableList.EOF 'Load a String Collection with all the tables within the choosen DB
                Try
                    ' Names are stored lower-cased as collection keys, so the later lookup ignores
                    ' case. A duplicate key throws and is skipped by the empty Catch, leaving
                    ' TableCount unchanged.
                    SchemaColletion.Add(TableCount, LCase(TableList.Fields("TABLE_NAME").Value.ToString))
                    TableCount += 1
                Catch ex As Exception
                End Try
                TableList.MoveNext()
            End While
            TableList.Close()
            ValidDB.Close()
            Try
                ' Item throws for a missing key, and the Catch turns that into False.
                ValidateAsAlignDB = (SchemaColletion.Item("alignment") IsNot Nothing)
            Catch ex As Exception
                ValidateAsAlignDB = False
            End Try
            'Why so Rediculas?  SchemaColletion.Contains("alignment") isnt reliable
        End If

    End Function
End Class
