' Reads and writes rows of the Defaults table, which is keyed by Category and Setting, and
' restores attribute mappings from stored LabelData rows. The queries are built as strings with
' each single quote doubled. Most methods go through the clsMain helpers and catch failures
' silently. CheckIfDefaultsExist is the exception: it opens its own OleDb connection from the
' connection string it is given.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text


Class clsDataBaseDefaultsUpdate

    'Query to get default values
    Public Function GetDefaultValue(ByVal sCategory As String, ByVal sSetting As String) As String
        ' Stays empty when no row matches or an AutoCAD exception is caught.
        Dim sDefault$ = ""
        Try
            ' Doubling single quotes keeps values such as O'Neil as one literal, 'O''Neil'.
            Dim sSQL$ = String.Format("Select * from {0}[Defaults] where Category = '{1}' and Setting = '{2}'",
                                      Globals.platSchemaName, Replace(sCategory, "'", "''"), Replace(sSetting, "'", "''"))
            Dim dt As DataTable = clsMain.CreateDatatable(sSQL, False, Nothing)
            If dt.Rows.Count > 0 Then
                ' If several rows match, only the first row's Value is used.
                sDefault = dt.Rows(0).Item("Value").ToString()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return sDefault
    End Function
    'Insert default value in Setting and User related to it, basically insert new default setting
    Public Sub InsertDefault(ByVal sCategory As String, ByVal sSetting As String, ByVal sValue As String, ByVal sName As String, Optional ByVal sUser As String = "", Optional sCType As String = "", Optional IsBoolean As Boolean = False)

        Try
            ' An empty value inserts nothing.
            If sValue <> "" Then
                Dim sSql As New StringBuilder()
                sSql.Append(String.Format("Insert into {0}[Defaults] ([Category], [Setting], [value], [Name], [User], [Ctype], [IsBoolean]) values(",
                                          Globals.platSchemaName))
                sSql.Append(String.Format("'{0}'", Replace(sCategory, "'", "''")))
                sSql.Append(String.Format(", '{0}'", Replace(sSetting, "'", "''")))
                sSql.Append(String.Format(", '{0}'", Replace(sValue, "'", "''")))
                sSql.Append(String.Format(", '{0}'", Replace(sName, "'", "''")))

                ' The User column is filled from the Windows login name.
                sSql.Append(String.Format(", '{0}'", Replace(Environment.UserName, "'", "''")))
                sSql.Append(String.Format(", '{0}'", "TEXT"))
                ' A Boolean formatted this way is written unquoted, as True or False.
                sSql.Append(String.Format(", {0})", IsBoolean))
                clsMain.ExecuteQuery(sSql.ToString, False)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub
    Public Function CheckIfDefaultsExist(ByVal ConnString As String) As Boolean

        Dim dt As New DataTable
        ' The query is scoped to the current ProjID and uses Skyline_Globals.SchemaName instead of
        ' the plat schema name.
        Dim sSQL As String = String.Format("Select * FROM {0}[Defaults] WHERE [NAME] = 'SkylinePlat' and projid = {1}", Skyline_Globals.SchemaName, Globals.ProjID)
        Using cn As New OleDbConnection(ConnString)
            Using da As New OleDbDataAdapter(sSQL, cn)

                cn.Open()
                da.Fill(dt)
                cn.Close()
            End Using
        End Using

        ' Returns True when at least one matching row exists.
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Sub ResetAttributes()
        Try
            Dim dt As DataTable = clsMain.CreateDatatable($"SELECT * FROM {Skyline_Globals.SchemaName}[Defaults] where name = 'SkylinePlat' and Setting = 'LabelData'", False, Nothing)

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    Dim sValue$ = dt.Rows(i).Item("Value")
                    ' Each value has the form Name|TableSource|FieldSource|IsUsed. For example,
                    ' "Owner|Parcels|OwnerName|True" sets those three fields on every attribute
                    ' named Owner. A value with fewer than four parts throws, and the bare Catch
                    ' then skips all the remaining rows.
                    Dim vals() As String = Split(sValue, "|")
                    For Each a In Globals.DwgAttributes.Where(Function(d) d.Name = vals(0))
                        a.TableSource = vals(1) : a.FieldSource = vals(2) : a.IsUsed = CBool(vals(3))
                    Next
                Next
            End If
        Catch
        End Try

    End Sub


End Class
