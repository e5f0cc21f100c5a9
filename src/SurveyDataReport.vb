' Shows survey point data for the current project in a DevExpress grid, lets the user narrow it by
' table, attribute criterion or station range, and exports the grid to PDF or Excel. On load it
' fills a project label and binds all Import rows for ProjectID. It lists the distinct REFTABLE
' values, after an All Tables entry, in cbSCTable, and fills the fixed criteria list. Picking a
' table rebinds the grid to that table joined to Point through defpoints for alignID, loads its
' stations and attribute names, and resets the filters. The criteria box, the text boxes and the
' To station then each requery the same join with one extra condition. Every query uses the shared
' globalDbs connection, which each method opens if it is closed and the form closes on exit.
Imports System.Data.OleDb
Imports DevExpress.XtraGrid.Views.Base
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports BSELicenseManagement.BSE_License_Manager
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.Diagnostics.Eventing

Public Class SurveyDataReport
    ''' <summary>
    ''' Form to show again when this one closes; it is held as Object, so the Show call in
    ''' FormClosed is late-bound.
    ''' </summary>
    Public MainForm As Object
    ''' <summary>
    ''' Helper that performs the grid exports to PDF and Excel.
    ''' </summary>
    Dim glbU As New glbUtils


    Private Sub SurveyDataReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetFormTransparentcy(Me)

        ' The loaders run in this order and each catches its own errors, so a failure in one
        ' leaves only its own control empty and the rest still run.
        Try
            'load project
            Call loadProject()
            'load import table
            Call loadImportTable()
            ' loading List of SC Tables to grid
            Call loadSCTableList()
            'load attribute criterias
            Call loadAttributeCriterias()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub loadProject()
        Dim RecordSset As ADODB.Recordset, strSQL As String
        RecordSset = New ADODB.Recordset

        Try
            ' Cleared first so the label stays blank if the query fails or finds no row.
            lblProject.Text = ""
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                ' Each method opens the shared connection only when it is closed, so they can run
                ' in any order; FormClosed closes it.
                globalDbs.Open(DwgDB)
            End If
            strSQL = "Select [Description] from [Project] Where [ProjID] = " & ProjectID

            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' A static cursor gives a real record count, and the label is set only when exactly
            ' one project row matches.
            If RecordSset.recordCount = 1 Then
                lblProject.Text = RecordSset.Fields(0).Value.ToString
            End If
            RecordSset.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadImportTable()
        Dim RecordSset As ADODB.Recordset, strSQL As String
        RecordSset = New ADODB.Recordset

        Try
            grdSurveyData.DataSource = Nothing
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            ' REFTABLE is aliased to Table; its values are the table names that loadSCTableList
            ' offers and cbSCTable_EditValueChanged joins against.
            strSQL = "Select [PT] as [Point No], [X], [Y], [Z], [Desc], [FIELD1], [FIELD2], [FIELD3], [FIELD4], [FIELD5], [FIELD6], [FIELD7], [FIELD8], [FIELD9], [FIELD10], [FIELD11], [FIELD12], [FIELD13], [FIELD14], [FIELD15], [FIELD16], [FIELD17], [FIELD18], [FIELD19], [FIELD20], [REFTABLE] as [Table] from [Import] where [ProjID] = " & ProjectID

            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' Load the data from the recordset into the datagrid
            Dim data As New OleDb.OleDbDataAdapter
            Dim MetraDT As New DataTable
            ' OleDbDataAdapter.Fill reads the ADO recordset into the DataTable, and the grid takes
            ' its column captions from the aliased names such as Point No.
            data.Fill(MetraDT, RecordSset)
            grdSurveyData.DataSource = MetraDT
            grdSurveyData.Refresh()
            RecordSset.Close()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub loadSCTableList()
        Dim RecordSset As ADODB.Recordset, strSQL As String
        RecordSset = New ADODB.Recordset

        Try
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            ' Distinct gives one entry per table named by this project's import rows.
            strSQL = "Select Distinct [REFTABLE] as [Table] from [Import] Where [ProjID] = " & ProjectID

            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' With no rows the combo gets no data source, so no table can be picked.
            If RecordSset.recordCount > 0 Then
                ' Load the data from the recordset into the datagrid
                Dim data As New OleDb.OleDbDataAdapter
                Dim MetraDT As New DataTable

                ' The column is created and the All Tables row added before Fill, so Fill appends
                ' the distinct names into the same Table column after it, and All Tables is the
                ' first entry.
                MetraDT.Columns.Add("Table")
                MetraDT.Rows.Add("All Tables")

                data.Fill(MetraDT, RecordSset)
                cbSCTable.Properties.DataSource = MetraDT
                cbSCTable.Properties.DisplayMember = "Table"
                cbSCTable.Properties.ValueMember = "Table"
                cbSCTable.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If
            RecordSset.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fixed list: cbCriteria_EditValueChanged and tbCriteria_EditValueChanged match these exact
    ''' strings, so renaming an entry here needs the same change there.
    ''' </summary>
    Private Sub loadAttributeCriterias()
        Dim MetraDT As New DataTable

        Try
            MetraDT.Columns.Add("Criteria")
            MetraDT.Rows.Add("Is Populated")
            MetraDT.Rows.Add("Is Null")
            MetraDT.Rows.Add("Contains")
            MetraDT.Rows.Add("Contains Exactly")
            MetraDT.Rows.Add("Does not Contain")
            MetraDT.Rows.Add("Is Less Than")
            MetraDT.Rows.Add("Is Greater Than")
            MetraDT.Rows.Add("Is Between")

            cbCriteria.Properties.DataSource = MetraDT
            cbCriteria.Properties.DisplayMember = "Criteria"
            cbCriteria.Properties.ValueMember = "Criteria"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the dialog returns without exporting, and errors from the export are shown rather
    ''' than swallowed.
    ''' </summary>
    Private Sub cmdExportPDFCodes_Click(sender As Object, e As EventArgs) Handles cmdExportPDFCodes.Click
        Try
            sfd.Title = "Save Report to PDF"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            sfd.OverwritePrompt = True ' enables user confirmation to overwrite file if the file already exists in the dirctory
            sfd.AddExtension = True
            ' FilterIndex is one-based, so 2 preselects the PDF filter, and AddExtension appends
            ' its extension when the user types a bare name.
            sfd.FilterIndex = 2
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub

            glbU.ExportGridToPDF(grdViewSurveyData, sfd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Survey Data Report")
        End Try

    End Sub

    Private Sub cmdExportExcelCodes_Click(sender As Object, e As EventArgs) Handles cmdExportExcelCodes.Click
        Try
            sfd.Title = "Save Report to Excel"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            sfd.OverwritePrompt = True ' enables user confirmation to overwrite file if the file already exists in the dirctory
            sfd.AddExtension = True
            ' Preselects the xls filter, so a name typed without an extension is saved as .xls.
            sfd.FilterIndex = 2
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub

            glbU.ExportGridToExcel(grdViewSurveyData, sfd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Survey Data Report")
        End Try
    End Sub


    ''' <summary>
    ''' Rebinds the grid and resets every filter control whenever the table choice changes.
    ''' </summary>
    Private Sub cbSCTable_EditValueChanged(sender As Object, e As EventArgs) Handles cbSCTable.EditValueChanged
        Dim RecordSset As ADODB.Recordset, strSQL As String, hideCol As Boolean = False
        RecordSset = New ADODB.Recordset
        Dim RecordSset2 As ADODB.Recordset, strSQL2 As String, scTable As String, scTabType As String
        RecordSset2 = New ADODB.Recordset

        Try

            scTable = cbSCTable.EditValue.ToString
            ' Drops the first three characters to get the code used in the Attribute lookup:
            ' abcXYZ gives XYZ and All Tables gives Tables. A name shorter than three characters
            ' throws before the grid is touched.
            scTabType = scTable.Substring(3)

            ' Clearing the view's columns before rebinding lets the grid build a column set for
            ' the new table's fields.
            grdViewSurveyData.Columns.Clear()
            grdSurveyData.DataSource = Nothing
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            If cbSCTable.EditValue = "All Tables" Then
                strSQL = "Select [PT] as [Point No], [X], [Y], [Z], [Desc], [FIELD1], [FIELD2], [FIELD3], [FIELD4], [FIELD5], [FIELD6], [FIELD7], [FIELD8], [FIELD9], [FIELD10], [FIELD11], [FIELD12], [FIELD13], [FIELD14], [FIELD15], [FIELD16], [FIELD17], [FIELD18], [FIELD19], [FIELD20], [REFTABLE] as [Table] from [Import] where [ProjID] = " & ProjectID
                hideCol = False
            Else
                ' Joins Point to the chosen table through defpoints, PID first and then PNT to
                ' Point_No. It keeps rows for this project and alignment and puts EQStation first
                ' as Station, sorted ascending.
                strSQL = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " Order by [Point].[EQStation]"
                hideCol = True
            End If
            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            Dim dataSC As New OleDb.OleDbDataAdapter
            Dim SCDT As New DataTable
            dataSC.Fill(SCDT, RecordSset)

            grdSurveyData.DataSource = SCDT
            ' Only a specific table gets its system columns hidden, its stations loaded and the
            ' filters enabled and cleared; All Tables disables and clears the filters.
            If hideCol = True Then
                'hide bsd system columns
                Call hideSCColumns()
                'Load stations for selected SC Table
                LoadSCStations()
                'enable filters
                cbAttribute.Enabled = True
                cbCriteria.Enabled = True
                cbFromStation.Enabled = True
                cbToStation.Enabled = True

                cbAttribute.EditValue = ""
                cbCriteria.EditValue = ""
                tbCriteria2.Text = ""
                cbFromStation.EditValue = ""
                cbToStation.EditValue = ""
            Else
                cbAttribute.EditValue = ""
                cbAttribute.Enabled = False
                cbCriteria.EditValue = ""
                tbCriteria2.Text = ""
                cbCriteria.Enabled = False
                cbFromStation.Enabled = False
                cbToStation.Enabled = False
                cbFromStation.EditValue = ""
                cbToStation.EditValue = ""
            End If

            RecordSset.Close()

            ' Both branches end with the criteria box disabled; cbAttribute_EditValueChanged
            ' enables it again when an attribute value is set.
            cbCriteria.Enabled = False
            'Load Attributes for selected SC Table
            cbAttribute.Properties.DataSource = Nothing
            ' Lists the attribute names whose Code matches the suffix taken from the table name,
            ' limited to Column above 7; doubling quotes keeps a code with an apostrophe valid
            ' SQL.
            strSQL2 = "Select [Attribute] from [Attribute] where [Code] = '" & scTabType.Replace("'", "''") & "' and [Column] > 7"

            RecordSset2.Open(strSQL2, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            Dim data2 As New OleDb.OleDbDataAdapter
            Dim MetraDT2 As New DataTable
            ' These names become the choices in cbAttribute, whose value is later placed in
            ' brackets as a column name in the criteria queries.
            dataSC.Fill(MetraDT2, RecordSset2)
            cbAttribute.Properties.DataSource = MetraDT2
            cbAttribute.Properties.DisplayMember = "Attribute"
            cbAttribute.Properties.ValueMember = "Attribute"
            RecordSset2.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Compares lower-cased field names, so a column is hidden whatever its case in the table; all
    ''' other columns keep their visibility.
    ''' </summary>
    Private Sub hideSCColumns()
        Try
            For Each grdCol As DevExpress.XtraGrid.Columns.GridColumn In grdViewSurveyData.Columns
                Select Case grdCol.FieldName.ToLower
                    Case "point_id"
                        grdCol.Visible = False
                    Case "importid"
                        grdCol.Visible = False
                    Case "point_no"
                        grdCol.Visible = False
                    Case "projid"
                        grdCol.Visible = False
                    Case "lastscandate"
                        grdCol.Visible = False
                    Case "active"
                        grdCol.Visible = False
                    Case "bsd_identifier"
                        grdCol.Visible = False
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called after the grid is rebound for a specific table; it runs the same join as the grid but
    ''' returns only each matching point's station.
    ''' </summary>
    Private Sub LoadSCStations()
        Dim RecordSset As ADODB.Recordset, strSQL As String, SCTable As String
        RecordSset = New ADODB.Recordset
        Try

            cbFromStation.Properties.DataSource = Nothing
            cbToStation.Properties.DataSource = Nothing
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            sctable = cbSCTable.EditValue.ToString
            strSQL = "Select [Point].[EQStation] as [Station] from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & sctable & " ON defpoints.[PNT] = " & sctable & ".[Point_No] Where " & sctable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " Order by [Point].[EQStation]"

            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            Dim data As New OleDb.OleDbDataAdapter
            Dim MetraDT As New DataTable
            data.Fill(MetraDT, RecordSset)
            ' Both combos share one DataTable, so they offer the same stations in the same
            ' EQStation order.
            cbFromStation.Properties.DataSource = MetraDT
            cbToStation.Properties.DataSource = MetraDT
            cbFromStation.Properties.DisplayMember = "Station"
            cbFromStation.Properties.ValueMember = "Station"
            cbToStation.Properties.DisplayMember = "Station"
            cbToStation.Properties.ValueMember = "Station"

            RecordSset.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A DBNull value is ignored; any other value enables the criteria box and sets its value to
    ''' -1, replacing the previous criteria choice.
    ''' </summary>
    Private Sub cbAttribute_EditValueChanged(sender As Object, e As EventArgs) Handles cbAttribute.EditValueChanged
        If Not IsDBNull(cbAttribute.EditValue) Then
            cbCriteria.Enabled = True

            cbCriteria.EditValue = -1

        End If
    End Sub

    ''' <summary>
    ''' Is Populated and Is Null need no typed value, so they query at once; the other criteria only
    ''' set up the text boxes and leave the query to tbCriteria_EditValueChanged.
    ''' </summary>
    Private Sub cbCriteria_EditValueChanged(sender As Object, e As EventArgs) Handles cbCriteria.EditValueChanged
        Dim RecordSset As ADODB.Recordset, strSQL As String, strCriteria As String
        RecordSset = New ADODB.Recordset
        Dim scTable As String

        Try

            scTable = cbSCTable.EditValue.ToString
            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            If cbCriteria.EditValue = "Is Populated" Or cbCriteria.EditValue = "Is Null" Then
                tbCriteria1.Text = ""
                tbCriteria1.Enabled = False
                lblTo.Visible = False
                tbCriteria2.Visible = False

                If cbCriteria.EditValue = "Is Populated" Then
                    ' The attribute name goes in brackets, so a name with spaces still works as a
                    ' column reference; this adds is not null to the shared join.
                    strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] is not null"
                Else
                    strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] is null"
                End If

                RecordSset.Open(strCriteria, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

                Dim data As New OleDb.OleDbDataAdapter
                Dim SCDT As New DataTable
                data.Fill(SCDT, RecordSset)
                grdViewSurveyData.Columns.Clear()
                grdSurveyData.DataSource = Nothing
                grdSurveyData.DataSource = SCDT
                'hide bsd system columns
                Call hideSCColumns()

                RecordSset.Close()

            Else
                tbCriteria1.Enabled = True
                ' Only Is Between shows the second box and the To label; other criteria hide it,
                ' which also stops tbCriteria2_EditValueChanged from requerying.
                If cbCriteria.EditValue = "Is Between" Then
                    lblTo.Visible = True
                    tbCriteria2.Visible = True
                    tbCriteria2.Enabled = True
                Else
                    lblTo.Visible = False
                    tbCriteria2.Visible = False
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This runs on every edit of tbCriteria1, and on edits of tbCriteria2 while the "Is Between"
    ''' range is shown and the first box has a value. The grid is cleared first, so an empty or
    ''' non-numeric value for a numeric criterion shows the CDbl error and leaves the grid empty.
    ''' </summary>
    Private Sub tbCriteria_EditValueChanged(sender As Object, e As EventArgs) Handles tbCriteria1.EditValueChanged
        Dim RecordSset As ADODB.Recordset, strQuery As String, strCriteria As String

        RecordSset = New ADODB.Recordset
        Dim scTable As String

        Try
            ' These two criteria are handled in cbCriteria_EditValueChanged, and a range needs
            ' both bounds; both exits come before the grid is cleared, so it keeps its previous
            ' rows.
            If cbCriteria.EditValue = "Is Populated" Or cbCriteria.EditValue = "Is Null" Then Exit Sub
            If cbCriteria.EditValue = "Is Between" AndAlso tbCriteria2.Text = "" Then Exit Sub
            scTable = cbSCTable.EditValue.ToString
            grdViewSurveyData.Columns.Clear()
            grdSurveyData.DataSource = Nothing

            'Opening connection to alignment project database
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            If cbCriteria.EditValue = "Contains" Then
                ' Wraps the text in % wildcards, so typing ab gives Like '%ab%'; doubling quotes
                ' sends O'Neil as 'O''Neil'.
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] Like '%" & tbCriteria1.Text.ToString.Replace("'", "''") & "%'"

            ElseIf cbCriteria.EditValue = "Contains Exactly" Then
                ' No wildcards are added, so the whole value must match the text; a % or _ typed
                ' by the user still acts as a wildcard.
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] Like '" & tbCriteria1.Text.ToString.Replace("'", "''") & "'"

            ElseIf cbCriteria.EditValue = "Does not Contain" Then
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] NOT Like '%" & tbCriteria1.Text.ToString.Replace("'", "''") & "%'"

            ElseIf cbCriteria.EditValue = "Is Less Than" Then
                ' CDbl throws on empty or non-numeric text; the comparison is <=, so a value equal
                ' to the number is kept.
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] <= " & CDbl(tbCriteria1.Text)

            ElseIf cbCriteria.EditValue = "Is Greater Than" Then
                ' The comparison is >=, so entering 5 also keeps rows whose value is exactly 5.
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and " & scTable & ".[" & cbAttribute.EditValue & "] >= " & CDbl(tbCriteria1.Text)

            ElseIf cbCriteria.EditValue = "Is Between" Then
                ' Both bounds are inclusive, so 10 and 20 keep rows from 10 through 20. The bounds
                ' are not reordered, so a first value above the second returns no rows.
                strCriteria = "Select [Point].[EQStation] as [Station], " & scTable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & scTable & " ON defpoints.[PNT] = " & scTable & ".[Point_No] Where " & scTable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and (" & scTable & ".[" & cbAttribute.EditValue & "] >= " & CDbl(tbCriteria1.Text) & " And " & scTable & ".[" & cbAttribute.EditValue & "] <= " & CDbl(tbCriteria2.Text) & ")"

            End If
            RecordSset.Open(strCriteria, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            Dim data As New OleDb.OleDbDataAdapter
            Dim SCDT As New DataTable
            data.Fill(SCDT, RecordSset)
            grdSurveyData.DataSource = SCDT
            'hide bsd system columns
            Call hideSCColumns()

            RecordSset.Close()

        Catch ex As Exception
            ' Unlike the loaders, this handler shows its errors, and that is how bad numeric input
            ' reaches the user.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the first box's handler only while the range box is shown and the first bound
    ''' is filled, so editing the second bound reruns the Between query.
    ''' </summary>
    Private Sub tbCriteria2_EditValueChanged(sender As Object, e As EventArgs) Handles tbCriteria2.EditValueChanged
        If tbCriteria2.Visible AndAlso tbCriteria1.Text <> "" Then
            tbCriteria_EditValueChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Only a change to the To station runs the range query; changing From alone does not refresh
    ''' the grid. The query has no attribute condition, so it replaces any attribute filter rather
    ''' than adding to it.
    ''' </summary>
    Private Sub cbToStation_EditValueChanged(sender As Object, e As EventArgs) Handles cbToStation.EditValueChanged
        Dim RecordSset As ADODB.Recordset, strSQL As String
        RecordSset = New ADODB.Recordset
        Try
            ' A cleared or non-numeric To value exits without a message.
            If Not IsNumeric(cbToStation.EditValue) Then Exit Sub
            ' -1 is the designer's default for the From station, meaning none has been chosen.
            ' An empty value means the same.
            If Not IsNumeric(cbFromStation.EditValue) OrElse cbFromStation.EditValue < 0 Then
                MsgBox("Please Select From Station first.", MsgBoxStyle.Information, "Survey Data Report")
                Exit Sub
            End If
            ' The range must rise strictly: From 100 with To 100 shows the message and leaves the
            ' grid as it was.
            If CDbl(cbToStation.Text) <= CDbl(cbFromStation.EditValue) Then
                MsgBox("To Station Value need to be larger than From Station Value.", MsgBoxStyle.Information, "Survey Data Report")
                Exit Sub
            End If
            Dim sctable As String = cbSCTable.EditValue.ToString
            ' Both bounds are formatted with the invariant culture, so the SQL gets a point
            ' decimal separator in any locale and 1234.5 stays 1234.5; both bounds are inclusive.
            strSQL = "Select [Point].[EQStation] as [Station], " & sctable & ".* from (Point INNER JOIN defpoints ON Point.PID = defpoints.PID) INNER Join " & sctable & " ON defpoints.[PNT] = " & sctable & ".[Point_No] Where " & sctable & ".[Projid] = " & ProjectID & " and [Point].[AID] = " & alignID & " and ([Point].[EQStation] >= " & CDbl(cbFromStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " and [Point].[EQStation] <= " & CDbl(cbToStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") Order by [Point].[EQStation]"

            RecordSset.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            Dim data As New OleDb.OleDbDataAdapter
            Dim SCDT As New DataTable

            data.Fill(SCDT, RecordSset)

            grdSurveyData.DataSource = SCDT
            'hide bsd system columns
            Call hideSCColumns()

            RecordSset.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SurveyDataReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Reopening this form still works after this, because each loader opens the connection
        ' when it finds it closed.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If

        'If MainForm wasn't nothing then set as visible again
        If Not IsNothing(MainForm) Then
            ' Late-bound call on the Object field that brings back the form held in MainForm.
            MainForm.show()
        End If
    End Sub


End Class
