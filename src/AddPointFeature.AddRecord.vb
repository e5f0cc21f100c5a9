' Adds a feature record to the event table named by strTableName from the station, measure and
' attribute inputs on this form, then records its material description. btnAdd_Click checks the
' required inputs and, unless Overlap is set, looks for active rows at the same station or station
' pair; once the user confirms, it deactivates them by setting Active to 0. Every accepted path
' ends in AddRecordIntoFTTableMatDescMaterial, which writes the new row, rereads it to build a
' description string from the configured attribute columns and their suffixes, and hands that
' string to InsertIntoMatDesc. All steps share the form-level connection globalDbs, opened on
' demand from DwgDB. They also share the form field ftid, which holds a matched old record's ID
' after the check and the new record's ID after the insert.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports ADODB
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Controls

Partial Public Class AddPointFeature
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Validates the form, then adds the new record. If active records already sit at the same
    ''' position and the user declines to replace them, nothing is written.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' Any exception here, including CDbl failing on non-numeric station text, is shown in a
        ' message box titled "Update Active", and no record is added.
        Try

            'enfore requird field
            If strFTType = "FT LINE EVENT" Then
                ' Line events need both ends of the span, while every other type needs only the
                ' single station held in tbBegSta.
                If tbBegSta.Text = "" Or tbEndSta.Text = "" Then
                    MsgBox("'Begin Station' and 'End Station' must have values.", vbApplicationModal, "Required")
                    Exit Sub
                End If
            Else
                If tbBegSta.Text = "" Then
                    MsgBox("Station must have value.", vbApplicationModal, "Required")
                    Exit Sub
                End If
            End If

            ' This runs after the station checks, so a missing station is reported with its own
            ' message first.
            If RequiredFieldIsEmpty() = True Then
                MsgBox("One or more required fields is/are empty.", vbApplicationModal, "Required")
                Exit Sub
            End If

            ' When Overlap is True, the duplicate-station search is skipped and the record is
            ' added beside any existing ones.
            If Overlap = False Then 'not overlap from primary event
                ' A State of 0 means the shared connection is closed. It is reopened from DwgDB
                ' here and again in each method below, because a failed add closes it.
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

                Dim sSql As String = ""
                Dim rsStationCheck As New ADODB.Recordset
                If strFTType = "FT LINE EVENT" Then
                    ' CDbl reads the stations in the current culture, as the new row stores them.
                    ' Invariant formatting keeps a decimal point in the SQL whatever the locale.
                    sSql = "Select FTID, MID From [" & strTableName & "] Where Beg_Sta = " & CDbl(tbBegSta.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " And End_Sta = " & CDbl(tbEndSta.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " And Active <> 0"
                Else
                    ' Point events are matched on Station alone. Only rows with a non-zero Active
                    ' flag count as existing.
                    sSql = "Select FTID, MID From [" & strTableName & "] Where Station = " & CDbl(tbBegSta.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " And Active <> 0"
                End If

                ' The duplicate count decides which branch runs: exactly one match, several
                ' matches, or none.
                rsStationCheck.Open(sSql, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Dim sSqlUpdate As String = ""
                ' Single match: its FTID and MID are copied into form fields before the recordset
                ' is closed. Declining the prompt then leaves those fields changed but the table
                ' untouched.
                If rsStationCheck.RecordCount = 1 Then
                    'get the values for the ID of the line being deactivated
                    ftid = rsStationCheck.Fields("FTID").Value
                    lastFTMID = rsStationCheck.Fields("MID").Value
                    rsStationCheck.Close()
                    ' vbYesNo plus vbInformation gives a Yes/No prompt, and only a No answer stops
                    ' the add.
                    Dim dlgmsg As Integer = MsgBox("Station values aleady exists. Do you want to deactivate the old record and add the new record into " & strTableName & "?", vbYesNo + vbInformation, "Confirm")
                    If dlgmsg = vbNo Then Exit Sub
                    ' The old row is kept but switched off, and its LastModifiedDate is stamped
                    ' with the current time as a general-date string.
                    sSqlUpdate = "UPDATE " & strTableName & " SET Active = 0, LastModifiedDate = '" & FormatDateTime(Now, DateFormat.GeneralDate) & "' WHERE (FTID = " & CStr(ftid) & ")"
                    ' materialExists is set only on this single-match path. It is not set when
                    ' several rows are deactivated.
                    materialExists = True
                    globalDbs.Execute(sSqlUpdate)
                    'insert material description
                    AddRecordIntoFTTableMatDescMaterial()
                ElseIf rsStationCheck.RecordCount > 1 Then
                    'get the values for the ID of the line being deactivated
                    ftid = rsStationCheck.Fields("FTID").Value
                    ' Only the first matching row's FTID and MID are kept in the form fields, even
                    ' though every match is deactivated below.
                    lastFTMID = rsStationCheck.Fields("MID").Value
                    Dim dlgmsg As Integer = MsgBox("Station value exists more that once. Do you want to deactivate the old records and add the new record into " & strTableName & "?", vbYesNo + vbInformation, "Confirm")
                    If dlgmsg = vbNo Then
                        rsStationCheck.Close()
                        Exit Sub
                    End If

                    ' The loop restarts from the first matching row, so each duplicate gets its
                    ' own UPDATE keyed by its FTID.
                    rsStationCheck.MoveFirst()
                    Do Until rsStationCheck.EOF
                        sSqlUpdate = "UPDATE " & strTableName & " SET Active = 0, LastModifiedDate = '" & FormatDateTime(Now, DateFormat.GeneralDate) & "' WHERE (FTID = " & CStr(rsStationCheck.Fields("FTID").Value) & ")"
                        globalDbs.Execute(sSqlUpdate)
                        rsStationCheck.MoveNext()
                    Loop
                    rsStationCheck.Close()
                    AddRecordIntoFTTableMatDescMaterial()
                Else
                    ' No active row shares the station, so the record is added without asking.
                    rsStationCheck.Close()
                    'insert material description
                    AddRecordIntoFTTableMatDescMaterial()
                End If
            Else 'if intersect / overlap then
                'insert material description
                AddRecordIntoFTTableMatDescMaterial()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbApplicationModal, "Update Active")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the new row and builds its material description. The description is the configured
    ''' attribute values, read back in Display order, each followed by its suffix and joined with no
    ''' separator. It then registers that description and a trigger record.
    ''' </summary>
    Sub AddRecordIntoFTTableMatDescMaterial()

        Try
            Dim rsEditFT As New Recordset
            Dim rsAttributeLabels As New Recordset
            Dim lstFields As List(Of String) = New List(Of String)
            Dim attributesSuffixList As List(Of String) = New List(Of String)
            Dim lstValues As List(Of String) = New List(Of String)()
            Dim attributeSuffix As String = ""
            Dim sField As String = ""

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            'use the FT tables attributes in the correct order
            Dim strSQLAttributes As String = "SELECT [Attribute], [Suffix] FROM [Attribute] WHERE (([Attribute].[Display] > 0) AND ([Attribute].[Code] ='" & strTableName & "')) ORDER BY [Attribute].[Display]"
            rsAttributeLabels.Open(strSQLAttributes, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' If no attributes are configured, the description falls back to the Code column,
            ' which is set to strTableName below. The description then becomes the table name,
            ' minus a leading "FT_" if it has one.
            If rsAttributeLabels.RecordCount = 0 Then
                lstFields.Add("[Code]")
                attributesSuffixList.Add("")
            Else
                rsAttributeLabels.MoveFirst()
                Do Until rsAttributeLabels.EOF
                    sField = "[" & rsAttributeLabels.Fields("Attribute").Value & "]"
                    ' A single quote inside a column name is doubled before the name is placed in
                    ' the SELECT list.
                    If sField.Contains("'") Then
                        sField = sField.Replace("'", "''")
                    End If
                    lstFields.Add(sField)

                    ' A null suffix becomes an empty string, so lstFields and attributesSuffixList
                    ' stay the same length and index i lines up in both.
                    If Not IsDBNull(rsAttributeLabels.Fields("Suffix").Value) Then
                        attributeSuffix = CStr(rsAttributeLabels.Fields("Suffix").Value)
                        If attributeSuffix.Contains("'") Then
                            attributeSuffix = attributeSuffix.Replace("'", "''")
                        End If
                    Else
                        attributeSuffix = ""
                    End If
                    attributesSuffixList.Add(attributeSuffix)

                    rsAttributeLabels.MoveNext()
                Loop
            End If
            rsAttributeLabels.Close()

            Dim strFields As String = Join(lstFields.ToArray(), ", ")
            lstValues.Clear()

            ' The TOP 1 query is opened only to get an updatable recordset shaped like the table,
            ' so that AddNew can append a row.
            rsEditFT.Open("Select TOP 1 * From [" & strTableName & "]", globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            rsEditFT.AddNew()
            rsEditFT.Fields("AID").Value = alignID
            rsEditFT.Fields("FileName").Value = "Manual Entry"
            rsEditFT.Fields("Code").Value = strTableName
            rsEditFT.Fields("User").Value = Environment.UserName
            rsEditFT.Fields("LastModifiedDate").Value = FormatDateTime(Now, DateFormat.GeneralDate)
            ' Source 4 marks the row as added through this form rather than loaded from a file,
            ' whose name is replaced here by "Manual Entry".
            rsEditFT.Fields("Source").Value = 4 'attribute layer 4 = added in skyline
            If strFTType = "FT LINE EVENT" Then
                ' Station and measure text is assigned as typed. A value the column cannot take
                ' raises an error that reaches the Catch below before anything is saved.
                rsEditFT.Fields("Beg_Sta").Value = tbBegSta.Text
                rsEditFT.Fields("End_Sta").Value = tbEndSta.Text
                rsEditFT.Fields("Beg_Mea").Value = tbBegMea.Text
                rsEditFT.Fields("End_Mea").Value = tbEndMea.Text
            Else
                rsEditFT.Fields("Station").Value = tbBegSta.Text
                rsEditFT.Fields("Measure").Value = tbBegMea.Text
            End If

            ' Position i in AttributesList maps to the control pair
            ' tbAttribute{i}/cboAttribute{i}, and a non-empty text box wins over the combo box. If
            ' both are empty, the field is left unset. Only positions 0 to 19 have controls, so
            ' any further attributes are not filled.
            For i As Integer = 0 To AttributesList.Count - 1
                If i = 0 Then
                    If tbAttribute0.Text <> "" Then
                        rsEditFT.Fields(AttributesList(0)).Value = tbAttribute0.Text
                    ElseIf cboAttribute0.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(0)).Value = cboAttribute0.SelectedItem
                    End If
                End If
                If i = 1 Then
                    If tbAttribute1.Text <> "" Then
                        rsEditFT.Fields(AttributesList(1)).Value = tbAttribute1.Text
                    ElseIf cboAttribute1.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(1)).Value = cboAttribute1.SelectedItem
                    End If
                End If
                If i = 2 Then
                    If tbAttribute2.Text <> "" Then
                        rsEditFT.Fields(AttributesList(2)).Value = tbAttribute2.Text
                    ElseIf cboAttribute2.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(2)).Value = cboAttribute2.SelectedItem
                    End If
                End If
                If i = 3 Then
                    If tbAttribute3.Text <> "" Then
                        rsEditFT.Fields(AttributesList(3)).Value = tbAttribute3.Text
                    ElseIf cboAttribute3.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(3)).Value = cboAttribute3.SelectedItem
                    End If
                End If
                If i = 4 Then
                    If tbAttribute4.Text <> "" Then
                        rsEditFT.Fields(AttributesList(4)).Value = tbAttribute4.Text
                    ElseIf cboAttribute4.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(4)).Value = cboAttribute4.SelectedItem
                    End If
                End If
                If i = 5 Then
                    If tbAttribute5.Text <> "" Then
                        rsEditFT.Fields(AttributesList(5)).Value = tbAttribute5.Text
                    ElseIf cboAttribute5.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(5)).Value = cboAttribute5.SelectedItem
                    End If
                End If
                If i = 6 Then
                    If tbAttribute6.Text <> "" Then
                        rsEditFT.Fields(AttributesList(6)).Value = tbAttribute6.Text
                    ElseIf cboAttribute6.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(6)).Value = cboAttribute6.SelectedItem
                    End If
                End If
                If i = 7 Then
                    If tbAttribute7.Text <> "" Then
                        rsEditFT.Fields(AttributesList(7)).Value = tbAttribute7.Text
                    ElseIf cboAttribute7.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(7)).Value = cboAttribute7.SelectedItem
                    End If
                End If
                If i = 8 Then
                    If tbAttribute8.Text <> "" Then
                        rsEditFT.Fields(AttributesList(8)).Value = tbAttribute8.Text
                    ElseIf cboAttribute8.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(8)).Value = cboAttribute8.SelectedItem
                    End If
                End If
                If i = 9 Then
                    If tbAttribute9.Text <> "" Then
                        rsEditFT.Fields(AttributesList(9)).Value = tbAttribute9.Text
                    ElseIf cboAttribute9.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(9)).Value = cboAttribute9.SelectedItem
                    End If
                End If
                If i = 10 Then
                    If tbAttribute10.Text <> "" Then
                        rsEditFT.Fields(AttributesList(10)).Value = tbAttribute10.Text
                    ElseIf cboAttribute10.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(10)).Value = cboAttribute10.SelectedItem
                    End If
                End If
                If i = 11 Then
                    If tbAttribute11.Text <> "" Then
                        rsEditFT.Fields(AttributesList(11)).Value = tbAttribute11.Text
                    ElseIf cboAttribute11.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(11)).Value = cboAttribute11.SelectedItem
                    End If
                End If
                If i = 12 Then
                    If tbAttribute12.Text <> "" Then
                        rsEditFT.Fields(AttributesList(12)).Value = tbAttribute12.Text
                    ElseIf cboAttribute12.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(12)).Value = cboAttribute12.SelectedItem
                    End If
                End If
                If i = 13 Then
                    If tbAttribute13.Text <> "" Then
                        rsEditFT.Fields(AttributesList(13)).Value = tbAttribute13.Text
                    ElseIf cboAttribute13.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(13)).Value = cboAttribute13.SelectedItem
                    End If
                End If
                If i = 14 Then
                    If tbAttribute14.Text <> "" Then
                        rsEditFT.Fields(AttributesList(14)).Value = tbAttribute14.Text
                    ElseIf cboAttribute14.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(14)).Value = cboAttribute14.SelectedItem
                    End If
                End If
                If i = 15 Then
                    If tbAttribute15.Text <> "" Then
                        rsEditFT.Fields(AttributesList(15)).Value = tbAttribute15.Text
                    ElseIf cboAttribute15.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(15)).Value = cboAttribute15.SelectedItem
                    End If
                End If
                If i = 16 Then
                    If tbAttribute16.Text <> "" Then
                        rsEditFT.Fields(AttributesList(16)).Value = tbAttribute16.Text
                    ElseIf cboAttribute16.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(16)).Value = cboAttribute16.SelectedItem
                    End If
                End If
                If i = 17 Then
                    If tbAttribute17.Text <> "" Then
                        rsEditFT.Fields(AttributesList(17)).Value = tbAttribute17.Text
                    ElseIf cboAttribute17.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(17)).Value = cboAttribute17.SelectedItem
                    End If
                End If
                If i = 18 Then
                    If tbAttribute18.Text <> "" Then
                        rsEditFT.Fields(AttributesList(18)).Value = tbAttribute18.Text
                    ElseIf cboAttribute18.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(18)).Value = cboAttribute18.SelectedItem
                    End If
                End If
                If i = 19 Then
                    If tbAttribute19.Text <> "" Then
                        rsEditFT.Fields(AttributesList(19)).Value = tbAttribute19.Text
                    ElseIf cboAttribute19.SelectedItem <> "" Then
                        rsEditFT.Fields(AttributesList(19)).Value = cboAttribute19.SelectedItem
                    End If
                End If
            Next
            ' Update commits the row. From here on, a failure in the description steps leaves the
            ' new record in the table.
            rsEditFT.Update()
            rsEditFT.Close()

            'get the mat desc
            Dim rsGetFT As New Recordset
            Dim matDesc As String = ""
            Dim begSta As Double = 0.0
            Dim endSta As Double = 0.0
            Dim matCategory As String = ""

            ' The SELECT list is the attribute columns followed by the station column(s) and FTID.
            ' With 3 attribute columns on a line event, Beg_Sta is column 3, End_Sta column 4 and
            ' FTID column 5. The row with the largest FTID is taken as the one just added.
            rsGetFT.Open("SELECT TOP 1 " & strFields & ", " & If(strFTType = "FT LINE EVENT", "Beg_Sta, End_Sta", "Station") & ", FTID FROM  [" & strTableName & "] ORDER BY FTID DESC", globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            If rsGetFT.RecordCount > 0 Then
                For i As Integer = 0 To lstFields.Count - 1
                    Dim fldData As String = ""
                    ' A DBNull value gives an empty string from ToString, so it fails this test
                    ' and is handled by the IsDBNull branch.
                    If rsGetFT.Fields(i).Value.ToString.StartsWith("FT_") Then
                        ' A stored value such as "FT_Steel" enters the description as "Steel".
                        fldData = rsGetFT.Fields(i).Value.ToString.Substring(3)
                    Else
                        If (IsDBNull(rsGetFT.Fields(i).Value)) Then
                            fldData = ""
                        Else
                            fldData = CStr(rsGetFT.Fields(i).Value)
                        End If
                    End If
                    Dim suffix As String = Trim(attributesSuffixList(i))
                    ' The suffix is trimmed before it is appended. For example, "FT_6" with suffix
                    ' " in " followed by "PVC" with no suffix joins into "6inPVC".
                    lstValues.Add(fldData & suffix)
                Next
                If strFTType = "FT LINE EVENT" Then
                    begSta = rsGetFT.Fields(lstFields.Count).Value
                    endSta = rsGetFT.Fields(lstFields.Count + 1).Value
                    ftid = rsGetFT.Fields(lstFields.Count + 2).Value
                Else
                    begSta = rsGetFT.Fields(lstFields.Count).Value
                    ' A point event has one station, so it is passed as both the start and the end
                    ' of the material span.
                    endSta = rsGetFT.Fields(lstFields.Count).Value
                    ' ftid now holds the new record's ID, replacing any ID kept from a deactivated
                    ' match.
                    ftid = rsGetFT.Fields(lstFields.Count + 1).Value
                End If
            End If
            rsGetFT.Close()
            matDesc = Join(lstValues.ToArray, "")
            matCategory = strCategory

            ' The description is stored first, then the trigger record is written, and Me.Tag is
            ' set to True only after both calls return.
            InsertIntoMatDesc(matDesc, matCategory, begSta, endSta)
            InsertRecordForTriggerEvent(False)
            MsgBox("Added new record into " & strTableName, vbInformation, "Success")
            Me.Tag = True
        Catch ex As Exception
            ' This ADO message appears when a field name used above, such as a configured
            ' attribute or a station column, does not exist in the table.
            If ex.Message.Contains("Item cannot be found in the collection") Then
                MsgBox("One or more columns is missing from " & strTableName & "" & vbNullString, vbApplicationModal, "Missing Columns")
            Else
                MsgBox(ex.Message, vbApplicationModal, "Add")

            End If
            ' On failure the shared connection is closed. The next caller reopens it through its
            ' State = 0 check.
            If globalDbs.State = ConnectionState.Open Then globalDbs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure matDesc has a row in the MatDesc table, then hands it to GetMatKeyFromMatDesc.
    ''' The Boolean passed is True when the description already existed and False when this call
    ''' inserted it.
    ''' </summary>
    Sub InsertIntoMatDesc(ByVal matDesc As String, ByVal matcategory As String, ByVal begsta As Double, ByVal endsta As Double)
        Dim rsMatDesc As New Recordset
        Dim intReturnValue As Integer
        Dim sSql As String

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' The lookup is an exact match on the whole description, with single quotes doubled
            ' for the SQL literal.
            sSql = "SELECT MatDesc FROM MatDesc WHERE MatDesc = '" & Replace(matDesc, "'", "''") & "'"
            rsMatDesc.Open(sSql, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            ' An existing description is reused, so the MatDesc table keeps one row per distinct
            ' string.
            If rsMatDesc.RecordCount > 0 Then
                'Mat desc already exists so get its mat key
                GetMatKeyFromMatDesc(matDesc, True, begsta, endsta)
                rsMatDesc.Close()
            Else
                rsMatDesc.Close()
                sSql = "INSERT INTO MatDesc (MatDesc, MatCategory) VALUES ('" & Replace(matDesc, "'", "''") & "', '" & Replace(matcategory, "'", "''") & "')"
                Try
                    ' Execute's second argument receives the number of rows affected. The key
                    ' lookup runs only when exactly one row was inserted.
                    globalDbs.Execute(sSql, intReturnValue)
                    If intReturnValue = 1 Then
                        'Insert worked so get its mat key
                        GetMatKeyFromMatDesc(matDesc, False, begsta, endsta)
                    End If
                Catch ex As Exception
                    ' An insert failure is reported here and leaves the connection open. The outer
                    ' handler below closes it for other errors.
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MatDesc Insert")
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MatDesc Insert")
            If globalDbs.State = 1 Then globalDbs.Close()
        End Try
    End Sub


End Class
