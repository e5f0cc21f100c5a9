' Lists the distinct saved names from the Defaults table in a grid and lets the user save the
' current user's settings under a name, delete a named set, or restore one. Each handler opens the
' shared globalDbs connection if it is closed, works through ADODB recordsets, and closes the
' connection again. Every handler that changes the table ends by calling ShowAllRecords, which
' rebinds the grid and resets the buttons. The grid's selected row fills tbName, and the save,
' delete and restore handlers all read the name from there.
Imports DevExpress.XtraGrid.Views.Base


Public Class BSD_Defaults
    Private Sub BSD_Defaults_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetFormTransparentcy(Me)
        Call ShowAllRecords()
    End Sub
    ''' <summary>
    ''' Copies the recordset into a DataTable by hand, binds it to the grid, then enables Delete and
    ''' Restore only when a row ends up selected.
    ''' </summary>
    Private Sub ShowAllRecords()
        Dim dtGrid As New DataTable
        Dim ds As New ADODB.Recordset

        'Load the Names list from the Defaults Table
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            ' The handlers close globalDbs when they finish, so each call normally reopens it here
            ' with DwgDB.
            globalDbs.Open(DwgDB)
        End If
        'Returns Recordset With Results

        ds.Open("select DISTINCT [NAME] from [Defaults] order by [NAME]", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        'Set up the columns in the datatable
        Dim idxc As Integer
        ' The columns mirror the recordset fields, which gives a single NAME column; the
        ' GetRowCellDisplayText "NAME" lookups depend on this.
        For idxc = 0 To ds.Fields.Count - 1
            dtGrid.Columns.Add(ds.Fields(idxc).Name)
        Next

        ' BOF and EOF are both true only for an empty recordset, where MoveFirst would raise.
        If Not (ds.BOF And ds.EOF) Then
            ds.MoveFirst()
        End If
        Do While Not ds.EOF
            Dim fld As Object
            Dim colidx As Integer = 0
            Dim drNew As DataRow = dtGrid.NewRow
            For Each fld In ds.Fields
                ' Fields are copied by position, which matches the column order added above.
                drNew(colidx) = fld.value
                colidx = colidx + 1
            Next
            dtGrid.Rows.Add(drNew)
            ds.MoveNext()
        Loop
        GridControlName.DataSource = dtGrid

        ds.Close()

        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
        'Check to see if any rows are selected
        If GridViewName.SelectedRowsCount < 1 Then
            MsgBox("Nothing Selected!", vbCritical, "Alignment Database")
            cmdDelete.Enabled = False
            cmdRestore.Enabled = False

        Else
            ' Only the first selected row is used when more than one is selected.
            Dim sr As Integer = GridViewName.GetSelectedRows()(0)
            tbName.Text = GridViewName.GetRowCellDisplayText(sr, "NAME")
            cmdDelete.Enabled = True
            cmdRestore.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Repeats the selection check at the end of ShowAllRecords, so tbName and the button state
    ''' follow the grid's focused row.
    ''' </summary>
    Private Sub GridViewName_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles GridViewName.FocusedRowChanged
        If GridViewName.SelectedRowsCount < 1 Then

            'Called by the FocussedRowChanged Event to tell if any records in the Grid are selected
            cmdDelete.Enabled = False
            cmdRestore.Enabled = False

        Else
            Dim sr As Integer = GridViewName.GetSelectedRows()(0)
            tbName.Text = GridViewName.GetRowCellDisplayText(sr, "NAME")
            cmdDelete.Enabled = True
            cmdRestore.Enabled = True
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = DialogResult.OK

        Me.Close()

    End Sub

    ''' <summary>
    ''' Collects the current user's categories, builds an OR filter over them, then passes each row
    ''' that has a SETTING to US.SaveSettings under the uppercased name.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        'Save Settings to Defaults Table
        If tbName.Text = "" Then
            'Make Sure no Settings are equal to an empty string.
            MsgBox("Error:  No Name Specified!", vbCritical, "The Alignment Database")
            Exit Sub
        End If

        'Build SQL Statement and Write Records
        Dim sql As String
        Dim Recs As New ADODB.Recordset
        Dim JEPH As New ADODB.Recordset
        Dim delim As String
        Dim IDXC As Integer


        ' The WHERE clause is left open so the category terms and the user filter can be appended.
        ' For example, categories A, AlignDBDefaults and B give "where (Defaults.[CATEGORY] = 'A'
        ' OR Defaults.[CATEGORY] = 'B') AND (Defaults.[USER] = '<user>') order by
        ' Defaults.[NAME]".
        sql = "select Defaults.[NAME], Defaults.[CATEGORY], Defaults.[SETTING], Defaults.[VALUE] from Defaults where ("
        delim = ""

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        'Only Pull Records from Db associated with this user
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            ' On SQL Server the category list is also limited to the current ProjectID. Single
            ' quotes in the user name are doubled to keep the literal intact.
            JEPH.Open("SELECT DISTINCT Defaults.CATEGORY FROM Defaults Where Defaults.[USER] = '" & Replace(Environment.UserName, "'", "''") & "' AND Defaults.Projid= " & ProjectID, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else
            JEPH.Open("SELECT DISTINCT Defaults.CATEGORY FROM Defaults Where Defaults.[USER] = '" & Replace(Environment.UserName, "'", "''") & "'", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If


        ' MoveFirst raises when the user has no categories, which ends the save with a message.
        Try
            JEPH.MoveFirst()
        Catch ex As Exception
            JEPH.Close()
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
            MsgBox("Error:  No settings found for the current user!", vbCritical, "The Alignment Database")
            Exit Sub
        End Try
        JEPH.MoveFirst()
        IDXC = 1

        Do While Not JEPH.EOF
            ' AlignDBDefaults rows are left out of the filter.
            If JEPH.Fields("CATEGORY").Value.ToString = "AlignDBDefaults" Then
                'default records will be handled a different way
                'later

                JEPH.MoveNext()
                IDXC += 1
            Else
                sql = sql & delim & "Defaults.[CATEGORY] = '" & Replace(JEPH.Fields("CATEGORY").Value.ToString, "'", "''") & "'"
                JEPH.MoveNext()
                ' delim stays empty until the first term is added, so no leading OR is produced.
                delim = " OR "
                IDXC += 1
            End If
        Loop

        ' An empty delim means every category was AlignDBDefaults, which would leave an empty "()"
        ' in the WHERE clause.
        If delim = "" Then
            JEPH.Close()
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
            MsgBox("Error:  No settings found for the current user!", vbCritical, "The Alignment Database")
            Exit Sub
        End If

        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            ' The user and project filters must match the ones used for the category query, or
            ' rows from other users could be copied.
            sql = sql & ") AND (Defaults.[USER] = '" & Replace(Environment.UserName, "'", "''") & "' AND Defaults.Projid= " & ProjectID & ") order by Defaults.[NAME]"
        Else
            sql = sql & ") AND (Defaults.[USER] = '" & Replace(Environment.UserName, "'", "''") & "') order by Defaults.[NAME]"
        End If

        JEPH.Close()

        Recs.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Recs.MoveFirst()
        Do While Not Recs.EOF
            ' Rows with a null SETTING are skipped.
            If Not IsDBNull(Recs.Fields("SETTING").Value) Then
                ' cmdDelete_Click later matches on the uppercased name and [USER] = 'ALIGNDB', the
                ' same values passed here.
                US.SaveSettings("AlignmentDB", Recs.Fields("CATEGORY").Value, Recs.Fields("SETTING").Value, Recs.Fields("VALUE").Value, UCase(tbName.Text), "ALIGNDB", "NA", "NA", "NA", False)
            End If
            Recs.MoveNext()
        Loop
        Recs.Close()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If

        MsgBox("Done!", vbInformation, "The Alignment Database")

        Call ShowAllRecords()
    End Sub

    ''' <summary>
    ''' Deletes every row whose NAME equals the uppercased tbName and whose USER is ALIGNDB, then
    ''' reports the count.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Dim ds As New ADODB.Recordset, delcnt As Integer

        'Delete ALL Settings from Defaults Table that Match the Name Selected
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        ds.Open("select * from [Defaults] where [NAME] = '" & Replace(UCase(tbName.Text), "'", "''") & "' AND [USER] = 'ALIGNDB'", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If ds.RecordCount > 0 Then
            ' The count is taken before the loop so the message shows how many rows were present.
            delcnt = ds.RecordCount
            ds.MoveFirst()
            Do While Not ds.EOF
                ' Delete removes the current row; MoveNext then advances to the next remaining
                ' row.
                ds.Delete()
                ds.MoveNext()
            Loop
            MsgBox(delcnt & " records have been deleted!", vbInformation, "The Alignment Database")
        Else
            MsgBox("Error: The name '" & tbName.Text & "' doesn't exist in the database!" & vbNewLine & "Please select a name again!", vbCritical, "The Alignment Database")
        End If
        ds.Close()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
        Call ShowAllRecords()
    End Sub

    ''' <summary>
    ''' Reads every CATEGORY/SETTING/VALUE row saved under the name and passes each one to
    ''' US.SaveSettings with "NA" in the places where save passed the name and ALIGNDB.
    ''' </summary>
    Private Sub cmdRestore_Click(sender As Object, e As EventArgs) Handles cmdRestore.Click
        Dim ds As New ADODB.Recordset

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)

        End If
        ' With an empty name nothing is restored and the grid is not refreshed.
        If tbName.Text = "" Then
            Exit Sub
        End If
        ' Unlike delete, this query does not filter on USER.
        ds.Open("select [CATEGORY], [SETTING], [VALUE] from [Defaults] where [NAME] = '" & Replace(UCase(tbName.Text), "'", "''") & "'", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If ds.RecordCount > 0 Then
            ds.MoveFirst()

            Do While Not ds.EOF

                ' The fields are read by position, so they follow the column order of the SELECT:
                ' CATEGORY, SETTING, VALUE.
                US.SaveSettings("AlignmentDB", ds.Fields(0).Value, ds.Fields(1).Value, ds.Fields(2).Value, "NA", "NA", "NA", "NA", "NA", False)
                ds.MoveNext()
            Loop
            MsgBox("Settings Restored!", vbInformation, "The Alignment Database")
        Else
            MsgBox("Error: The name '" & tbName.Text & "' doesn't exist in the database!" & vbNewLine & "Please select a name again!", vbCritical, "The Alignment Database")

        End If
        ds.Close()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
        Call ShowAllRecords()
    End Sub
End Class
