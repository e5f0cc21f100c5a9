' Own JSON export of the imported survey rows (BSD_ManageImportedData's "Export to Json").
Imports System.IO
Imports System.Text

Namespace PMLJson
    Public Class UtilityFunctions

        ''' <summary>
        ''' Writes the project's IMPORT rows (only those of dfile when it is given) to jsonfilename as
        ''' one object: project, alignment, file and the rows, each row an object of its columns.
        ''' </summary>
        Public Sub ExportDataJson(conn As ADODB.Connection, dbPath As String, dfile As String, jsonfilename As String, projID As Long, alignID As Long)
            ' The connection is opened from dbPath only when it is closed; one that is already
            ' open is used as it is, and the method does not close it afterwards.
            If conn.State = ADODB.ObjectStateEnum.adStateClosed Then conn.Open(dbPath)
            ' ADO fills "?" placeholders by position, so the parameters must be appended in the
            ' same order as their placeholders appear: ProjID first, then FileName when it is
            ' added.
            Dim cmd As New ADODB.Command With {.ActiveConnection = conn, .CommandText = "SELECT * FROM [IMPORT] WHERE [ProjID] = ?"}
            cmd.Parameters.Append(cmd.CreateParameter("ProjID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , projID))
            ' With an empty or Nothing dfile the rows of every file in the project are exported;
            ' the FileName key is still written, as null for Nothing and as "" for an empty
            ' string.
            If Not String.IsNullOrEmpty(dfile) Then
                cmd.CommandText &= " AND [FileName] = ?"
                cmd.Parameters.Append(cmd.CreateParameter("FileName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, dfile))
            End If
            cmd.CommandText &= " ORDER BY [IMPORTID]"
            Dim rs As New ADODB.Recordset
            rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Dim sb As New StringBuilder
            sb.Append("{""ProjectID"":").Append(projID).Append(",""AlignmentID"":").Append(alignID)
            sb.Append(",""FileName"":").Append(JsonValue(dfile)).Append(",""Rows"":[")
            Dim first As Boolean = True
            While Not rs.EOF
                ' The first flag puts a comma before every row object except the first, so a
                ' project with no matching rows gives "Rows":[].
                sb.Append(If(first, "", ",")).Append("{")
                For i As Integer = 0 To rs.Fields.Count - 1
                    If i > 0 Then sb.Append(",")
                    sb.Append(JsonValue(rs.Fields(i).Name)).Append(":").Append(JsonValue(rs.Fields(i).Value))
                Next
                sb.Append("}")
                first = False
                rs.MoveNext()
            End While
            rs.Close()
            sb.Append("]}")
            ' UTF8Encoding(False) writes the text without a byte order mark, and WriteAllText
            ' replaces any existing file.
            File.WriteAllText(jsonfilename, sb.ToString(), New UTF8Encoding(False))
        End Sub

        ''' <summary>
        ''' Strings, dates and chars are quoted and escaped. Dates use the sortable "s" pattern
        ''' (yyyy-MM-ddTHH:mm:ss). Null and DBNull become null, and Booleans become true or false.
        ''' </summary>
        Private Function JsonValue(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return "null"
            If TypeOf v Is Boolean Then Return If(CBool(v), "true", "false")
            If TypeOf v Is String OrElse TypeOf v Is Date OrElse TypeOf v Is Char Then
                Dim s As String = If(TypeOf v Is Date, CDate(v).ToString("s"), v.ToString())
                Dim sb As New StringBuilder("""")
                For Each c As Char In s
                    Select Case c
                        Case """"c : sb.Append("\""")
                        Case "\"c : sb.Append("\\")
                        Case ControlChars.Cr : sb.Append("\r")
                        Case ControlChars.Lf : sb.Append("\n")
                        Case ControlChars.Tab : sb.Append("\t")
                        Case Else
                            If AscW(c) < 32 Then sb.Append("\u").Append(AscW(c).ToString("x4")) Else sb.Append(c)
                    End Select
                Next
                Return sb.Append("""").ToString()
            End If
            ' Other values are written unquoted in the invariant culture, so 1.5 always comes out
            ' as 1.5, never as 1,5.
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
