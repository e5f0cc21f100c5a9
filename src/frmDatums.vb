' Lets the user view and set the Datum value stored for each GV entry on the sheets of the current
' alignment, using ADO queries over the shared globalDbs connection. On load the sheet combo is
' filled with drawing names that have datums, plus "All". Changing the sheet refills the GV list,
' and selecting a GV loads its datum into the current and edit boxes. Save writes the edit box
' value to every matching Datum row. Each query first opens the connection if it is closed.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.TextEdit

Public Class frmDatums
    ''' <summary>
    ''' Each query method overwrites this just before use, so it carries nothing between calls.
    ''' </summary>
    Dim Sql As String
    Private Sub frmDatums_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BSD_Form_support.SetFormTransparentcy(Me)
        getSheets()

    End Sub
    Private Sub getSheets()

        Dim RS As Recordset = New Recordset
        Sql = "SELECT DISTINCT Sheet.DWGName, Sheet.AID FROM Sheet INNER JOIN Datum ON Sheet.SID = Datum.SID WHERE (((Sheet.AID)=" & alignID & "));"
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        RS.Open(Sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        cbSheets.Properties.Items.Clear()
        Do While Not RS.EOF
            cbSheets.Properties.Items.Add(RS.Fields(0).Value)
            RS.MoveNext()
        Loop
        ' The count is checked before "All" is added, so the warning appears only when no sheet of
        ' this alignment has a datum; the combo still ends up with "All" either way.
        If cbSheets.Properties.Items.Count < 1 Then MsgBox("You have to Execute sheets first!")
        RS.Close()
        cbSheets.Properties.Items.Add("All")
        cbSheets.Text = "All"


    End Sub
    Private Sub getGV()


        Dim RS As Recordset = New Recordset

        lbgv.Items.Clear()
        ' A named sheet is filtered by drawing name only, while "All" filters by alignment ID;
        ' apostrophes are doubled so names stay valid SQL literals.
        If cbSheets.Text <> "All" Then
            Sql = "SELECT DISTINCT GVTable.Name,Sheet.DWGName, Sheet.AID, Datum.RefTable_ID  FROM (Sheet INNER JOIN Datum ON Sheet.SID = Datum.SID) INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID WHERE (((Sheet.DWGName)='" & Replace(cbSheets.Text, "'", "''") & "'));"

        Else
            ' DISTINCT on the name alone lists a GV that appears on several sheets only once.
            Sql = "SELECT DISTINCT GVTable.Name FROM (Sheet INNER JOIN Datum ON Sheet.SID = Datum.SID) INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID WHERE (((Sheet.AID)=" & alignID & "));"

        End If
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        RS.Open(Sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Do While Not RS.EOF
            lbgv.Items.Add(RS.Fields(0).Value)
            RS.MoveNext()
        Loop
        RS.Close()


    End Sub


    Private Sub cmdsave_Click(sender As Object, e As EventArgs) Handles cmdsave.Click
        updateDatum()
    End Sub
    Private Sub updateDatum()

        Dim RS As Recordset = New Recordset

        If cbSheets.Text <> "All" Then
            Sql = "SELECT Datum.Datum, Sheet.DWGName, GVTable.Name FROM Sheet INNER JOIN (Datum INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID) ON Sheet.SID = Datum.SID WHERE (((Sheet.DWGName)='" & Replace(cbSheets.Text, "'", "''") & "') AND ((Sheet.AID)=" & alignID & ") AND ((GVTable.Name)='" & Replace(lbgv.Text, "'", "''") & "'))"


        Else
            Sql = "SELECT Datum.Datum, Sheet.DWGName, GVTable.Name FROM Sheet INNER JOIN (Datum INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID) ON Sheet.SID = Datum.SID WHERE (((Sheet.AID)=" & alignID & ") AND ((GVTable.Name)='" & Replace(lbgv.Text, "'", "''") & "'))"

        End If
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        RS.Open(Sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Try
            With RS
                If Not .EOF Then .MoveFirst()
                ' With "All" selected this loop sets the same datum on every sheet of the
                ' alignment, replacing any per-sheet differences.
                Do While Not .EOF
                    .Fields("datum").Value = tbDatum.Text
                    .Update()
                    .MoveNext()
                Loop
            End With
        Finally
            ' If an Update throws partway through, the pending edit is cancelled so Close can
            ' succeed; rows already updated stay written.
            If RS.EditMode <> EditModeEnum.adEditNone Then RS.CancelUpdate()
            RS.Close()
        End Try
        tbcurrentdatum.Text = tbDatum.Text


    End Sub

    Private Sub tbDatum_EditValueChanged(sender As Object, e As EventArgs) Handles tbDatum.EditValueChanged
        ' Numeric or empty text is accepted. Otherwise the last character is dropped, and since
        ' setting Text raises this event again, trimming repeats until the text is numeric, e.g.
        ' "12a" becomes "12". A lone non-numeric character such as "-" is replaced by the current
        ' datum if that is numeric, or else by "0".
        If IsNumeric(tbDatum.Text) Or Len(tbDatum.Text) = 0 Then Exit Sub
        If Len(tbDatum.Text) > 1 Then
            tbDatum.Text = Mid(tbDatum.Text, 1, Len(tbDatum.Text) - 1)
        Else

            If IsNumeric(tbcurrentdatum.Text) Then

                tbDatum.Text = tbcurrentdatum.Text
            Else
                tbDatum.Text = "0"

            End If


        End If
    End Sub

    Private Sub lbgv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbgv.SelectedIndexChanged

        Dim RS As Recordset = New Recordset

        If cbSheets.Text <> "All" Then
            Sql = "SELECT Datum.Datum, GVTable.UserDatum FROM (Sheet INNER JOIN Datum ON Sheet.SID = Datum.SID) INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID WHERE (((Sheet.DWGName)='" & Replace(cbSheets.Text, "'", "''") & "') AND ((Sheet.AID)=" & alignID & ") AND ((GVTable.Name)='" & Replace(lbgv.Text, "'", "''") & "'))"
        Else
            Sql = "SELECT DISTINCT Datum.Datum, GVTable.UserDatum AS glb FROM (Sheet INNER JOIN Datum ON Sheet.SID = Datum.SID) INNER JOIN GVTable ON Datum.RefTable_ID = GVTable.GVID WHERE (((Sheet.AID)=" & alignID & ") AND ((GVTable.Name)='" & Replace(lbgv.Text, "'", "''") & "'));"

        End If
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        RS.Open(Sql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        tbcurrentdatum.Text = ""
        tbDatum.Text = ""
        Do While Not RS.EOF
            ' And binds tighter than Or, so a row keeps the shown value when the box is empty, or
            ' when it matches a box not already marked "Varies per Sht.". For example, datums 5
            ' then 5 show "5", while 5 then 7 show "Varies per Sht." with the edit box taking that
            ' row's UserDatum.
            If tbcurrentdatum.Text = CStr(RS.Fields(0).Value) And tbcurrentdatum.Text <> "Varies per Sht." Or tbcurrentdatum.Text = "" Then
                tbcurrentdatum.Text = CStr(RS.Fields(0).Value)
                tbDatum.Text = tbcurrentdatum.Text
            Else
                tbcurrentdatum.Text = "Varies per Sht."
                tbDatum.Text = CStr(RS.Fields(1).Value)
            End If

            RS.MoveNext()
        Loop
        RS.Close()


    End Sub

    ''' <summary>
    ''' The GV list depends on the chosen sheet, so it is rebuilt here.
    ''' </summary>
    Private Sub cbSheets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSheets.SelectedIndexChanged
        getGV()
    End Sub

    Private Sub cmdok_Click(sender As Object, e As EventArgs) Handles cmdok.Click
        Me.Close()
    End Sub


End Class
