Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Controls
Imports ADODB
''' <summary>
''' Shared helpers that fill DevExpress lookups and grids from ADODB recordsets on the shared
''' connection globalDbs. Each opens that connection if it is closed and closes it before returning,
''' so callers cannot count on it staying open.
''' </summary>
Public Class BSD_DevX_Automation

    ''' <summary>
    ''' The lookup's columns follow the query's fields in order. Field 0 becomes the hidden value
    ''' member and field 1 the display text, so the query must return at least two columns with the
    ''' key first.
    ''' </summary>
    Public Shared Function PopColGridLU(ByVal Sql As String, ByVal BindSource As BindingSource, ByVal DataSt As DataSet, ByVal TableName As String, ByVal NullText As String) As RepositoryItemLookUpEdit
        Try
            Dim Röw As DataRow
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            Dim rs As ADODB.Recordset = New ADODB.Recordset
            ' The Replace is case-sensitive, so only the exact text "ucase" becomes UPPER.
            If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then Sql = Sql.Replace("ucase", "UPPER")
            rs.Open(Sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Try
                ' This clears every table in the DataSet, not just TableName.
                DataSt.Clear()
            Catch ex As Exception
                'do not wnat to error out do to the table does NOT exist
            End Try

            Dim myPropertitesLU As RepositoryItemLookUpEdit = New RepositoryItemLookUpEdit
            'colombi properstits
            myPropertitesLU.Columns.Clear()
            Dim colColumns As LookUpColumnInfoCollection = myPropertitesLU.Columns
            For i As Short = 0 To rs.Fields.Count - 1
                colColumns.Add(New LookUpColumnInfo(rs.Fields.Item(i).Name, 0))
            Next
            colColumns(0).Visible = False

            ' The placeholder row below goes into Tables(0), which is the filled table only when
            ' TableName is the set's first table.
            MyDa.Fill(DataSt, rs, TableName)
            Röw = DataSt.Tables(0).NewRow
            ' Appends a choice with key 0 and the caller's NullText. For example, a query
            ' returning ids 1 to 3 gives four entries, with 0 meaning none.
            Röw(0) = 0 : Röw(1) = NullText
            DataSt.Tables(0).Rows.Add(Röw)

            ' BindSource is passed ByVal, so the caller sees this new binding only through the
            ' returned item's DataSource.
            BindSource = New BindingSource(DataSt, TableName)
            myPropertitesLU.DataSource = BindSource

            myPropertitesLU.DisplayMember = rs.Fields.Item(1).Name
            myPropertitesLU.ValueMember = rs.Fields.Item(0).Name

            myPropertitesLU.NullValuePrompt = "<NOT USED>"
            myPropertitesLU.NullValuePromptShowForEmptyValue = True
            myPropertitesLU.NullText = "<NOT USED>"

            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

            Return myPropertitesLU

        Catch ex As Exception
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Existing columns of GridV are cleared first. With PopulateColumns True they are rebuilt from
    ''' the new table's fields, and the table is returned to the caller.
    ''' </summary>
    Public Shared Function LoadGrid(ByVal SQl As String, ByVal Grid As GridControl, ByVal GridV As GridView, Optional ByVal PopulateColumns As Boolean = False) As DataTable

        Dim RecSet As New Recordset
        GridV.Columns.Clear()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        Try
            ' Cursor type 1 and lock type 3 are adOpenKeyset and adLockOptimistic, the settings
            ' the other methods name explicitly.
            RecSet.Open(SQl, globalDbs, 1, 3)
        Catch ex As Exception
            ' A failing query shows a message box and then rethrows, so callers get both.
            MsgBox(ex.Message)
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
            Throw
        End Try

        Dim RecordSetAdapter = New System.Data.OleDb.OleDbDataAdapter
        Dim dt As New DataTable

        ' The rows are copied into dt, so the recordset and connection can be closed while the
        ' grid keeps its data.
        RecordSetAdapter.Fill(dt, RecSet)
        If RecSet.State = ADODB.ObjectStateEnum.adStateOpen Then RecSet.Close()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

        Try
            Grid.DataSource = dt
        Catch ex As Exception

        End Try

        If PopulateColumns = True Then GridV.PopulateColumns()
        Try
        Catch ex As Exception

        End Try


        Return dt
    End Function

    ''' <summary>
    ''' The lookup is bound by the named display and value fields. Only TableName is cleared, and
    ''' the Finally closes the connection on every outcome.
    ''' </summary>
    Public Shared Sub PopLU(ByVal Sql As String, ByVal BindSource As BindingSource, ByVal DataSt As DataSet, ByVal TableName As String, ByVal LU As LookUpEdit, ByVal DisplayFieldName As String, ByVal ValueFieldName As String, Optional AddNotUsed As Boolean = True, Optional ByVal HideEditValueCol As Boolean = True, Optional ByVal NotUsedText As String = "<NOT USED>")

        Dim MyDa = New System.Data.OleDb.OleDbDataAdapter

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        Try
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        rs.Open(Sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try
            ' This throws on the first call, when TableName does not exist yet. The error is
            ' ignored and Fill then creates the table.
            DataSt.Tables(TableName).Clear()
        Catch ex As Exception
            'do not wnat to error out do to the table does NOT exist
        End Try

        LU.Properties.Columns.Clear()

        MyDa.Fill(DataSt, rs, TableName)
        ' The placeholder depends on field type. Date fields get 1/1/1900 as a short-date string;
        ' otherwise the value is 0 and the display is NotUsedText. FilterByDate treats that date
        ' as "no filter".
        If AddNotUsed = True Then
            Dim Röw As DataRow
            Röw = DataSt.Tables(TableName).NewRow
            If rs.Fields(ValueFieldName).Type = ADODB.DataTypeEnum.adDate Then
                Röw(ValueFieldName) = FormatDateTime(CDate("1/1/1900"), vbShortDate)
            Else
                Röw(ValueFieldName) = 0
            End If
            If rs.Fields(DisplayFieldName).Type = ADODB.DataTypeEnum.adDate Then
                Röw(DisplayFieldName) = FormatDateTime(CDate("1/1/1900"), vbShortDate)
            Else
                Röw(DisplayFieldName) = NotUsedText
            End If

            DataSt.Tables(TableName).Rows.Add(Röw)
        End If

        BindSource = New BindingSource(DataSt, TableName)

        LU.Properties.DataSource = BindSource

        LU.Properties.DisplayMember = DisplayFieldName
        LU.Properties.ValueMember = ValueFieldName
        If HideEditValueCol = True Then
            ' PopulateColumns creates one column per field, so the value column can be found by
            ' name and hidden.
            LU.Properties.PopulateColumns()
            LU.Properties.Columns.Item(ValueFieldName).Visible = False
        End If
        If AddNotUsed = True Then
            LU.Properties.NullValuePrompt = NotUsedText
            LU.Properties.NullValuePromptShowForEmptyValue = True
            LU.Properties.NullText = NotUsedText
        End If
        rs.Close()

        Finally
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Matches the column by field name, ignoring case, and "&lt;Show All&gt;" clears its filter.
    ''' The condition is built unquoted: "Type" with "3" gives Type = 3, so text values need quotes
    ''' from the caller.
    ''' </summary>
    Public Shared Sub Filter(ByVal Fieldname As String, ByVal EditValue As String, ByVal GridView As GridView)

        ' An empty view first gets columns from its data source, so a match is possible.
        If GridView.Columns.Count < 1 Then GridView.PopulateColumns()

        For Each GC As GridColumn In GridView.Columns

            Dim GCFN As String = GC.FieldName.ToString.ToLower

            If GCFN = Fieldname.ToLower Then
                If EditValue = "<Show All>" Or IsDBNull(EditValue) Then
                    GC.FilterInfo = New ColumnFilterInfo
                Else
                    GC.FilterInfo = New DevExpress.XtraGrid.Columns.ColumnFilterInfo(GC, EditValue, Fieldname & " = " & EditValue)
                End If

                Exit For

            End If
        Next
        GridView.ActiveFilterEnabled = True
    End Sub
    ''' <summary>
    ''' This works like Filter, except that 1/1/1900, the placeholder PopLU adds, also clears the
    ''' filter. OrElse keeps "&lt;Show All&gt;" away from CDate, which throws on any other non-date
    ''' text.
    ''' </summary>
    Public Shared Sub FilterByDate(ByVal Fieldname As String, ByVal EditValue As String, ByVal GridView As GridView)

        If GridView.Columns.Count < 1 Then GridView.PopulateColumns()

        For Each GC As GridColumn In GridView.Columns

            Dim GCFN As String = GC.FieldName.ToString.ToLower

            If GCFN = Fieldname.ToLower Then
                If EditValue = "<Show All>" OrElse FormatDateTime(CDate(EditValue), vbShortDate) = FormatDateTime(CDate("1/1/1900"), vbShortDate) Then
                    GC.FilterInfo = New ColumnFilterInfo
                Else
                    GC.FilterInfo = New DevExpress.XtraGrid.Columns.ColumnFilterInfo(GC, EditValue, Fieldname & " = " & EditValue)
                End If

                Exit For

            End If
        Next
        GridView.ActiveFilterEnabled = True
    End Sub
End Class
