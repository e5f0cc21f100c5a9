' Alters an Access database schema through an ADO connection supplied by the caller, building
' ALTER TABLE statements by string concatenation and reporting success as True or False. AddField
' converts an ADO DataTypeEnum to an Access SQL type name through SqlTypeName before adding the
' column, and addConstraint adds a cascading foreign key.
Imports ADODB


Public Class BSD_ado_update

    Public Function AddField(ByVal Conn As Connection, ByVal txtTableName As String, ByVal Txtfieldname As String, ByVal TxtDefault As String, _
                             ByVal FieldDatatype As DataTypeEnum) As Boolean

        ' Any failure, including one in Execute or Close, jumps to L0 and returns False, leaving
        ' the connection open.
        On Error GoTo L0

        Dim m_SQLtxt As String

        m_SQLtxt = "ALTER TABLE " & txtTableName & " ADD COLUMN " & Txtfieldname & " " & SqlTypeName(FieldDatatype)

        ' The default is appended only when it is non-blank and is inserted exactly as written, so
        ' a text default must carry its own quotes.
        If Len(Trim(TxtDefault)) > 0 Then
            m_SQLtxt = m_SQLtxt & " DEFAULT " & TxtDefault
        End If
        Conn.Execute(m_SQLtxt, , -1)
        ' The connection is closed after a successful add, so a caller adding several fields must
        ' reopen it between calls.
        Conn.Close()

        Return True
L0:
        Return False
    End Function

    Private Function SqlTypeName(ByVal FieldDatatype As DataTypeEnum) As String
        Select Case FieldDatatype
            Case DataTypeEnum.adBoolean : Return "BIT"
            Case DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt : Return "BYTE"
            Case DataTypeEnum.adSmallInt : Return "SMALLINT"
            Case DataTypeEnum.adInteger : Return "INTEGER"
            Case DataTypeEnum.adSingle : Return "REAL"
            Case DataTypeEnum.adDouble : Return "FLOAT"
            Case DataTypeEnum.adCurrency : Return "CURRENCY"
            Case DataTypeEnum.adDecimal, DataTypeEnum.adNumeric : Return "DECIMAL"
            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp : Return "DATETIME"
            Case DataTypeEnum.adGUID : Return "UNIQUEIDENTIFIER"
            Case DataTypeEnum.adChar, DataTypeEnum.adWChar, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adBSTR : Return "TEXT"
            Case DataTypeEnum.adLongVarChar, DataTypeEnum.adLongVarWChar : Return "MEMO"
            Case DataTypeEnum.adBinary, DataTypeEnum.adVarBinary : Return "BINARY"
            Case DataTypeEnum.adLongVarBinary : Return "LONGBINARY"
            ' An unmapped type falls back to the enum member name, so adVariant puts the word
            ' adVariant into the SQL.
            Case Else : Return FieldDatatype.ToString
        End Select
    End Function

    Public Function addConstraint(ByVal Conn As Connection, ByVal Constraintname As String, _
                                  ByVal txtTableName1 As String, ByVal txtTablename2 As String, _
                                  ByVal Field1 As String, ByVal Field2 As String) As Boolean

        Try

            Dim SQL_Execute As String

            'ALTER TABLE Invoices ADD CONSTRAINT OrdersForeignKey FOREIGN KEY (OrderID)REFERENCES Orders (ID) ON DELETE CASCADE 

            SQL_Execute = "ALTER TABLE " + txtTableName1 + " ADD CONSTRAINT " + Constraintname + " FOREIGN KEY (" + Field1 + ") REFERENCES " + txtTablename2 + " (" + Field2 + ")  ON DELETE CASCADE "
            ' With ON DELETE CASCADE, deleting a row of txtTablename2 also deletes the
            ' txtTableName1 rows whose Field1 matches that row's Field2.
            Conn.Execute(SQL_Execute, , -1)
            Return True
        Catch ex As Exception
            ' Unlike AddField, this method does not close the connection on either outcome.
            Return False
        End Try


    End Function


End Class
