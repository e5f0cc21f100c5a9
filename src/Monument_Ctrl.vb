' A user control that edits one plat-monument row: a code, a display flag, a symbol and a text
' style, stored as settings whose keys end with the control's Tag. On Load and on every visibility
' change it fills the three lookup lists from the drawing database and then reads the row's saved
' values into them. Leaving the code box, the check box or the control writes the four values
' back. All members share the global connection globalDbs, which each step opens if closed and
' closes when done, along with DwgDB and ProjectID. Most steps stop at once when DwgDB is empty.
Imports ADODB
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports System.Data.OleDb

Public Class Monument_Ctrl

    Dim Us As New TORRAVIO_Settings

    ''' <summary>
    ''' The Tag is the row suffix, so Tag "3" writes Code3, Display3, Symbol3 and TextStyle3 under
    ''' AlignmentDB/PlatMonument. Because this handles Leave on two child controls and on the
    ''' control itself, one exit can write the same four keys more than once.
    ''' </summary>
    Private Sub SaveRow(sender As Object, e As EventArgs) Handles cbMonumentCode.Leave, chkShowMonument.Leave, Me.Leave

        If DwgDB = "" Then Exit Sub
        ' Tag is an Object compared to a string, so an unset (Nothing) Tag also matches "" here
        ' and gets the message instead of a save.
        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", vbExclamation, "No Save!")
            Exit Sub
        End If

        Dim CodeID As String = Me.Tag.ToString

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        'save Code---

        Us.SaveSettings("AlignmentDB", "PlatMonument", "Code" & CodeID, cbMonumentCode.EditValue, "NA", "NA", "NA", "NA", "NA", False)

        ' The display flag is stored as the CheckState value, not as a Boolean.
        Us.SaveSettings("AlignmentDB", "PlatMonument", "Display" & CodeID, chkShowMonument.CheckState, "NA", "NA", "NA", "NA", "NA", False)
        Us.SaveSettings("AlignmentDB", "PlatMonument", "Symbol" & CodeID, CbMonumentSymbol.EditValue, "NA", "NA", "NA", "NA", "NA", False)
        Us.SaveSettings("AlignmentDB", "PlatMonument", "TextStyle" & CodeID, cbMonumentTextStyle.EditValue, "NA", "NA", "NA", "NA", "NA", False)

        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

    End Sub

    ''' <summary>
    ''' The symbol and text style are read only when the saved display flag is set. When no code is
    ''' saved, the check box is cleared and disabled, and the symbol and style boxes keep whatever
    ''' enabled state they already had.
    ''' </summary>
    Private Sub GetMonumentRowData()

        If DwgDB = "" Then Exit Sub
        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            ' Exit Try skips to the connection close after the Try block, so the connection opened
            ' just above is still closed.
            If Me.Tag Is Nothing Then Exit Try
            With cbMonumentCode
                ' The default for a missing code is an empty string, which the test below uses as
                ' "row has no data".
                .EditValue = Us.GetSettings("AlignmentDB", "PlatMonument", "Code" & Me.Tag.ToString, "", "<DEFAULT>", "<NA>")
                'exit if no data for this row
                If .EditValue = "" Then
                    chkShowMonument.Checked = False
                    chkShowMonument.Enabled = False
                    Exit Try
                Else
                    chkShowMonument.Enabled = True
                End If
            End With
            With chkShowMonument
                ' Setting Checked raises chkShowMonument_CheckedChanged, which sets the same
                ' enablement as the branch below.
                .Checked = Us.GetSettings("AlignmentDB", "PlatMonument", "Display" & Me.Tag.ToString, False, "<DEFAULT>", "<NA>")
                If chkShowMonument.Checked Then
                    CbMonumentSymbol.Enabled = True
                    cbMonumentTextStyle.Enabled = True
                    With CbMonumentSymbol
                        ' A missing symbol or text style loads -1.
                        .EditValue = Us.GetSettings("AlignmentDB", "PlatMonument", "Symbol" & Me.Tag.ToString, -1, "<DEFAULT>", "<NA>")
                    End With
                    With cbMonumentTextStyle
                        .EditValue = Us.GetSettings("AlignmentDB", "PlatMonument", "TextStyle" & Me.Tag.ToString, -1, "<DEFAULT>", "<NA>")
                    End With
                Else
                    CbMonumentSymbol.Enabled = False
                    cbMonumentTextStyle.Enabled = False
                End If


            End With


        Catch ex As Exception
            MsgBox("Error getting datarow " & Me.Tag.ToString)
        End Try

        ' This runs after every path through the Try, including the early exits and the caught
        ' error.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

    End Sub

    ''' <summary>
    ''' VisibleChanged fires both when the control is shown and when it is hidden, so the lists and
    ''' row values are reloaded each time. The lists load before GetMonumentRowData reads the saved
    ''' values into them. Errors are swallowed here.
    ''' </summary>
    Private Sub TORRAVIO_Monument_Ctrl_HandleCreated(sender As Object, e As EventArgs) Handles Me.Load, Me.VisibleChanged
        If DesignMode Then Exit Sub

        If DwgDB = "" Then Exit Sub

        Try

            loadCodes()

            loadSymbols()
            PopTextStyle()
            GetMonumentRowData()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the codes for the current project plus codes with no project. For example, with
    ''' ProjectID 12 the filter becomes "ProjID = 12 or ProjID is Null".
    ''' </summary>
    Private Sub loadCodes()
        'and load the code for the corresponds to the current program 

        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            Dim sql As String = "Select [Code] from [Code] Where " _
                                           & "ProjID = " & ProjectID & " or ProjID is Null"
            PopDSCode("code", sql)

        Catch ex As Exception

        End Try
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

    End Sub

    ''' <summary>
    ''' Fills a new DataSet through a fresh OleDb adapter built from the DwgDB connection string,
    ''' independent of globalDbs. The binding at the end reads the table named "code" whatever tbl
    ''' is, so callers pass "code".
    ''' </summary>
    Private Sub PopDSCode(ByVal tbl As String, sql As String)
        Dim bs As New BindingSource
        Dim da As OleDbDataAdapter
        Dim ds As New DataSet
        If DwgDB = "" Then Exit Sub
        Try
            If ds.Tables("code") IsNot Nothing Then ds.Tables("code").Clear()
        Catch ex As Exception
        End Try

        Try


            da = New OleDbDataAdapter(sql, DwgDB)
            da.Fill(ds, tbl)
            bs.DataSource = ds.Tables("code")

            ' With no rows, the combo keeps its previous DataSource rather than being emptied.
            If bs.Count > 0 Then
                With cbMonumentCode

                    .Properties.DataSource = bs
                    .Properties.DisplayMember = "Code"
                    ' The code text is both shown and stored, so the saved Code setting is the
                    ' code itself.
                    .Properties.ValueMember = "Code"

                End With

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same project filter as loadCodes, against the Symbol table.
    ''' </summary>
    Private Sub loadSymbols()
        'and load the code for the corresponds to the current program 

        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            Dim sql As String = "Select [SYMID], [SYM_Name] from [Symbol] Where " _
                                           & "ProjID = " & ProjectID & " or ProjID is Null"
            PopDSSymbol("symbol", sql)

        Catch ex As Exception

        End Try
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

    End Sub

    ''' <summary>
    ''' Works like PopDSCode, but the table name "symbol" is fixed and the combo shows SYM_Name.
    ''' </summary>
    Private Sub PopDSSymbol(ByVal tbl As String, sql As String)
        Dim bs As New BindingSource
        Dim da As OleDbDataAdapter
        Dim ds As New DataSet
        If DwgDB = "" Then Exit Sub
        Try
            If ds.Tables("symbol") IsNot Nothing Then ds.Tables("symbol").Clear()
        Catch ex As Exception
        End Try

        Try


            da = New OleDbDataAdapter(sql, DwgDB)
            da.Fill(ds, tbl)
            bs.DataSource = ds.Tables("symbol")

            If bs.Count > 0 Then
                With CbMonumentSymbol

                    .Properties.DataSource = bs
                    .Properties.DisplayMember = "SYM_Name"
                    ' The combo stores SYMID, so the saved Symbol setting is the id, not the name.
                    .Properties.ValueMember = "SYMID"

                End With

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens its own ADODB connection instead of using globalDbs. Height falls back to [height]
    ''' when [Heightacad] is 0. The project filter here also accepts ProjId 0, and only class 0 or
    ''' null rows are included.
    ''' </summary>
    Private Sub PopTextStyle()
        Dim dbs2 As ADODB.Connection
        dbs2 = New ADODB.Connection
        Dim rs2 As New ADODB.Recordset
        Try
        If dbs2.State = ADODB.ObjectStateEnum.adStateClosed Then dbs2.Open(DwgDB)

        Dim qry As String = "SELECT TSYMID, Name , IIF([Heightacad] = 0,[height],[heightacad]) As Height, Angle" _
                     & " FROM Tsymtable" _
                     & " WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"

        ' SQL Server has no IIF in older dialects, so the same fallback is written as CASE.
        If ConnectionType = ConnectionType.SQLServer Then

            qry = "SELECT TSYMID, Name , CASE [Heightacad] WHEN 0 THEN [height] ELSE heightacad END as Height, Angle" _
                     & " FROM Tsymtable" _
                     & " WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"

        End If

        ' A keyset cursor lets RecordCount return the real row count, which the test below relies
        ' on.
        rs2.Open(qry, dbs2, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' The list is cleared first so that an empty result leaves an empty list instead of stale
        ' styles.
        cbMonumentTextStyle.Properties.DataSource = Nothing
        If rs2.RecordCount > 0 Then

            Dim da As New OleDbDataAdapter
            Dim dt As New DataTable
            ' This Fill overload copies the open ADODB recordset into the DataTable.
            da.Fill(dt, rs2)
            cbMonumentTextStyle.Properties.DataSource = dt
            cbMonumentTextStyle.Properties.DisplayMember = "Name"
            ' The combo stores TSYMID, so the saved TextStyle setting is the id.
            cbMonumentTextStyle.Properties.ValueMember = "TSYMID"
            cbMonumentTextStyle.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            Dim i As Int16
            ' Shows and captions only the name, height and angle columns and hides the rest, which
            ' hides TSYMID.
            For i = 0 To cbMonumentTextStyle.Properties.Columns.Count - 1
                Select Case cbMonumentTextStyle.Properties.Columns(i).FieldName.ToLower
                    Case "name"
                        cbMonumentTextStyle.Properties.Columns(i).Visible = True
                        cbMonumentTextStyle.Properties.Columns(i).Caption = "Name"

                    Case "height"
                        cbMonumentTextStyle.Properties.Columns(i).Visible = True
                        cbMonumentTextStyle.Properties.Columns(i).Caption = "Height"
                    Case "angle"
                        cbMonumentTextStyle.Properties.Columns(i).Visible = True
                        cbMonumentTextStyle.Properties.Columns(i).Caption = "Angle"
                    Case Else
                        cbMonumentTextStyle.Properties.Columns(i).Visible = False
                End Select

            Next
        End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs on success and on error, closing the recordset before its connection.
            If rs2.State = ADODB.ObjectStateEnum.adStateOpen Then rs2.Close()
            If dbs2.State = ConnectionState.Open Then dbs2.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the three lists but does not re-read the saved row values.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        loadCodes()

        loadSymbols()
        PopTextStyle()
    End Sub

    ''' <summary>
    ''' Keeps the symbol and style boxes enabled only while display is checked, matching
    ''' GetMonumentRowData.
    ''' </summary>
    Private Sub chkShowMonument_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMonument.CheckedChanged
        If chkShowMonument.Checked Then
            CbMonumentSymbol.Enabled = True
            cbMonumentTextStyle.Enabled = True
        Else
            CbMonumentSymbol.Enabled = False
            cbMonumentTextStyle.Enabled = False
        End If
    End Sub
End Class
