' Lets the user pick a parcel from the Property table and read or overwrite its legal description.
' Loading the form fills the parcel lookup, and choosing a parcel reads its current description
' into the memo and enables editing. The add and update buttons both write the memo back with the
' same UPDATE statement against the selected PARCEL_ID. All handlers share the global connection
' globalDbs, reopen it from DwgDB when they find it closed, and report any failure in a message
' box instead of raising it.
Imports DevExpress.XtraEditors

Public Class frmAddLegalDescription
    Public MainForm As Object
    ''' <summary>
    ''' Fills the parcel lookup from Property. Any error is reported to the user and leaves the list empty.
    ''' </summary>
    Private Sub frmAddLegalDescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'define local variables
        Dim sSQL As String
        Dim RS As New ADODB.Recordset
        Dim DS As New DataSet
        Dim DA As New OleDb.OleDbDataAdapter
        Dim BS As New BindingSource

        Try
            cboProperties.Properties.DataSource = Nothing

            'check if connection is open
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            sSQL = "select [PARCEL_ID],[ParcelNo] from Property"
            ' A keyset cursor makes RecordCount return the real row count. A forward-only cursor
            ' would report -1, and the list would then never be filled.
            RS.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If RS.RecordCount > 0 Then
                DS = New DataSet
                ' The adapter copies the ADO recordset rows into a DataTable named property, which
                ' the BindingSource then exposes to the lookup.
                DA.Fill(DS, RS, "property")
                BS = New BindingSource(DS, "property")

                cboProperties.Properties.DataSource = BS
                cboProperties.Properties.AutoSearchColumnIndex = 0
                cboProperties.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
                cboProperties.Properties.BestFitRowCount = 5
                cboProperties.Properties.DisplayMember = "ParcelNo"
                cboProperties.Properties.DropDownRows = 15
                cboProperties.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoFilter
                ' Because ValueMember is PARCEL_ID, EditValue on the lookup is the parcel id, and
                ' the other handlers pass it straight into their queries.
                cboProperties.Properties.ValueMember = "PARCEL_ID"

                cboProperties.Properties.ForceInitialize()
            Else
                ' With no parcels there is nothing to attach a description to, so both write
                ' buttons are turned off.
                cmdAddLegalDesc.Enabled = False
                cmdUpdateLegalDesc.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unable to load the parcel list: " & ex.Message, MsgBoxStyle.Exclamation, "Add Legal Description")
        End Try
    End Sub
    Private Sub cmdAddLegalDesc_Click(sender As Object, e As EventArgs) Handles cmdAddLegalDesc.Click
        'define local variables
        Dim CNT As Integer
        Dim sSQL As String
        Try
            'check if connection is open
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            If MemoLegalDesc.Text <> "" AndAlso IsNothing(MemoLegalDesc.Text) = False Then
                ' Adding is an UPDATE of the existing Property row and inserts nothing. A parcel
                ' id that matches no row changes zero rows.
                sSQL = "Update [Property] Set LegalDescription = ? Where [PARCEL_ID] = ?"
                Dim cmd As New ADODB.Command
                cmd.ActiveConnection = globalDbs
                cmd.CommandText = sSQL
                ' Parameters are positional, so they must be appended in the order of the question
                ' marks: description first, then parcel id.
                cmd.Parameters.Append(cmd.CreateParameter("LegalDescription", ADODB.DataTypeEnum.adLongVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(MemoLegalDesc.Text), MemoLegalDesc.Text))
                cmd.Parameters.Append(cmd.CreateParameter("PARCEL_ID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, cboProperties.EditValue))
                cmd.Execute(CNT)
                ' Execute fills CNT with the number of rows affected. Only a write that changed a
                ' row turns the update button on, and zero rows turns it off.
                If CNT > 0 Then
                    cmdUpdateLegalDesc.Enabled = True
                    MsgBox("Add Legal Description successfully!", MsgBoxStyle.Information, "Add Legal Description")
                Else
                    cmdUpdateLegalDesc.Enabled = False
                End If
            Else
                MsgBox("There is no description. Please add description first.", MsgBoxStyle.Information, "Add Legal Descritiption")
            End If
        Catch ex As Exception
            MsgBox("Unable to add the legal description: " & ex.Message, MsgBoxStyle.Exclamation, "Add Legal Description")
        End Try
    End Sub
    Private Sub cmdUpdateLegalDesc_Click(sender As Object, e As EventArgs) Handles cmdUpdateLegalDesc.Click
        'define local variables
        Dim CNT As Integer
        Dim sSQL As String
        Try
            'check if connection is open
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            If MemoLegalDesc.Text <> "" AndAlso IsNothing(MemoLegalDesc.Text) = False Then
                ' Runs the same statement as the add button. The only difference is that zero
                ' affected rows are ignored silently and no button is disabled.
                sSQL = "Update [Property] set LegalDescription = ? Where [PARCEL_ID] = ?"
                Dim cmd As New ADODB.Command
                cmd.ActiveConnection = globalDbs
                cmd.CommandText = sSQL
                cmd.Parameters.Append(cmd.CreateParameter("LegalDescription", ADODB.DataTypeEnum.adLongVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(MemoLegalDesc.Text), MemoLegalDesc.Text))
                cmd.Parameters.Append(cmd.CreateParameter("PARCEL_ID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, cboProperties.EditValue))
                cmd.Execute(CNT)
                If CNT > 0 Then
                    MsgBox("Update Legal Description successfully!", MsgBoxStyle.Information, "Update Legal Description")
                End If
            Else
                MsgBox("There is no description. Please add description first.", MsgBoxStyle.Information, "Update Legal Descritiption")
            End If
        Catch ex As Exception
            MsgBox("Unable to update the legal description: " & ex.Message, MsgBoxStyle.Exclamation, "Update Legal Description")
        End Try
    End Sub
    Private Sub cboProperties_EditValueChanged(sender As Object, e As EventArgs) Handles cboProperties.EditValueChanged
        'define local variables
        Dim sSQL As String
        Dim RS As New ADODB.Recordset
        ' The memo is cleared before the lookup so the previous parcel's text does not stay on
        ' screen if the query fails or finds no row.
        MemoLegalDesc.Text = ""

        Try
            'check if connection is open
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' A value of -1 or below counts as no parcel selected, which locks the memo and the
            ' add button.
            If cboProperties.EditValue > -1 Then
                MemoLegalDesc.Enabled = True
                cmdAddLegalDesc.Enabled = True

                sSQL = "Select LegalDescription from Property where PARCEL_ID = " & cboProperties.EditValue
                RS.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If RS.RecordCount > 0 Then
                    ' A null LegalDescription comes back as DBNull, whose ToString gives an empty
                    ' string, so the memo shows nothing.
                    MemoLegalDesc.Text = RS.Fields(0).Value.ToString()
                Else
                    MemoLegalDesc.Text = ""
                End If

            Else
                MemoLegalDesc.Enabled = False
                cmdAddLegalDesc.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unable to load the legal description: " & ex.Message, MsgBoxStyle.Exclamation, "Legal Description")
        Finally
            ' Closing in Finally releases the recordset on both the success path and the error
            ' path.
            If RS.State = ADODB.ObjectStateEnum.adStateOpen Then RS.Close()
        End Try
    End Sub
End Class
