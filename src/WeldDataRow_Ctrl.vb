' A user control that edits one row of weld band settings, with its row number held in the
' control's Tag. On load and on refresh, GetRowData reads each setting for that row into the
' editors, and PopTextS then fills the text style lookup from the Tsymtable table. Each editor
' saves its own value when focus leaves it, under a key made of the setting name and the row
' number. Loading and saving are skipped while DwgDB is empty.
Imports ADODB

Public Class WeldDataRow_Ctrl

    Private Us As New BSD_Settings
    ''' <summary>
    ''' Text style id last read in GetRowData; -1 is the default passed when reading it.
    ''' </summary>
    Private Tsym As Long

    ''' <summary>
    ''' One handler serves every editor, and the sender's name picks which single setting is
    ''' written. The key joins the setting name to the Tag, so leaving CbField on a row tagged "2"
    ''' writes "Field2".
    ''' </summary>
    Private Sub SaveRow(sender As Object, e As EventArgs) Handles TbPrefix.Leave, TbSuffix.Leave,
        CbField.Leave, seWeldBndPerc.Leave, CbtextStyle.Leave, CbHyperlink.Leave, CbFieldHyperlink.Leave
        If DwgDB = "" Then Exit Sub

        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", vbExclamation, "No Save!")   ' Tag is the row number
            Exit Sub
        End If

        Select Case sender.name

            Case CbField.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "Field" & Me.Tag, CbField.Text, "NA", "NA", "NA", "NA", "NA", 0)

            Case CbHyperlink.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "Hyperlink" & Me.Tag, CbHyperlink.Checked, "NA", "NA", "NA", "NA", "NA", 0)

            Case CbFieldHyperlink.Name
                ' The hyperlink field is written only while the hyperlink box is checked, so an
                ' unchecked row keeps whatever field was stored before.
                If CbHyperlink.Checked Then
                    Us.SaveSettings("AlignmentDB", "WeldBand", "FieldHyperlink" & Me.Tag, CbFieldHyperlink.Text, "NA", "NA", "NA", "NA", "NA", 0)
                End If

            Case TbPrefix.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "Prefix" & Me.Tag, TbPrefix.Text, "NA", "NA", "NA", "NA", "NA", 0)

            Case TbSuffix.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "Suffix" & Me.Tag, TbSuffix.Text, "NA", "NA", "NA", "NA", "NA", 0)

            Case CbtextStyle.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "WeldTextStyle" & Me.Tag, CbtextStyle.EditValue, "NA", "NA", "NA", "NA", "NA", 0)

            Case seWeldBndPerc.Name
                Us.SaveSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, seWeldBndPerc.EditValue, "NA", "NA", "NA", "NA", "NA", 0)

        End Select

        ' Closes the shared globalDbs connection if it is still open after the save.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

    End Sub

    Public Sub GetRowData()
        If DwgDB = "" Then Exit Sub
        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", vbExclamation, "Oops")   ' Tag is the row number
            Exit Sub
        End If

        Try

            CbField.Text = Us.GetSettings("AlignmentDB", "WeldBand", "Field" & Me.Tag, "<Blank>", "<DEFAULT>", "<NA>")
            ' Stored values shorter than two characters, such as an empty string, are shown as
            ' "<Blank>".
            If CbField.Text.Length < 2 Then CbField.Text = "<Blank>"

            CbHyperlink.Checked = Us.GetSettings("AlignmentDB", "WeldBand", "Hyperlink" & Me.Tag, False, "<DEFAULT>", "<NA>")
            ' The enabled state of the hyperlink field follows the checkbox, as in
            ' CbHyperlink_CheckedChanged.
            If CbHyperlink.Checked Then
                CbFieldHyperlink.Enabled = True
                CbFieldHyperlink.Text = Us.GetSettings("AlignmentDB", "WeldBand", "FieldHyperlink" & Me.Tag, "<Blank>", "<DEFAULT>", "<NA>")
                If CbFieldHyperlink.Text.Length < 2 Then CbFieldHyperlink.Text = "<Please select Field for Hyperlink>"
            Else
                CbFieldHyperlink.Text = "<Blank>"
                CbFieldHyperlink.Enabled = False
            End If

            TbPrefix.Text = Us.GetSettings("AlignmentDB", "WeldBand", "Prefix" & Me.Tag, "", "<DEFAULT>", "<NA>")

            TbSuffix.Text = Us.GetSettings("AlignmentDB", "WeldBand", "Suffix" & Me.Tag, "", "<DEFAULT>", "<NA>")

            Tsym = Us.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle" & Me.Tag, -1, "<DEFAULT>", "<NA>")
            CbtextStyle.EditValue = Tsym

            ' Each row has its own default band value: 3.5, 2.5, 1.5, 0.5 and 0.5 for Tags 1 to 5.
            ' Any other Tag leaves the band editor unchanged.
            If Me.Tag = 1 Then
                seWeldBndPerc.Text = Us.GetSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, 3.5, "<DEFAULT>", "<NA>")
            ElseIf Me.Tag = 2 Then
                seWeldBndPerc.Text = Us.GetSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, 2.5, "<DEFAULT>", "<NA>")
            ElseIf Me.Tag = 3 Then
                seWeldBndPerc.Text = Us.GetSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, 1.5, "<DEFAULT>", "<NA>")
            ElseIf Me.Tag = 4 Then
                seWeldBndPerc.Text = Us.GetSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, 0.5, "<DEFAULT>", "<NA>")
            ElseIf Me.Tag = 5 Then
                seWeldBndPerc.Text = Us.GetSettings("AlignmentDB", "WeldBand", "BandPrec" & Me.Tag, 0.5, "<DEFAULT>", "<NA>")
            End If

        Catch ex As Exception
            ' Any failure shows this message, and the fields not yet read keep their previous
            ' contents.
            MsgBox("Error getting datarow " & Me.Tag)
        End Try

        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
    End Sub

    Private Sub PopTextS()
        ' Uses its own connection to DwgDB rather than globalDbs; the Finally block closes it.
        Dim DBc As New Connection
        If DBc.State = ADODB.ObjectStateEnum.adStateClosed Then DBc.Open(DwgDB)
        Dim RSt = New Recordset
        Try
        ' Lists text styles for the current project or with project 0 or null, limited to class 0
        ' or null. Height is Heightacad unless that is zero, in which case height is used.
        Dim SSQL As String = "SELECT TSYMID, Name , IIF([Heightacad] = 0,[height],[heightacad]) As Height, Angle FROM Tsymtable WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"
        ' The SQL Server form makes the same height choice with CASE instead of IIF.
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then SSQL = "SELECT TSYMID, Name , CASE [Heightacad] WHEN 0 THEN [height] ELSE heightacad END as Height, Angle FROM Tsymtable WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"

        RSt.Open(SSQL, DBc, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' Cleared first so that an empty result leaves an empty list rather than the old one.
        CbtextStyle.Properties.DataSource = Nothing
        If RSt.RecordCount > 0 Then
            Dim da As New OleDb.OleDbDataAdapter()
            Dim dt As DataTable = New DataTable()
            ' The OleDb adapter copies the ADODB recordset rows into the DataTable.
            da.Fill(dt, RSt)
            CbtextStyle.Properties.DataSource = dt
            CbtextStyle.Properties.DisplayMember = "Name"
            CbtextStyle.Properties.ValueMember = "TSYMID"
            CbtextStyle.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            ' Only Name, Height and Angle stay visible; TSYMID is hidden but remains the value
            ' stored and saved.
            For i As Int16 = 0 To CbtextStyle.Properties.Columns.Count - 1
                Select Case CbtextStyle.Properties.Columns(i).FieldName.ToLower
                    Case "name"
                        CbtextStyle.Properties.Columns(i).Visible = True
                        CbtextStyle.Properties.Columns(i).Caption = "Name"
                    Case "height"
                        CbtextStyle.Properties.Columns(i).Visible = True
                        CbtextStyle.Properties.Columns(i).Caption = "Height"
                    Case "angle"
                        CbtextStyle.Properties.Columns(i).Visible = True
                        CbtextStyle.Properties.Columns(i).Caption = "Angle"
                    Case Else
                        CbtextStyle.Properties.Columns(i).Visible = False
                End Select
            Next
        End If
        Finally
            If RSt.State = ADODB.ObjectStateEnum.adStateOpen Then RSt.Close()
            If DBc.State = ADODB.ObjectStateEnum.adStateOpen Then DBc.Close()
        End Try
    End Sub

    ''' <summary>
    ''' GetRowData sets the style id before PopTextS supplies the list it is matched against.
    ''' Exceptions from either step are ignored here.
    ''' </summary>
    Private Sub BSD_WelddataRow_Ctrl_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.DesignMode Then Exit Sub
        If DwgDB = "" Then Exit Sub
        Try
            GetRowData()
            PopTextS()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Has no DwgDB check of its own; GetRowData returns early on an empty DwgDB, but PopTextS
    ''' still opens it.
    ''' </summary>
    Private Sub btnRefreshText_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        GetRowData()
        PopTextS()
    End Sub

    Private Sub CbHyperlink_CheckedChanged(sender As Object, e As EventArgs) Handles CbHyperlink.CheckedChanged
        If CbHyperlink.Checked Then
            CbFieldHyperlink.Enabled = True
        Else
            CbFieldHyperlink.Enabled = False
            ' The reset text is not saved, because the Leave handler skips the hyperlink field
            ' while the box is unchecked.
            CbFieldHyperlink.Text = "<Blank>"
        End If
    End Sub

End Class
