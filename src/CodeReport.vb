' Shows codes joined with their attributes in a grid, lets the user narrow the grid to one code
' through a dropdown, and exports the grid to PDF or Excel. On load the grid gets every code, and
' the dropdown gets the code list headed by an "All Codes" entry. Changing the dropdown re-queries
' and rebinds the grid. Every query runs on the shared ADODB connection globalDbs, which each
' routine opens if it is closed and the close handler shuts. Recordsets are copied into a
' DataTable through OleDbDataAdapter.Fill so the controls can bind to them.
Imports ADODB
Imports System.Data.OleDb

Public Class CodeReport
    ''' <summary>
    ''' Late-bound form reference, shown again when this form closes if it has been set.
    ''' </summary>
    Public mainForm
    Private glbU As New glbUtils
    Private Sub EnviornmentalReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TORRAVIO_Form_support.SetFormTransparentcy(Me)
        ' Each loader reports its own errors, so this catch only swallows anything left over and
        ' the form still opens.
        Try
            Call loadCodes()
            Call loadCodesList()
        Catch ex As Exception

        End Try


    End Sub
    Private Sub loadCodes()
        Dim strQuery As String
        Dim rs As New ADODB.Recordset

        Try
            ' Unbinding first means a failed query leaves the grid empty rather than showing the
            ' previous rows.
            grdCodes.DataSource = Nothing

            ' State 0 means the connection is closed, so it is opened on demand and any routine
            ' can run first.
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' The first half gives each non-'Menu' attribute one row with an empty Value. The
            ' second half gives one row per MenuItems entry matching the code and attribute name.
            ' For example, one plain attribute plus a menu attribute with three items yields four
            ' rows. UNION drops identical rows.
            strQuery = "Select [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], '' as [Value], [Attribute].[Display] as [Order] From [Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code] Where [Attribute].[Dictionary] <> 'Menu' " +
                        "ORDER BY [Code].[Code], [Attribute].[Column] " +
                        "UNION " +
                        "SELECT [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], [MenuItems].[Value], [Attribute].[Display] as [Order] " +
                        "FROM ([Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code]) INNER JOIN [MenuItems] ON [Code].[Code] = [MenuItems].[Code] WHERE [Attribute].[Attribute] = [MenuItems].[Attribute] " +
                        "ORDER BY [Code].[Code], [Attribute].[Column]"

            rs.Open(Source:=strQuery, ActiveConnection:=globalDbs, CursorType:=CursorTypeEnum.adOpenKeyset, LockType:=LockTypeEnum.adLockOptimistic, Options:=-1)

            ' Fill DataTable with data from Recordset
            Dim adapter As New OleDb.OleDbDataAdapter()
            Dim table As New DataTable()
            ' This Fill overload takes the ADODB recordset object and copies its rows into the
            ' table, creating columns from the recordset fields.
            adapter.Fill(table, rs)
            grdCodes.DataSource = table

            ' The table holds its own rows after Fill, so the recordset can be closed while the
            ' grid stays bound.
            rs.Close()


        Catch ex As Exception
            MessageBox.Show("Unable to load codes." & vbCrLf & ex.Message)
        End Try
    End Sub
    Private Sub loadCodesList()
        Dim strQuery As String
        Dim rs As New ADODB.Recordset

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            strQuery = "Select [Code] from [Code]"
            rs.Open(Source:=strQuery, ActiveConnection:=globalDbs, CursorType:=CursorTypeEnum.adOpenKeyset, LockType:=LockTypeEnum.adLockOptimistic, Options:=-1)
            ' With a keyset cursor RecordCount gives the real count; when there are no codes the
            ' dropdown is left without a data source.
            If rs.RecordCount > 0 Then
                Dim adapter As New OleDb.OleDbDataAdapter()
                Dim table As New DataTable()
                ' The Code column is created up front so the "All Codes" row can be added before
                ' Fill appends the recordset's Code values into the same column, keeping that
                ' entry first.
                table.Columns.Add("Code")
                table.Rows.Add({"All Codes"})
                ' Fill DataTable with data from Recordset
                adapter.Fill(table, rs)
                ' Display and value members are both Code, so EditValue is the code text itself,
                ' which cbCodes_EditValueChanged compares against "All Codes".
                cbCodes.Properties.DataSource = table
                cbCodes.Properties.DisplayMember = "Code"
                cbCodes.Properties.ValueMember = "Code"
                cbCodes.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If
            rs.Close()
        Catch ex As Exception
            MessageBox.Show("Unable to load the code list." & vbCrLf & ex.Message)

        End Try
    End Sub
    Private Sub cmdExportPDFCodes_Click(sender As Object, e As EventArgs) Handles cmdExportPDFCodes.Click
        Try
            sfd.Title = "Save Report to PDF"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            ' FilterIndex is 1-based, so 2 picks the PDF entry, and AddExtension appends that
            ' extension when the user types none.
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            sfd.FilterIndex = 2
            If sfd.ShowDialog() = DialogResult.OK Then
                glbU.ExportGridToPDF(grdViewCodes, sfd.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to save the report to PDF." & vbCrLf & ex.Message)

        End Try
    End Sub

    Private Sub cmdExportExcelCodes_Click(sender As Object, e As EventArgs) Handles cmdExportExcelCodes.Click
        Try
            sfd.Title = "Save Report to Excel"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            ' Same dialog setup as the PDF export, with FilterIndex 2 selecting the .xls entry.
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            sfd.FilterIndex = 2
            If sfd.ShowDialog() = DialogResult.OK Then
                glbU.ExportGridToExcel(grdViewCodes, sfd.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to save the report to Excel." & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid whenever the dropdown selection changes, using the same query as
    ''' loadCodes, restricted to one code unless "All Codes" is picked.
    ''' </summary>
    Private Sub cbCodes_EditValueChanged(sender As Object, e As EventArgs) Handles cbCodes.EditValueChanged
        Dim strQuery As String
        Dim rs As New ADODB.Recordset

        Try
            grdCodes.DataSource = Nothing

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' The "All Codes" text acts as the marker for no filter, so a real code with that
            ' exact text would also show every code.
            If cbCodes.EditValue = "All Codes" Then
                strQuery = "Select [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], '' as [Value], [Attribute].[Display] as [Order] From [Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code] Where [Attribute].[Dictionary] <> 'Menu' " +
                            "ORDER BY [Code].[Code], [Attribute].[Column] " +
                            "UNION " +
                            "SELECT [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], [MenuItems].[Value], [Attribute].[Display] as [Order] " +
                            "FROM ([Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code]) INNER JOIN [MenuItems] ON [Code].[Code] = [MenuItems].[Code] WHERE [Attribute].[Attribute] = [MenuItems].[Attribute] " +
                            "ORDER BY [Code].[Code], [Attribute].[Column]"
            Else
                ' Doubling single quotes keeps a code such as O'Neil inside the SQL string literal
                ' as O''Neil.
                Dim strCode As String = Convert.ToString(cbCodes.EditValue).Replace("'", "''")
                ' Both halves of the union carry the code filter, so menu rows from other codes
                ' are excluded too.
                strQuery = "Select [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], '' as [Value], [Attribute].[Display] as [Order] From [Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code] Where [Attribute].[Dictionary] <> 'Menu' and [Code].[Code] = '" & strCode &
                            "' ORDER BY [Code].[Code], [Attribute].[Column] " +
                            "UNION " +
                            "SELECT [Code].[Code], [Code].[Description], [Attribute].[Column], [Attribute].[Attribute], [Attribute].[Required], [Attribute].[Dictionary], [MenuItems].[Value], [Attribute].[Display] as [Order] " +
                            "FROM ([Code] INNER JOIN [Attribute] ON [Code].[Code] = [Attribute].[Code]) INNER JOIN [MenuItems] ON [Code].[Code] = [MenuItems].[Code] WHERE [Attribute].[Attribute] = [MenuItems].[Attribute] and [Code].[Code] = '" & strCode & "' " +
                            "ORDER BY [Code].[Code], [Attribute].[Column]"
            End If

            rs.Open(Source:=strQuery, ActiveConnection:=globalDbs, CursorType:=CursorTypeEnum.adOpenKeyset, LockType:=LockTypeEnum.adLockOptimistic, Options:=-1)

            ' Fill DataTable with data from Recordset
            Dim adapter As New OleDb.OleDbDataAdapter()
            Dim table As New DataTable()
            adapter.Fill(table, rs)
            grdCodes.DataSource = table

            rs.Close()


        Catch ex As Exception
            MessageBox.Show("Unable to load the selected code." & vbCrLf & ex.Message)
        End Try
    End Sub


    Private Sub CodeReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' State 1 means open; the shared connection is closed here, and later routines reopen it
        ' because they check for state 0.
        If globalDbs.State = 1 Then globalDbs.Close()

        If Not IsNothing(mainForm) Then
            ' Late-bound call, so it resolves at run time against whatever object mainForm holds.
            mainForm.show
        End If
    End Sub
End Class
