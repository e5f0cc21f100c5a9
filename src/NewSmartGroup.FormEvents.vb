' Handles the events of a form that sets up a new smart group of sheets along an alignment. On
' load it reads saved sheet-extract settings, fills and binds a border lookup and computes station
' totals from alignSTAs and alignSSTAs. A border's draw-area length sets linearPerSheet, which
' caps the inches per sheet. Inches, scale and linear feet per sheet (Tblf) update one another,
' and each change recounts the sheets as the ceiling of total length divided by inches times
' scale. Closing the form hands control back to Mainform.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports DevExpress.XtraEditors.Controls
Partial Public Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Rebuilds the border dropdown from BorderBS, showing BorderName and binding its value to BID,
    ''' so that moving BorderBS also changes EditValue.
    ''' </summary>
    Private Sub BindBorders()
        ' Clears earlier bindings first, so a second call does not add a duplicate EditValue
        ' binding.
        DdBorder.DataBindings.Clear()
        DdBorder.Properties.DataSource = BorderBS
        DdBorder.Properties.ForceInitialize()
        ' PopulateColumns needs the data source to be initialized, so the column loop below has
        ' columns to caption or hide.
        DdBorder.Properties.PopulateColumns()
        ' We will typically want the Member and Display name to be bordername. Just because bordername is first column is not a assuming factor.
        Dim BorderNameField As String = BorderDS.Tables(0).Columns("BorderName").ColumnName.ToString
        Dim BorderIDField As String = BorderDS.Tables(0).Columns("BID").ColumnName.ToString
        DdBorder.Properties.DisplayMember = BorderNameField
        DdBorder.Properties.ValueMember = BorderIDField

        DdBorder.DataBindings.Add("EditValue", BorderBS, BorderIDField)
        ' Next, you mainly set column headers and widths in devexpress opposed to the old access dbgrid
        ' Therefore you basically name the column that is normally what is displayed in the gui as opposed to the db field which is sometimes cryptic
        ' Also, you basically hide columns instead of change order as someone would expect,
        ' Deciding on the right column width takes some experimentation
        DdBorder.Properties.BestFitMode = BestFitMode.BestFitResizePopup
        ' The next line is required for most operations and is kind of the equivalent to the old solve issue of how do I
        ' make the right column show in the Grid, except here it is to name fields and how it acts in the grid.
        ' And devares uses the term column in the grid to mean anything in a panel which would be a field in access.
        For i As Short = 0 To DdBorder.Properties.Columns.Count - 1
            ' The match is case-insensitive, so the field name casing in the table does not
            ' matter; any other field is hidden.
            Select Case DdBorder.Properties.Columns(i).FieldName.ToLower
                Case "bordername"
                    DdBorder.Properties.Columns(i).Visible = True
                    DdBorder.Properties.Columns(i).Caption = "Border Name"
                Case "desc"
                    DdBorder.Properties.Columns(i).Visible = True
                    DdBorder.Properties.Columns(i).Caption = "Desc"
                Case "path"
                    DdBorder.Properties.Columns(i).Visible = True
                    DdBorder.Properties.Columns(i).Caption = "Path"
                Case Else
                    DdBorder.Properties.Columns(i).Visible = False
            End Select
        Next

        ' Setup autosearch to search BorderName by default. 
        DdBorder.Properties.SearchMode = SearchMode.AutoComplete
        ' Index 1 refers to the populated columns, counting hidden ones.
        DdBorder.Properties.AutoSearchColumnIndex = 1

    End Sub
    ''' <summary>
    ''' Loads the chosen border's draw-area length from the database into linearPerSheet, rounded to
    ''' one decimal place, and enables generation only when that value is nonzero.
    ''' </summary>
    Private Sub DdBorder_EditValueChanged(sender As Object, e As EventArgs) Handles DdBorder.EditValueChanged
        Dim RsBorders As New ADODB.Recordset

        Dim sql As String = "Select [LenDrawArea],[HgtDrawArea] From [border] where [BID] = " & CLng(DdBorder.EditValue)

        With globalDbs
            ' Opens the shared connection only when it is closed, so an open connection is reused.
            If (.State = ADODB.ObjectStateEnum.adStateClosed) Then
                .Open(DwgDB)
            End If
        End With

        RsBorders.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If RsBorders.RecordCount > 0 Then
            With RsBorders
                ' If more than one row matched, the last row's LenDrawArea is the one kept.
                Do While Not .EOF
                    linearPerSheet = .Fields("LenDrawArea").Value
                    .MoveNext()
                Loop
            End With

            ' Example: 17.34 becomes 173.4, CInt gives 173, and dividing by 10 gives 17.3.
            linearPerSheet = CInt(linearPerSheet * 10) / 10

        End If
        RsBorders.Close()
        tbinches.Text = linearPerSheet.ToString
        ' A zero length disables cmdGenerateTemp and closes the form once the message is
        ' acknowledged.
        If tbinches.Text = "0" Then
            cmdGenerateTemp.Enabled = False
            If MsgBox("Error! Draw Area Hight not Set!", MsgBoxStyle.Information, "New Smart Group") = MsgBoxResult.Ok Then
                Me.Close()
            End If
        Else
            cmdGenerateTemp.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Any runtime error jumps to Err_Renamed, which skips the rest of the setup but still fills
    ''' the name and description.
    ''' </summary>
    Private Sub NewSmartGroupForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        SetFormTransparentcy(Me)
        Dim BStaX As Double
        Dim EstaX As Double
        Dim SBStaX As Double
        Dim SEStaX As Double
        Dim SiNos As Integer
        Dim Stemp As String
        Dim Rsg As New ADODB.Recordset

        On Error GoTo Err_Renamed

        ' The saved border ID, compared as a string with each row's bid to pick the starting
        ' border.
        Stemp = US.GetSettings("AlignmentDB", "SheetExtract", "Border", "", "<DEFAULT>", "<NA>")

        Getborders()
        BindBorders()
        For r As Integer = 0 To BorderBS.Count - 1
            If CStr(CType(BorderBS(r), DataRowView)("bid")) = Stemp Then
                ' Moving Position updates DdBorder through its binding, which loads linearPerSheet
                ' before tbinches is filled below.
                BorderBS.Position = r
                Exit For
            End If
        Next

        tbScale.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", US.Default_Sheet_Scale, "<DEFAULT>", "<NA>")
        tbinches.Text = linearPerSheet.ToString
        tbPrefix.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Prefix", "SHT", "<DEFAULT>", "<NA>")
        tbDwgNoPrefix.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNoPrefix", "P1-", "<DEFAULT>", "<NA>")
        tbDWGNo.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNo", "001", "<DEFAULT>", "<NA>")
        tbDwgNoIncr.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNoIncr", "1", "<DEFAULT>", "<NA>")

        tbOverlap.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Overlap", "0.00", "<DEFAULT>", "<NA>")
        obOverlap.Checked = US.GetSettings("AlignmentDB", "SheetExtract", "OverlapOption", True, "<DEFAULT>", "<NA>")
        cbToEdge.Checked = US.GetSettings("AlignmentDB", "SheetExtract", "ToEdgeOption", True, "<DEFAULT>", "<NA>")


        ' Only a 3D polyline alignment offers the slope option and selects it by default; other
        ' types always use horizontal stations.
        If AlignEType <> "AcDb3dPolyline" Then
            obHorizontal.Checked = True
            obSlope.Visible = False
        Else
            obHorizontal.Checked = False
            obSlope.Visible = True
            obSlope.Checked = True
        End If

        If IsDBNull(obOverlap.Checked) Then
            obOverlap.Checked = True
        End If


        If IsDBNull(cbToEdge.Checked) Then
            cbToEdge.Checked = True
        End If

        refreshGroupLookup()

        SiNos = UBound(alignSTAs)

        ' Runs only with at least two stations; index 0 is the start station and the last index is
        ' the end station.
        If SiNos > 0 Then
            BStaX = alignSTAs(0)
            EstaX = alignSTAs(SiNos)
            SBStaX = alignSSTAs(0)
            SEStaX = alignSSTAs(SiNos)

            lblBsta.Text = Format(BStaX, StaFormat)
            lblEsta.Text = Format(EstaX, StaFormat)
            lblTotLF.Text = Format(EstaX - BStaX, "###0.00")
            lblTotLFSS.Text = Format(SEStaX - SBStaX, "###0.00")

            ' totLF is the horizontal length or the slope length, depending on the option, and
            ' every later sheet count divides it.
            If obHorizontal.Checked = True Then
                totLF = EstaX - BStaX
            Else
                totLF = SEStaX - SBStaX
            End If

            ' Example: totLF 1000 with 30 inches at scale 10 gives 3.33; Fix gives 3, and the
            ' leftover bumps it to 4 sheets.
            dNos = totLF / (CDbl(tbinches.Text) * CDbl(tbScale.Text))

            iNos = Fix(dNos)

            If (dNos - iNos > 0.0#) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        End If

Err_Renamed:
        ' Reached both on normal flow and after an error.
        tbName.Text = AlignDesc & "-" & tbScale.Text
        tbDesc.Text = AlignDesc & " - " & tbScale.Text
        tbName.Focus()

    End Sub

    'Added back in to close makepackage
    Private Sub NewSmartGroupForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Returns to the caller: the SkylineMain form reloads the group by GroupID, and any other
        ' form is shown again.
        If Not IsNothing(Mainform) Then
            If Mainform.name = "SkylineMain" Then
                Mainform.LoadGroup(GroupID)
            Else
                Mainform.show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Recounts sheets from totLF and the current inches and scale. A scale of zero or less is
    ''' reset to 10.00 first, and errors are ignored.
    ''' </summary>
    Private Sub CalcSmartSheet()
        On Error Resume Next
        If tbScale.Text > 0 Then
            dNos = totLF / (CDbl(tbinches.Text) * CDbl(tbScale.Text))
            iNos = Fix(dNos)
            If (dNos - iNos > 0.0#) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        Else
            tbScale.Text = "10.00"
            dNos = totLF / (CDbl(tbinches.Text) * CDbl(tbScale.Text))
            iNos = Fix(dNos)
            If (dNos - iNos > 0.0#) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        End If

    End Sub
    Private Sub tbinches_EditValueChanged(sender As Object, e As EventArgs) Handles tbinches.EditValueChanged

        ' tbinches number of inches per sheet
        If tbinches.Text <> "" _
            And IsNumeric(tbinches.Text) _
            And tbScale.Text <> "" _
            And IsNumeric(tbScale.Text) Then

            ' Inches beyond the border's draw length ask for confirmation, and Cancel puts back
            ' linearPerSheet.
            If tbinches.Text > linearPerSheet Then
                If MsgBox("Exceeds Draw Area! Continue?", vbOKCancel, "New Group") = vbCancel Then
                    tbinches.Text = linearPerSheet.ToString
                End If

            End If
            ' Linear feet per sheet is scale times inches; setting Tblf raises
            ' Tblf_EditValueChanged.
            Tblf.Text = CDbl(tbScale.Text) * CDbl(tbinches.Text)
        End If

        CalcSmartSheet()
    End Sub

    Private Sub tbScale_EditValueChanged(sender As Object, e As EventArgs) Handles tbScale.EditValueChanged

        ' tbinches number of inches per sheet
        If tbinches.Text <> "" _
            And IsNumeric(tbinches.Text) _
            And tbScale.Text <> "" _
            And IsNumeric(tbScale.Text) Then

            Tblf.Text = CDbl(tbScale.Text) * CDbl(tbinches.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same ceiling count as CalcSmartSheet, but it guards the inch value instead of the scale.
    ''' </summary>
    Private Sub tbinches_Leave(sender As Object, e As EventArgs) Handles tbinches.Leave
        ' An inch value that is not a number, or is zero or less, is reset to 10.00 so the
        ' division below has a nonzero divisor.
        If IsNumeric(tbinches.Text) AndAlso tbinches.Text > 0.0# Then
            dNos = totLF / (CDbl(tbinches.Text) * CDbl(tbScale.Text))
            iNos = Fix(dNos)
            If (dNos - iNos > 0.0#) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        Else
            tbinches.Text = "10.00"
            dNos = totLF / (CDbl(tbinches.Text) * CDbl(tbScale.Text))
            iNos = Fix(dNos)
            If (dNos - iNos > 0.0#) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        End If
    End Sub

    ''' <summary>
    ''' Works back from linear feet to inches (Tblf divided by scale). It writes tbinches only when
    ''' the value differs, which stops the two handlers from updating each other without end.
    ''' </summary>
    Private Sub Tblf_EditValueChanged(sender As Object, e As EventArgs) Handles Tblf.EditValueChanged
        On Error Resume Next
        If IsNumeric(tbScale.Text) And IsNumeric(Tblf.Text) Then
            If tbinches.Text <> Tblf.Text / tbScale.Text Then
                tbinches.Text = Tblf.Text / tbScale.Text
            End If
        End If

        CalcSmartSheet()

    End Sub

    ''' <summary>
    ''' Turning overlap off forces the overlap to 0.0 and clears and locks the to-edge option;
    ''' turning it on unlocks both without restoring earlier values.
    ''' </summary>
    Private Sub obOverlap_CheckedChanged(sender As Object, e As EventArgs) Handles obOverlap.CheckedChanged

        If obOverlap.Checked = False Then
            tbOverlap.Text = "0.0"
            tbOverlap.Enabled = False
            cbToEdge.CheckState = CheckState.Unchecked
            cbToEdge.Enabled = False
        Else
            tbOverlap.Enabled = True
            cbToEdge.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Opens a folder browser rooted at My Computer and writes the chosen path to tbDir; a
    ''' cancelled dialog leaves tbDir unchanged.
    ''' </summary>
    Private Sub tbDir_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles tbDir.ButtonClick, tbDir.ButtonPressed
        Dim fd As System.Windows.Forms.FolderBrowserDialog = Nothing
        fd = New FolderBrowserDialog
        Try
            fd.RootFolder = System.Environment.SpecialFolder.MyComputer
            If fd.ShowDialog() = DialogResult.OK Then
                tbDir.Text = fd.SelectedPath
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
