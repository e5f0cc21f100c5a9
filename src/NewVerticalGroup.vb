' Builds a vertical sheet group for one or more alignments. It loads the project's borders and
' centerlines from the drawing database, and lets the user choose a border, a scale and sheet
' numbering. On Generate it writes one group row and then the sheet rows that cover each checked
' alignment. Choosing a border loads its draw-area length and height into lengthPerSheet and
' heightPerSheet, and these sizes, times the scale, set the box each sheet covers.
' cmdGenerateTemp_Click densifies each alignment into points, then walks them with
' FindPointOutofBox so that the point where the alignment leaves one box becomes the start of the
' next sheet. The connection globalDbs, GroupID, alignID and the station arrays are shared globals
' that this form both reads and writes.
Imports ADODB
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Skyline.DataMgmt
Imports System.IO
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application

Public Class NewVerticalGroup
    ''' <summary>
    ''' Calling form, late bound; FormClosed and cmdCancel_Click either reload the group on it or
    ''' show it again, depending on its name.
    ''' </summary>
    Public Mainform As Object
    ''' <summary>
    ''' Progress window shown while sheets are computed; cmdGenerateTemp_Click recreates it if it
    ''' has been disposed.
    ''' </summary>
    Public FrmStatus As New TemplateStatus
    Dim glbU As New glbUtils


    ''' <summary>
    ''' The binding source behind DdBorder, with one row per border from Getborders; BindBorders
    ''' ties DdBorder's EditValue to its bid column.
    ''' </summary>
    Dim BorderBS As New BindingSource
    Dim BorderDS As New DataSet
    ''' <summary>
    ''' Station display pattern; for example 1234.5 shows as 1234.50 and 12.3 as 012.30, since at
    ''' least three integer digits are kept.
    ''' </summary>
    Dim StaFormat As String = "##000.00"
    Dim totLF, dNos As Object
    ''' <summary>
    ''' Draw-area length and height of the chosen border, set by DdBorder_EditValueChanged and used
    ''' as the sheet box size in cmdGenerateTemp_Click.
    ''' </summary>
    Dim lengthPerSheet, heightPerSheet As Double
    Private Const pi As Double = 3.14159265358979

