' Records a material assignment for a station range in the shared ADODB connection and then writes
' the resulting material id into the feature's table. Control runs GetMatKeyFromMatDesc, then
' InsertIntoMaterialTable, then GetLastInsertedMID (after an insert) or UpdateFTTableMID directly
' (after an update), and each step starts the next. Every database method reopens globalDbs from
' DwgDB when it finds it closed, and on error shows a message box and closes it, so the next call
' opens it again. The same form also logs trigger events, checks highlighted required fields and
' fills attribute combo boxes from MenuItems.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports Exception = System.Exception

Partial Public Class AddPointFeature
    Inherits XtraForm


    ''' <summary>
    ''' With Exists the key is looked up by description, with single quotes doubled so a name like
    ''' O'Brien stays one literal; without it the highest MatKey in MatDesc is taken. The key found
    ''' goes straight into InsertIntoMaterialTable.
    ''' </summary>
    Private Sub GetMatKeyFromMatDesc(matdesc As String, Exists As Boolean, begsta As Double, endsta As Double)
        Dim rsData As New ADODB.Recordset
        Dim strSQL As String = ""
        Dim matKey As Integer = 0
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            If Exists Then
                strSQL = "SELECT MatKey FROM MatDesc WHERE MatDesc = '" & Replace(matdesc, "'", "''") & "'"
            Else
                strSQL = "SELECT Top 1 MatKey FROM MatDesc ORDER BY MatKey DESC"
            End If
            rsData.Open(Source:=strSQL, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)

            ' When the query returns no row, reading the field raises an error, the Catch shows
            ' it, and the material insert is skipped.
            matKey = rsData.Fields("MatKey").Value

            rsData.Close()
            InsertIntoMaterialTable(matKey, begsta, endsta)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Retrieve MatKey")
            ' Closing here is harmless for later calls, since each of them reopens the connection
            ' on demand.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    Private Sub InsertIntoMaterialTable(matKey As Integer, begsta As Double, endsta As Double)
        Dim recs As Integer   'total records affected by transaction
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            ' materialExists chooses between adding a new Material row and rewriting the key of an
            ' existing one.
            If Not materialExists Then
                ' InvariantCulture keeps a "." decimal point in the SQL whatever the locale, so
                ' 12.5 is not written as "12,5".
                Dim strSQL As String = "INSERT INTO Material (AID, BegSta, EndSta, MatKey) VALUES (" & alignID & ", " & begsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & endsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & matKey & ")"
                globalDbs.Execute(strSQL, recs)
                ' The new MID is looked up only when exactly one row was inserted, so a failed
                ' insert leaves the feature table untouched.
                If recs = 1 Then
                    GetLastInsertedMID(begsta, endsta)
                End If
            Else
                ' The row to change is found by an exact match on its BegSta and EndSta pair
                ' alone.
                Dim strSQL As String = "UPDATE Material SET [Matkey] = " & matKey & " WHERE (BegSta = " & begsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND EndSta = " & endsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                globalDbs.Execute(strSQL)
                ' The update path passes lastFTMID rather than a freshly read MID, because no new
                ' Material row was created.
                UpdateFTTableMID(begsta, endsta, lastFTMID)
                ' Resetting the flag makes the next call insert again unless materialExists is set
                ' once more beforehand.
                materialExists = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Material Insert")
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    Private Sub GetLastInsertedMID(begsta As Double, endsta As Double)
        Dim rsData As New ADODB.Recordset
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            Dim strSQL As String = ""
            ' The highest MID is taken as the row just inserted, so this depends on MID values
            ' growing with each insert.
            strSQL = "SELECT Top 1 MID FROM Material ORDER BY MID DESC"
            rsData.Open(Source:=strSQL, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)

            Dim newMid As Integer = rsData.Fields("MID").Value
            rsData.Close()
            ' The fetched MID is then stamped onto the feature rows for the same station range.
            UpdateFTTableMID(begsta, endsta, newMid)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Retrieve MID")
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    Private Sub UpdateFTTableMID(begsta As Double, endsta As Double, mid As Integer)
        Dim strSQL As String = ""
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            ' Without Overlap, rows are matched by station and only active ones (Active <> 0)
            ' change. A line event matches both Beg_Sta and End_Sta, while any other type matches
            ' Station against begsta, and endsta goes unused.
            If Not Overlap Then
                If strFTType = "FT LINE EVENT" Then
                    strSQL = "UPDATE [" & strTableName & "] SET [MID] = " & mid & " WHERE (Beg_Sta = " & begsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND End_Sta = " & endsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") And Active <> 0"
                Else
                    strSQL = "UPDATE [" & strTableName & "] SET [MID] = " & mid & " WHERE (Station = " & begsta.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") And Active <> 0"
                End If

            Else
                ' With Overlap, the single row whose FTID equals ftid is updated, whatever the
                ' feature type.
                If strFTType = "FT LINE EVENT" Then
                    strSQL = "UPDATE [" & strTableName & "] SET [MID] = " & mid & " WHERE FTID = " & ftid & ""
                Else
                    strSQL = "UPDATE [" & strTableName & "] SET [MID] = " & mid & " WHERE FTID = " & ftid & ""
                End If
            End If
            globalDbs.Execute(strSQL)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Update FT_Table")
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    Private Sub InsertRecordForTriggerEvent(replace As Boolean)
        Dim strIDRange As String
        Try
            Dim recs As Integer   'total records affected by transaction

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            ' The range starts and ends at the same id, so an ftid of 42 gives "42-42".
            strIDRange = ftid & "-" & ftid
            Dim strSQL As String = "INSERT INTO [TriggerEvents] ([EventName], [AID], [IDRange], [Triggered_By], [Date_Triggered], [Replace]) VALUES ('" & Strings.Replace(strTableName, "'", "''") & "', " & alignID & ", '" & strIDRange & "', '" & Strings.Replace(Environment.UserName, "'", "''") & "', '" & FormatDateTime(Now, vbGeneralDate) & "', " & replace & ")"
            ' Concatenating the Boolean writes "True" or "False" into the SQL; these are turned
            ' into 1 or 0, so Replace = True is stored as 1. The swap acts on the whole statement
            ' text, not just the last value.
            strSQL = strSQL.Replace("False", 0).Replace("True", 1)
            globalDbs.Execute(strSQL, recs)
            ' Unlike the material methods, this one closes the connection after a successful
            ' insert too.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "TriggerEventTable entry")
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the begin station box copies its text into the begin measure box.
    ''' </summary>
    Private Sub tbBegSta_Leave(sender As System.Object, e As System.EventArgs) Handles tbBegSta.Leave
        tbBegMea.Text = tbBegSta.Text
    End Sub

    ''' <summary>
    ''' Leaving the end station box copies its text into the end measure box, as for the begin pair.
    ''' </summary>
    Private Sub tbEndSta_Leave(sender As System.Object, e As System.EventArgs) Handles tbEndSta.Leave
        tbEndMea.Text = tbEndSta.Text
    End Sub

    ''' <summary>
    ''' A field counts as required when its back color is LightSalmon; it is empty when a text box
    ''' has no text or a combo has no selection. The first required, empty pair found returns True.
    ''' </summary>
    Private Function RequiredFieldIsEmpty() As Boolean
        ' And binds tighter than Or in VB, so each test reads (text box required And empty) Or
        ' (combo required And unselected). And and Or do not short-circuit, so all four parts are
        ' evaluated.
        If tbAttribute0.BackColor = Color.LightSalmon And tbAttribute0.Text = "" Or cboAttribute0.BackColor = Color.LightSalmon And cboAttribute0.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute1.BackColor = Color.LightSalmon And tbAttribute1.Text = "" Or cboAttribute1.BackColor = Color.LightSalmon And cboAttribute1.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute2.BackColor = Color.LightSalmon And tbAttribute2.Text = "" Or cboAttribute2.BackColor = Color.LightSalmon And cboAttribute2.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute3.BackColor = Color.LightSalmon And tbAttribute3.Text = "" Or cboAttribute3.BackColor = Color.LightSalmon And cboAttribute3.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute4.BackColor = Color.LightSalmon And tbAttribute4.Text = "" Or cboAttribute4.BackColor = Color.LightSalmon And cboAttribute4.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute6.BackColor = Color.LightSalmon And tbAttribute6.Text = "" Or cboAttribute5.BackColor = Color.LightSalmon And cboAttribute5.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute5.BackColor = Color.LightSalmon And tbAttribute5.Text = "" Or cboAttribute6.BackColor = Color.LightSalmon And cboAttribute6.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute7.BackColor = Color.LightSalmon And tbAttribute7.Text = "" Or cboAttribute7.BackColor = Color.LightSalmon And cboAttribute7.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute8.BackColor = Color.LightSalmon And tbAttribute8.Text = "" Or cboAttribute8.BackColor = Color.LightSalmon And cboAttribute8.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute9.BackColor = Color.LightSalmon And tbAttribute9.Text = "" Or cboAttribute9.BackColor = Color.LightSalmon And cboAttribute9.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute10.BackColor = Color.LightSalmon And tbAttribute10.Text = "" Or cboAttribute10.BackColor = Color.LightSalmon And cboAttribute10.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute11.BackColor = Color.LightSalmon And tbAttribute11.Text = "" Or cboAttribute11.BackColor = Color.LightSalmon And cboAttribute11.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute12.BackColor = Color.LightSalmon And tbAttribute12.Text = "" Or cboAttribute12.BackColor = Color.LightSalmon And cboAttribute12.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute13.BackColor = Color.LightSalmon And tbAttribute13.Text = "" Or cboAttribute13.BackColor = Color.LightSalmon And cboAttribute13.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute14.BackColor = Color.LightSalmon And tbAttribute14.Text = "" Or cboAttribute14.BackColor = Color.LightSalmon And cboAttribute14.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute15.BackColor = Color.LightSalmon And tbAttribute15.Text = "" Or cboAttribute15.BackColor = Color.LightSalmon And cboAttribute15.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute16.BackColor = Color.LightSalmon And tbAttribute16.Text = "" Or cboAttribute16.BackColor = Color.LightSalmon And cboAttribute16.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute17.BackColor = Color.LightSalmon And tbAttribute17.Text = "" Or cboAttribute17.BackColor = Color.LightSalmon And cboAttribute17.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute18.BackColor = Color.LightSalmon And tbAttribute18.Text = "" Or cboAttribute18.BackColor = Color.LightSalmon And cboAttribute18.SelectedIndex = -1 Then
            Return True
        ElseIf tbAttribute19.BackColor = Color.LightSalmon And tbAttribute19.Text = "" Or cboAttribute19.BackColor = Color.LightSalmon And cboAttribute19.SelectedIndex = -1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills a combo box with every Value listed in MenuItems for the current table code and the
    ''' given attribute. Items are appended to whatever the combo already holds.
    ''' </summary>
    Private Sub GetAllMenuItems(ByVal cboAttribute As ComboBoxEdit, attribute As String)
        Dim strsql As String
        Dim rs As New ADODB.Recordset
        Try
            strsql = "select [Value] FROM [MenuItems] where ([Code] = '" & Replace(strTableName, "'", "''") & "' AND [Attribute] = '" & Replace(attribute, "'", "''") & "')"

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            rs.Open(Source:=strsql, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
            ' The keyset cursor opened above is what makes RecordCount return a real count here;
            ' with no rows the recordset is just closed.
            If rs.RecordCount > 0 Then
                rs.MoveFirst()
                While Not rs.EOF
                    cboAttribute.Properties.Items.Add(rs(0).Value)
                    rs.MoveNext()
                End While
                rs.Close()
            Else
                rs.Close()
            End If
        Catch ex As Exception
            ' The recordset is closed first so it is not left open when the connection is closed
            ' below.
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly)
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub

End Class