#Region "Form Events"
    Private Sub NewVerticalGroup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetFormTransparentcy(Me)
        Try
            ' Saved border id, read under the same AlignmentDB/SheetExtract keys that
            ' cmdGenerateTemp_Click writes with SaveSetting.
            Dim dispUnit As String = US.GetSettings("AlignmentDB", "SheetExtract", "Border", "", "<DEFAULT>", "<NA>")
            ' Order matters here: the border rows must be in BorderBS before BindBorders points
            ' the dropdown at them and before the loop below can set Position.
            Getborders()
            BindBorders()
            ' Selects the border whose bid matches the saved one. Moving Position updates the
            ' bound EditValue, which runs DdBorder_EditValueChanged and fills lengthPerSheet and
            ' heightPerSheet before they are copied into tbinches and tbVinches below.
            For r As Integer = 0 To BorderBS.Count - 1
                If CStr(CType(BorderBS(r), DataRowView)("bid")) = dispUnit Then
                    BorderBS.Position = r
                    Exit For
                End If
            Next
            LoadCenterlines()

            tbScale.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", CStr(US.Default_Sheet_Scale), "<DEFAULT>", "<NA>")
            ' The default group name and description are the alignment description joined to the
            ' scale text, for example a description of Main with scale 40 gives Main-40.
            tbName.Text = AlignDesc & "-" & tbScale.Text
            tbDesc.Text = AlignDesc & " - " & tbScale.Text
            tbinches.Text = lengthPerSheet.ToString
            tbVinches.Text = heightPerSheet.ToString

            tbPrefix.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Prefix", "SHT", "<DEFAULT>", "<NA>")
            tbDwgNoPrefix.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNoPrefix", "P1-", "<DEFAULT>", "<NA>")
            tbDWGNo.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNo", "001", "<DEFAULT>", "<NA>")
            tbDwgNoIncr.Text = US.GetSettings("AlignmentDB", "SheetExtract", "DWGNoIncr", "1", "<DEFAULT>", "<NA>")
            tbOverlap.Text = US.GetSettings("AlignmentDB", "SheetExtract", "Overlap", "0.00", "<DEFAULT>", "<NA>")
            ' The saved setting comes back as the text True or False and is converted implicitly
            ' to the Checked Boolean.
            obOverlap.Checked = US.GetSettings("AlignmentDB", "SheetExtract", "OverlapOption", CStr(True), "<DEFAULT>", "<NA>")
            cbToEdge.Checked = US.GetSettings("AlignmentDB", "SheetExtract", "ToEdgeOption", CStr(True), "<DEFAULT>", "<NA>")

            ' Slope stationing is offered only for 3D polyline alignments; every other entity type
            ' is forced to horizontal stationing.
            If AlignEType <> "AcDb3dPolyline" Then
                obHorizontal.Checked = True
                obSlope.Visible = False
            Else
                obHorizontal.Checked = False
                obSlope.Visible = True
                obSlope.Checked = True
            End If

            If IsDBNull(obOverlap.Checked) Then obOverlap.Checked = True
            If IsDBNull(cbToEdge.Checked) Then cbToEdge.Checked = True

            pnlCenterlineSelection.BringToFront()

            Dim AlignSTA, AlignESTA, AlignSSTA, AlignESSTA As Double
            ' At least two stations are needed before begin and end stations are shown; with a
            ' single station or fewer the labels keep their design-time text.
            Dim upperBoundOfStations As Integer = UBound(alignSTAs)
            If upperBoundOfStations > 0 Then
                AlignSTA = alignSTAs(0)
                AlignESTA = alignSTAs(upperBoundOfStations)
                AlignSSTA = alignSSTAs(0)
                AlignESSTA = alignSSTAs(upperBoundOfStations)

                If licenseType < 4 Then
                    lblBsta.Text = Format(AlignSTA, StaFormat)
                    lblEsta.Text = Format(AlignESTA, StaFormat)
                    lblTotLF.Text = Format((AlignESTA - AlignSTA), StaFormat)
                    lblTotLFSS.Text = Format((AlignESSTA - AlignSTA), StaFormat)
                End If
            End If
        Catch ex As Exception
            ' tbName and tbDesc are filled again here when a step above throws.
            tbName.Text = AlignDesc & "-" & tbScale.Text
            tbDesc.Text = AlignDesc & " - " & tbScale.Text
            tbName.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the border rows into BorderDS and BorderBS. On a SQL Server connection only borders of
    ''' the current ProjectID are read; on other connection types the whole border table is read.
    ''' </summary>
    Public Sub Getborders()
        Dim rsBrdr As New ADODB.Recordset
        Dim BorderSQL As String = Nothing
        Dim BorderDA As New OleDb.OleDbDataAdapter
        Try
            If Skyline_Globals.ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then BorderSQL = "Select [bid],[bordername],[path],[desc] From [border] WHERE [ProjID]= " & ProjectID Else BorderSQL = "Select [bid],[bordername],[path],[desc] From [border]"
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' A keyset cursor is used so that RecordCount is known before any row is read.
            rsBrdr.Open(BorderSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If rsBrdr.RecordCount = 0 Then
                MsgBox("There is no active border set up for current project!", vbInformation, "New Vertical Group")
                Exit Sub
            Else
                ' OleDbDataAdapter.Fill copies the ADODB recordset into a Borders table, and
                ' BorderBS is rebuilt over that table; when there are no rows, BorderBS stays
                ' empty.
                BorderDA.Fill(BorderDS, rsBrdr, "Borders")
                BorderBS = New BindingSource(BorderDS, "Borders")

            End If
            ' State 1 means open; the connection is closed again once the rows are copied into the
            ' DataSet.
            If globalDbs.State = 1 Then globalDbs.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Configures the border lookup from BorderBS. The EditValue binding keeps the dropdown and
    ''' BorderBS.Position in step, so changing either one changes the other.
    ''' </summary>
    Private Sub BindBorders()  'dropdown binding
        Try
            DdBorder.DataBindings.Clear()
            DdBorder.Properties.DataSource = BorderBS
            DdBorder.Properties.ForceInitialize()
            DdBorder.Properties.PopulateColumns()
            Dim pDM As String = BorderDS.Tables(0).Columns("BorderName").ColumnName.ToString
            Dim vMM As String = BorderDS.Tables(0).Columns("BID").ColumnName.ToString
            DdBorder.Properties.DisplayMember = pDM
            DdBorder.Properties.ValueMember = vMM
            DdBorder.DataBindings.Add("EditValue", BorderBS, vMM)
            ''init
            DdBorder.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            ' Only the border name, description and path columns are shown in the popup; bid and
            ' any other column stay hidden but remain the value member.
            For i As Int16 = 0 To DdBorder.Properties.Columns.Count - 1
                Select Case DdBorder.Properties.Columns.Item(i).FieldName.ToLower
                    Case "bordername"
                        DdBorder.Properties.Columns.Item(i).Visible = True
                        DdBorder.Properties.Columns.Item(i).Caption = "Border Name"
                    Case "desc"
                        DdBorder.Properties.Columns.Item(i).Visible = True
                        DdBorder.Properties.Columns.Item(i).Caption = "Desc"
                    Case "path"
                        DdBorder.Properties.Columns.Item(i).Visible = True
                        DdBorder.Properties.Columns.Item(i).Caption = "Path"
                    Case Else
                        DdBorder.Properties.Columns.Item(i).Visible = False
                End Select
            Next
            DdBorder.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
            DdBorder.Properties.AutoSearchColumnIndex = 1
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Fills the centerline grid with every alignment of the project and checks the current
    ''' alignment (alignID), so it is selected by default.
    ''' </summary>
    Private Sub LoadCenterlines()
        Dim rSet As New Recordset, sSQL As String
        Dim dTable As New DataTable, sAdapter As New OleDb.OleDbDataAdapter
        Try
            sSQL = "Select [Selected], [AID], [Name] from [Alignment] where ProjID = " & ProjectID
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rSet.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If rSet.RecordCount > 0 Then
                sAdapter.Fill(dTable, rSet)
                lstCenterlines.DataSource = dTable
                For i As Integer = 0 To LstCenterlines_V.Columns.Count - 1
                    LstCenterlines_V.Columns.Item(i).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                    LstCenterlines_V.Columns("Selected").Width = 30
                    LstCenterlines_V.Columns("AID").Width = 15
                    LstCenterlines_V.Columns("Selected").ColumnEdit = RepositoryItemCheckEdit1
                Next
                For i As Integer = 0 To LstCenterlines_V.RowCount - 1
                    ' The Selected cell is set to 1, which the check editor displays as checked;
                    ' cmdGenerateTemp_Click later picks rows by that displayed text.
                    If LstCenterlines_V.GetRowCellValue(i, "AID") = alignID Then LstCenterlines_V.SetRowCellValue(i, "Selected", 1)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reads the draw-area size of the border now chosen. If the query returns several rows, the
    ''' values of the last row are kept.
    ''' </summary>
    Private Sub DdBorder_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DdBorder.EditValueChanged
        Dim rsBrdr As New ADODB.Recordset
        Dim BorderSQL As String = "Select [LenDrawArea],[HgtDrawArea] From [border] where [BID] = " & DdBorder.EditValue
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rsBrdr.Open(BorderSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If rsBrdr.RecordCount > 0 Then
                With rsBrdr
                    Do While Not .EOF
                        lengthPerSheet = CDbl(rsBrdr.Fields.Item("LenDrawArea").Value)
                        heightPerSheet = CDbl(rsBrdr.Fields.Item("HgtDrawArea").Value)
                        .MoveNext()
                    Loop
                    tbinches.Text = lengthPerSheet.ToString
                    tbVinches.Text = heightPerSheet.ToString
                End With
                ' A zero length or height would make an empty sheet box, so Generate is disabled
                ' and the form closes once the message is acknowledged.
                If tbinches.Text = "0" Or tbVinches.Text = "0" Then
                    cmdGenerateTemp.Enabled = False
                    If MsgBox("Error! Draw Area not Set correctly!", vbInformation, "New Vertical Group") = vbOK Then Me.Close()
                Else
                    cmdGenerateTemp.Enabled = True
                End If
            End If
            rsBrdr.Close()
        Catch ex As Exception

        End Try
    End Sub

''' <summary>
''' After the dialog closes, a main form with the expected name reloads the group held in GroupID;
''' any other caller is simply shown again.
''' </summary>
Private Sub NewGroupNorth_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Try
        If Not IsNothing(Mainform) Then
            If Mainform.name = "SkylineMain" Then
                    Mainform.LoadGroup(GroupID)
                Else
                    Mainform.show()
                End If
        End If
    Catch ex As Exception

    End Try
End Sub

''' <summary>
''' Close raises FormClosed, whose handler performs the same main-form step, and this handler then
''' repeats that step after Close returns.
''' </summary>
Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
    Try
        Me.Close()
        If Not IsNothing(Mainform) Then
            If Mainform.name = "SkylineMain" Then
                Mainform.LoadGroup(GroupID)
            Else
                Mainform.show()
            End If
        End If
    Catch ex As Exception
    End Try
End Sub
    ''' <summary>
    ''' Turning overlap off resets it to 0.0 and clears and locks the to-edge option, since that
    ''' option only applies when overlap is on.
    ''' </summary>
    Private Sub obOverlap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles obOverlap.CheckedChanged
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
    Private Sub tbDir_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles tbDir.ButtonClick, tbDir.ButtonPressed
        Dim fileDLG As New FolderBrowserDialog
        Try
            fileDLG.RootFolder = Environment.SpecialFolder.MyComputer
            If fileDLG.ShowDialog() = DialogResult.OK Then tbDir.Text = fileDLG.SelectedPath
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shades the current alignment's row dark gray. HighPriority lets this colour override the
    ''' grid's other row appearances.
    ''' </summary>
    Private Sub LstCenterlines_V_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles LstCenterlines_V.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If e.RowHandle >= 0 Then
            Dim linkID As Long = CLng(View.GetRowCellDisplayText(e.RowHandle, View.Columns("AID")))
            Select Case linkID
                Case alignID
                    e.Appearance.BackColor = Color.DarkGray
                    e.HighPriority = True
                Case Else
            End Select
        End If
    End Sub

    Private Sub LstCenterlines_V_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LstCenterlines_V.ShowingEditor
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        For i As Integer = 0 To LstCenterlines_V.RowCount - 1
            If LstCenterlines_V.GetRowCellValue(i, "AID") = alignID Then
                If sender.FocusedColumn.FieldName = "Selected" Then
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Validates the form, saves its settings, writes the group row, and then computes and writes
    ''' the sheets for each checked alignment. Per alignment it densifies the stations, walks the
    ''' box-by-box sheet layout, and adds one sheet row per box. It finally reloads the group into
    ''' Group and closes the form.
    ''' </summary>
    Private Sub cmdGenerateTemp_Click(sender As Object, e As EventArgs) Handles cmdGenerateTemp.Click

#Region "Declarations"
        Dim SID As Integer, indx1 As Integer
        Dim DNoFormat As String
        Dim rGroup As New Recordset
        Dim rSheetExt As New Recordset
        Dim sSQL As String
        Dim n As Integer, arrayzlength As Integer
        Dim ctlvScale As Double
        Dim AlignSTA, AlignSSTA, AlignESTA, AlignESSTA As Double
        Dim begStaSlope As Double
        Dim endStaSlope As Double
        Dim dTA, sSta1, sTA, eTA As Double
        Dim DrawRedLayout As Boolean = False
        Dim scaleAlignment As Integer
        Dim topLeftX As New ArrayList
        Dim topLeftY As New ArrayList
        Dim botRightX As New ArrayList
        Dim botRightY As New ArrayList
        Dim ActivePort As New ArrayList
        Dim originStaArr As New ArrayList
        Dim staTviewArr As New ArrayList
        Dim sheetStartSta As New ArrayList
        Dim sheetEndSta As New ArrayList
        Dim tempStaStr As BSD_Station
        Dim vHeight, hLength As Double
        Dim selectedAID As String
        Dim aIDsChecked() As String
        Dim tempChkPTs(2) As Double
        Dim cornerPTsArray(7) As Double
        Dim pointsArray0(3) As Double
        Dim pointsArray1(3) As Double
        Dim pointsArray2(3) As Double
        Dim pointsArray3(3) As Double
        Dim newDWGNo As Integer
        Dim tempDwgNo As Integer
        Dim newGrp As BSD_Group
        Dim pointOnAlignX, pointOnAlignY, pointOnAlignZ As Double
#End Region

        Try
            ' Collects the AIDs of checked rows as comma-separated text; for example, checked rows
            ' with AIDs 3 and 7 give 3,7 once the trailing comma is trimmed, which splits into
            ' {"3","7"}.
            For r As Integer = 0 To LstCenterlines_V.RowCount - 1
                If LstCenterlines_V.GetRowCellDisplayText(r, "Selected") = "Checked" Then selectedAID += (LstCenterlines_V.GetRowCellDisplayText(r, "AID") + ",")
            Next
            If selectedAID Is Nothing Then
                MsgBox("At least one centerline has to be selected to create group.", MsgBoxStyle.Information, "New Vertical Group")
                Exit Sub
            End If
            selectedAID = selectedAID.TrimEnd(CChar(","))
            aIDsChecked = selectedAID.Split({","}, StringSplitOptions.None)

            If DdBorder.EditValue < 0 Then
                MsgBox("Please select available border first.", MsgBoxStyle.Information, "Create Vetical Group")
                Exit Sub
            End If

            SaveSetting("AlignmentDB", "SheetExtract", "Border", CStr(DdBorder.EditValue))  'Save a users refresh border selection
            SaveSetting("AlignmentDB", "SheetExtract", "Prefix", CStr(tbPrefix.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNoPrefix", Trim(tbDwgNoPrefix.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNo", CStr(Trim(tbDWGNo.Text)))
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNoIncr", CStr(tbDwgNoIncr.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "Overlap", CStr(tbOverlap.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "OverlapOption", CStr(obOverlap.Checked))
            SaveSetting("AlignmentDB", "SheetExtract", "ToEdgeOption", CStr(cbToEdge.Checked))

            Try
                ' Only OverflowException is handled here. Non-numeric text raises
                ' InvalidCastException, which the outer Catch reports. In both cases no
                ' group row has been written yet.
                tempDwgNo = CInt(tbDWGNo.Text)
            Catch ex As OverflowException
                MsgBox("Start Drawing No. outside bounds of an integer! Please reduce length of value", MsgBoxStyle.Information, "New Vertical Group")
                Exit Sub
            End Try

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' The length of the typed start number chooses the zero-padded format for drawing
            ' numbers, so a start typed as 001 gives the pattern 0## and later numbers are
            ' formatted against a three-place pattern.
            indx1 = Len(tbDWGNo.Text)                      ' handles sheet numbers greater than 999

            If indx1 = 0 Then                             ' accounts for projects using 7 figure sheet numbers
                DNoFormat = "0"
            ElseIf indx1 = 1 Then
                DNoFormat = "0"
            ElseIf indx1 = 2 Then
                DNoFormat = "0#"
            ElseIf indx1 = 3 Then
                DNoFormat = "0##"
            ElseIf indx1 = 4 Then
                DNoFormat = "0###"
            ElseIf indx1 = 5 Then
                DNoFormat = "0####"
            ElseIf indx1 = 6 Then
                DNoFormat = "0#####"
            ElseIf indx1 = 7 Then
                DNoFormat = "0######"
            Else
                DNoFormat = "0#######"
            End If


            ''Group Template
            sSQL = "select top 1 * from [group]"
            ' The select only opens an updatable recordset on the group table for AddNew; the
            ' existing row it returns is not changed.
            rGroup.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            With rGroup
                .AddNew()
                .Fields.Item("Gr_name").Value = tbName.Text
                .Fields.Item("Gr_Description").Value = tbDesc.Text
                .Fields.Item("scale").Value = tbScale.Text

                'Save Values
                Dim drv As Object = DdBorder.GetSelectedDataRow
                ' BorderID comes from the row currently selected in the dropdown, which matches
                ' DdBorder.EditValue through the data binding.
                .Fields.Item("BorderID").Value = drv.Item("bid")

                ' The group's Aid is the current alignment, even when other alignments were
                ' checked; the full list goes into SelectedAIDs.
                .Fields.Item("Aid").Value = alignID
                If tbDir.Text <> "" Then .Fields.Item("directory").Value = tbDir.Text
                If obHorizontal.Checked Then
                    .Fields.Item("statype").Value = 0
                    scaleAlignment = 0
                ElseIf obSlope.Checked Then
                    .Fields.Item("statype").Value = 1
                    scaleAlignment = 1
                End If

                ' Overlap is stored as -1 for to-edge, as the typed value when it is above zero,
                ' and is left unset when it is blank or zero.
                If cbToEdge.Checked Then
                    .Fields.Item("Overlap").Value = -1
                Else
                    If tbOverlap.Text <> "" AndAlso CDbl(tbOverlap.Text) > 0 Then .Fields.Item("Overlap").Value = CDbl(tbOverlap.Text)
                End If
                .Fields.Item("Perp2Line").Value = CBool(cbMLPerp.Checked)
                .Fields.Item("GR_Type").Value = 20
                .Fields.Item("createdby").Value = Environment.UserName
                .Fields.Item("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)
                .Fields.Item("SelectedAIDs").Value = CStr(selectedAID)
                ' The group row is committed before any sheet rows. An exception later in this
                ' method is reported by the outer Catch and leaves this group with only the
                ' sheets written so far.
                .Update()
                ' After Update the new row is read back with MoveLast to obtain its generated
                ' GroupID, which every sheet row below uses.
                .MoveLast()
                GroupID = .Fields.Item("GroupID").Value
            End With

            rGroup.Close()

            n = 0
            newDWGNo = 0

            ' tempDwgNo is set once here and is not reset per alignment, so sheet numbers continue
            ' across alignments; for example, three sheets then two give 1, 2, 3 and then 4, 5.
            tempDwgNo = CInt(tbDWGNo.Text)

            For i As Integer = 0 To aIDsChecked.Length - 1
                ' newDWGNo counts the sheets of the current alignment, and the nine ArrayLists
                ' hold one entry per sheet in the same order, so they are cleared together for
                ' each alignment.
                newDWGNo = 0
                topLeftX.Clear()
                topLeftY.Clear()
                botRightX.Clear()
                botRightY.Clear()
                ActivePort.Clear()
                originStaArr.Clear()
                staTviewArr.Clear()
                sheetStartSta.Clear()
                sheetEndSta.Clear()

                ' The station arrays and alignPTs read below are expected to describe alignment
                ' aIDsChecked(i) after this call.
                glbU.readAlign(CInt(CLng(aIDsChecked(i))), False, False)

                arrayzlength = UBound(alignSTAs) ' upper bound of the alignment stations

                ctlvScale = CDbl(tbScale.Text)
                ' The drawing-area fields feed the box half-sizes used below: vHeight scales the X
                ' extent and hLength scales the Y extent.
                vHeight = CDbl(tbinches.Text)
                hLength = CDbl(tbVinches.Text)

                staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", 1, "<DEFAULT>", "<NA>")

                StaFormat = "##000.00"

                If arrayzlength > 0 Then
                    AlignSTA = alignSTAs(0)
                    AlignESTA = alignSTAs(arrayzlength)
                    AlignSSTA = alignSSTAs(0)
                    AlignESSTA = alignSSTAs(arrayzlength)
                End If

                If IsNothing(FrmStatus) Then FrmStatus = New TemplateStatus
                Try
                    FrmStatus.Show(Me)
                Catch ex As ObjectDisposedException
                    FrmStatus = New TemplateStatus
                    FrmStatus.Show(Me)
                Catch ex As Exception
                    FrmStatus.Visible = True
                End Try

                ' Horizontal mode walks horizontal stations (alignSTAs); slope mode walks slope
                ' stations (alignSSTAs). begStaSlope and endStaSlope bound the walk in whichever
                ' measure is chosen.
                If obHorizontal.Checked Then
                    begStaSlope = AlignSTA
                    endStaSlope = AlignESTA
                    DrawRedLayout = True
                Else
                    begStaSlope = AlignSSTA
                    endStaSlope = AlignESSTA
                    DrawRedLayout = False
                End If

                sTA = begStaSlope

                FrmStatus.ProgressBarControl1.Properties.Minimum = 0
                FrmStatus.ProgressBarControl1.Properties.Maximum = CInt(endStaSlope - begStaSlope)

                Dim leftDownPT(2) As Double
                Dim rightDownPT(2) As Double
                Dim leftUpPT(2) As Double
                Dim rightUpPT(2) As Double
                Dim index1 As Long = 0
                Dim thisPT(2) As Double
                Dim tempPTs(2) As Double
                Dim ptResult As Integer

                ' The densified point count is the station span divided by the scale, truncated;
                ' for example, a span from 0 to 1050 at scale 100 gives incre 10, so columns 0 to
                ' 11 exist, with points at stations 100 to 1000 and the end point in column 11.
                Dim incre As Integer = CInt(Fix((endStaSlope - begStaSlope) / ctlvScale))

                Dim increIn As Double = ctlvScale
                ReDim alignSTAsVertical(incre + 1)
                ReDim alignSSTAsVertical(incre + 1)

                alignSTAsVertical(0) = AlignSTA
                alignSSTAsVertical(0) = AlignSSTA
                For r As Integer = 1 To incre
                    alignSTAsVertical(r) = alignSTAsVertical(0) + increIn * r
                    ' alignSSTAsVertical comes from a fresh ReDim, so each element starts at zero
                    ' and += leaves it equal to the start slope station plus r times the
                    ' increment.
                    alignSSTAsVertical(r) += (alignSSTAsVertical(0) + increIn * r)
                Next r
                alignSTAsVertical(incre + 1) = AlignESTA
                alignSSTAsVertical(incre + 1) = AlignESSTA
                lineDir = False

                Dim firstPT(2) As Double
                Dim secondPT(2) As Double
                ' Row 0 holds X, row 1 holds Y and row 2 holds Z; column 0 is the alignment's
                ' first vertex, with its Z kept, while every other column gets Z = 0.
                ReDim Preserve tempAlignPTs(2, incre + 1)
                tempAlignPTs(0, 0) = alignPTs(0, 0)
                tempAlignPTs(1, 0) = alignPTs(1, 0)
                tempAlignPTs(2, 0) = alignPTs(2, 0)

                firstPT(0) = alignPTs(0, 0)
                firstPT(1) = alignPTs(1, 0)
                firstPT(2) = alignPTs(2, 0)

                Dim pt3d, pt3d2 As Point3d
                Dim ptlineDirAngle As Double
                Dim tSta As Double = begStaSlope + increIn
                For r As Integer = 1 To incre
                    If obHorizontal.Checked = True Then
                        ' The station-to-point helpers return the point through the globals
                        ' ptCalcX and ptCalcY, which are copied into the next column; ptResult is
                        ' not checked.
                        ptResult = glbU.calc_ptFromHSta(tSta, 10)
                    Else
                        ptResult = glbU.calc_ptFromSSta(tSta, 1)
                    End If
                    tempAlignPTs(0, r) = ptCalcX
                    tempAlignPTs(1, r) = ptCalcY
                    tempAlignPTs(2, r) = 0.0
                    tSta = tSta + increIn
                    If tSta > endStaSlope Then
                        tSta = endStaSlope
                        Exit For
                    End If

                Next
                ' Whenever the loop ran, tSta equals endStaSlope here, because its last pass
                ' always overshoots and clamps. With incre = 0 the loop is skipped and tSta is
                ' already past the end, so this block still sets secondPT and the end column.
                If tSta >= endStaSlope Then
                    If obHorizontal.Checked Then
                        ptResult = glbU.calc_ptFromHSta(AlignESTA, 10)
                    Else
                        ptResult = glbU.calc_ptFromSSta(AlignESSTA, 10)
                    End If
                    tempAlignPTs(0, incre + 1) = ptCalcX
                    tempAlignPTs(1, incre + 1) = ptCalcY
                    tempAlignPTs(2, incre + 1) = 0.0
                    secondPT(0) = ptCalcX
                    secondPT(1) = ptCalcY
                    secondPT(2) = 0.0
                End If

                pt3d = New Point3d(firstPT(0), firstPT(1), firstPT(2))
                pt3d2 = New Point3d(secondPT(0), secondPT(1), secondPT(2))

                ' The chord from the alignment start to its end sets the global lineDir: True when
                ' the angle lies between 315 and 360 or from 0 up to 135, and False otherwise.
                ptlineDirAngle = BSD_Acad_Utilities.AngleFromXAxis(pt3d, pt3d2, True)
                If (ptlineDirAngle > 315 And ptlineDirAngle < 360) Or (ptlineDirAngle >= 0 And ptlineDirAngle < 135) Then
                    lineDir = True
                Else
                    lineDir = False
                End If

                ' Each pass lays out one sheet box and advances sTA to the station where the
                ' alignment leaves that box. The walk stops at or near the end station: within 2
                ' units of it, at the same hundredth, or once the last densified column is
                ' reached. For example, with an end of 1500 and sTA at 1498.5, no further sheet is
                ' made.
                While True
                    If sTA >= endStaSlope Or Int(100 * sTA) / 100 >= Int(100 * endStaSlope) / 100 Or Math.Abs(sTA - endStaSlope) < 2 Or index1 = UBound(tempAlignPTs, 2) Then
                        Exit While
                    Else
                        FrmStatus.ProgressBarControl1.EditValue = CInt(sTA - begStaSlope)

                        'Use active alignment
                        dTA = sTA
                        newDWGNo += 1

                        ' The first sheet is centred from the alignment's first point; each later
                        ' sheet starts from tempPTs, the exit point found for the previous sheet.
                        If index1 = 0 Then
                            pointOnAlignX = tempAlignPTs(0, CInt(index1))
                            pointOnAlignY = tempAlignPTs(1, CInt(index1))
                            pointOnAlignZ = tempAlignPTs(2, CInt(index1))
                        ElseIf index1 < UBound(tempAlignPTs, 2) Then
                            pointOnAlignX = tempPTs(0)
                            pointOnAlignY = tempPTs(1)
                            pointOnAlignZ = tempPTs(2)
                        End If
                        Dim CIndex As Integer = CInt(index1)
                        ' The box is centred on the current point, with a half-width of vHeight
                        ' times scale in X and a half-height of hLength times scale in Y; the Down
                        ' points take the larger Y and the Up points the smaller. For example, a
                        ' point at (1000,500) with vHeight 10, hLength 5 and scale 20 gives X from
                        ' 800 to 1200 and Y from 400 to 600.
                        leftDownPT(0) = pointOnAlignX - vHeight * ctlvScale
                        leftDownPT(1) = pointOnAlignY + hLength * ctlvScale
                        leftDownPT(2) = 0

                        rightDownPT(0) = pointOnAlignX + vHeight * ctlvScale
                        rightDownPT(1) = pointOnAlignY + hLength * ctlvScale
                        rightDownPT(2) = 0

                        leftUpPT(0) = pointOnAlignX - vHeight * ctlvScale
                        leftUpPT(1) = pointOnAlignY - hLength * ctlvScale
                        leftUpPT(2) = 0

                        rightUpPT(0) = pointOnAlignX + vHeight * ctlvScale
                        rightUpPT(1) = pointOnAlignY - hLength * ctlvScale
                        rightUpPT(2) = 0

                        Dim startPT(2) As Double
                        ' FindPointOutofBox moves index1 forward to the first densified point
                        ' outside the box, so the segment from idx-1 to idx crosses the box edge
                        ' and tempPTs is set to that crossing.
                        If FindPointOutofBox(index1, leftDownPT, leftUpPT, rightDownPT, rightUpPT, tempAlignPTs) Then
                            Dim idx As Integer = CInt(index1)
                            Dim AlignSlope As Double = (glbU.calc_slope(tempAlignPTs(0, idx - 1), tempAlignPTs(1, idx - 1), tempAlignPTs(0, idx), tempAlignPTs(1, idx)))

                            ' Past the top edge: the X where the line through point idx with slope
                            ' AlignSlope meets that edge. For example, point (1100,650), edge at Y
                            ' 600 and slope 0.5 give X = (600-650)/0.5+1100 = 1000. A zero slope
                            ' uses the middle of the edge instead.
                            If tempAlignPTs(1, idx) > leftDownPT(1) And tempAlignPTs(1, idx) > rightDownPT(1) Then
                                If AlignSlope = 0 Then
                                    tempPTs(0) = leftDownPT(0) + ((rightDownPT(0) - leftDownPT(0)) * 0.5)
                                Else
                                    tempPTs(0) = ((rightDownPT(1) - tempAlignPTs(1, idx)) / AlignSlope) + tempAlignPTs(0, idx)
                                End If
                                tempPTs(1) = rightDownPT(1)
                                tempPTs(2) = 0.0
                            ElseIf tempAlignPTs(1, idx) < leftUpPT(1) And tempAlignPTs(1, idx) < rightUpPT(1) Then
                                If AlignSlope = 0 Then
                                    tempPTs(0) = leftUpPT(0) + ((rightUpPT(0) - leftUpPT(0)) * 0.5)
                                Else
                                    tempPTs(0) = ((rightUpPT(1) - tempAlignPTs(1, idx)) / AlignSlope) + tempAlignPTs(0, idx)
                                End If
                                tempPTs(1) = rightUpPT(1)
                                tempPTs(2) = 0.0
                            ElseIf tempAlignPTs(0, idx) > rightDownPT(0) And tempAlignPTs(0, idx) > rightUpPT(0) Then
                                tempPTs(0) = rightDownPT(0)
                                If AlignSlope = 0 Then
                                    tempPTs(1) = rightUpPT(1) + ((rightDownPT(1) - rightUpPT(1)) * 0.5)
                                Else
                                    tempPTs(1) = ((rightDownPT(0) - tempAlignPTs(0, idx)) * AlignSlope) + tempAlignPTs(1, idx)
                                End If
                                tempPTs(2) = 0.0
                            ElseIf tempAlignPTs(0, idx) < leftDownPT(0) And tempAlignPTs(0, idx) < rightUpPT(0) Then
                                tempPTs(0) = leftUpPT(0)
                                If AlignSlope = 0 Then
                                    tempPTs(1) = leftUpPT(1) + ((leftDownPT(1) - leftUpPT(1)) * 0.5)
                                Else
                                    tempPTs(1) = ((leftUpPT(0) - tempAlignPTs(0, idx)) * AlignSlope) + tempAlignPTs(1, idx)
                                End If
                                tempPTs(2) = 0.0
                            ElseIf idx = UBound(tempAlignPTs, 2) Then
                                tempPTs(0) = tempAlignPTs(0, idx)
                                tempPTs(1) = tempAlignPTs(1, idx)
                                tempPTs(2) = 0.0
                            End If

                        End If

                        thisPT(0) = pointOnAlignX
                        thisPT(1) = pointOnAlignY
                        thisPT(2) = pointOnAlignZ
                        ' startPT is the midpoint between the sheet's start point and its exit
                        ' point, written so that the smaller coordinate is the base; for example,
                        ' (1000,500) and (1000,600) give (1000,550).
                        If tempPTs(0) > thisPT(0) Then
                            startPT(0) = (tempPTs(0) - thisPT(0)) / 2 + thisPT(0)
                        Else
                            startPT(0) = (thisPT(0) - tempPTs(0)) / 2 + tempPTs(0)
                        End If

                        If tempPTs(1) > thisPT(1) Then
                            startPT(1) = (tempPTs(1) - thisPT(1)) / 2 + thisPT(1)
                        Else
                            startPT(1) = (thisPT(1) - tempPTs(1)) / 2 + tempPTs(1)
                        End If
                        startPT(2) = 0.0

                        ' The stored points are the middle-left and middle-right of the viewport:
                        ' both use startPT's Y and lie half of vHeight times scale either side in
                        ' X. With vHeight 10 and scale 20 they lie 100 either side.
                        topLeftX.Add(startPT(0) - vHeight * ctlvScale * 0.5)
                        topLeftY.Add(startPT(1))
                        botRightX.Add(startPT(0) + vHeight * ctlvScale * 0.5)
                        botRightY.Add(startPT(1))
                        ActivePort.Add(True)
                        originStaArr.Add(dTA)
                        'If active alignment, calculate starting and ending sta for viewport
                        tempStaStr = glbU.calcstaVertical(tempPTs(0), tempPTs(1), 0, index1, True)
                        sTA = tempStaStr.hStation
                        staTviewArr.Add(sTA)
                        If obSlope.Checked Then
                            sSta1 = dTA
                            eTA = tempStaStr.SStation
                            sTA = eTA
                        ElseIf obHorizontal.Checked Then
                            sSta1 = dTA
                            eTA = sTA
                        End If

                        sheetStartSta.Add(sSta1)
                        sheetEndSta.Add(eTA)

                    End If

                End While

                ' Opened on the whole sheet table only to append rows; one row is written for each
                ' sheet counted in newDWGNo.
                sSQL = "select [SID], [Aid], [GroupID], [SheetNo], [Beg_Sta], [End_Sta], [dwgname], [dwgno], [VOffset], [Beg_StaEQ], [End_StaEQ], [MidLeftPtX], [MidLeftPtY], [MidRightPtX], [MidRightPtY],[Modified], [MSImage], [MSXref], [PSXref], [Date_Created], [Date_Modified], [CreatedBy] from [sheet]"
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                rGroup.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                For n = 0 To newDWGNo - 1
                    rGroup.AddNew()
                    rGroup.Fields.Item("Aid").Value = CLng(aIDsChecked(i))
                    rGroup.Fields("GroupID").Value = GroupID
                    rGroup.Fields("SheetNo").Value = tempDwgNo

                    ' Horizontal groups store the sheet's start station and the exit horizontal
                    ' station; slope groups store the start station and the exit slope station.
                    ' The EQ columns get the same values.
                    If obHorizontal.Checked Then
                        rGroup.Fields("Beg_Sta").Value = originStaArr(n)
                        rGroup.Fields("End_Sta").Value = staTviewArr(n)

                        rGroup.Fields("Beg_StaEQ").Value = originStaArr(n)
                        rGroup.Fields("End_StaEQ").Value = staTviewArr(n)
                    ElseIf obSlope.Checked Then
                        rGroup.Fields("Beg_Sta").Value = sheetStartSta(n)
                        rGroup.Fields("End_Sta").Value = sheetEndSta(n)

                        rGroup.Fields("Beg_StaEQ").Value = sheetStartSta(n)
                        rGroup.Fields("End_StaEQ").Value = sheetEndSta(n)
                    End If

                    ' Drawing name and drawing number share the formatted sheet number and differ
                    ' only in their prefixes.
                    rGroup.Fields("DWGName").Value = tbPrefix.Text & Format((tempDwgNo), DNoFormat)
                    rGroup.Fields("dwgno").Value = tbDwgNoPrefix.Text & Format((tempDwgNo), DNoFormat)
                    rGroup.Fields("MidLeftPtX").Value = topLeftX(n)
                    rGroup.Fields("MidLeftPtY").Value = topLeftY(n)
                    rGroup.Fields("MidRightPtX").Value = botRightX(n)
                    rGroup.Fields("MidRightPtY").Value = botRightY(n)
                    rGroup.Fields("Modified").Value = ActivePort(n)

                    rGroup.Fields.Item("createdby").Value = Environment.UserName
                    rGroup.Fields.Item("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)

                    rGroup.Update()
                    rGroup.MoveLast()
                    SID = rGroup.Fields("SID").Value

                    tempDwgNo += 1
                Next

                rGroup.Close()
            Next

            FrmStatus.Hide()

            MsgBox("Create new vertical group done!", MsgBoxStyle.Information, "New Vertical Group")

            ' The new group is read back into the shared Group, and its station type is set to
            ' match the choice written as statype.
            newGrp = New BSD_Group
            Group = newGrp.ReadGroup(GroupID)
            Group.GroupStaType = CShort(scaleAlignment)

            ' Closing raises FormClosed, which reloads GroupID on the main form.
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "New Vertical Group")
        End Try
    End Sub


    ''' <summary>
    ''' Scans tempAlignPts forward from index, which is passed ByRef, while each point lies inside
    ''' the box, and leaves index on the first point outside it. It returns True when such a point
    ''' is found or when index reaches the last column. The box test takes X above leftU(0) and at
    ''' most rightU(0), and Y above rightB(1) and at most rightU(1); with the caller's arguments
    ''' these are the box's X and Y limits. If index starts past the last column, or any exception
    ''' occurs, the result is False.
    ''' </summary>
    Private Function FindPointOutofBox(ByRef index As Long, leftU() As Double, leftB() As Double, rightU() As Double, rightB() As Double, ByRef tempAlignPts(,) As Double) As Boolean
        Try
            While Not index > UBound(tempAlignPts, 2)
                ' Reaching the last column counts as leaving the box, so the caller's walk ends
                ' with the end point as the exit.
                If index = UBound(tempAlignPts, 2) Then
                    Return True
                End If

                Dim x As Double = tempAlignPts(0, CInt(index))
                Dim y As Double = tempAlignPts(1, CInt(index))
                Dim z As Double = tempAlignPts(2, CInt(index))

                ' The left and lower bounds are exclusive and the right and upper bounds
                ' inclusive, so a point lying exactly on the left or lower edge counts as outside.
                If x <= rightU(0) And x > leftU(0) And y <= rightU(1) And y > rightB(1) Then
                    index += 1
                Else
                    Return True
                End If
            End While
        Catch ex As Exception
        End Try
        Return FindPointOutofBox
    End Function
End Class
