' Builds a new sheet group for the current alignment. The border table is loaded into a lookup,
' and the selected border's drawing-area length becomes the default length per sheet. The sheet
' count is the alignment's station range divided by length per sheet times scale, rounded up. On
' OK the entries are saved as settings, one group row is written, and the range is cut into
' consecutive sheet rows of that length. Sheet midpoints are then computed and the group is
' reread. The fields totLF, iNos, dNos and linearPerSheet carry values between the load handler
' and the edit handlers. Getborders must run before BindBorders, because binding reads the table
' that Getborders fills.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Publishing
Imports Autodesk.AutoCAD.Runtime
Imports Skyline.AeccUtils
Imports Skyline.SkylineDatatable
Imports Skyline.SqlDataSource

Public Class NewGroup

    ''' <summary>
    ''' Helper used after the OK click: it gets the sheet count and length through calc_shtStas, and
    ''' sheet midpoints through CalcSheetMidLL.
    ''' </summary>
    Dim glbU As New glbUtils
    ''' <summary>
    ''' Form that opened this one, called late-bound when this form closes: LoadGroup if its name is
    ''' SkylineMain, otherwise show.
    ''' </summary>
    Public Mainform As Object

    ''' <summary>
    ''' Getborders replaces this BindingSource with a new one over the "Borders" table in BorderDS,
    ''' so BindBorders binds whichever instance is current when it runs.
    ''' </summary>
    Dim BorderBS As New BindingSource
    Dim BorderDS As New DataSet
    ''' <summary>
    ''' Settings store: the load handler reads defaults from it, and tbScale_EditValueChanged writes
    ''' the scale back on every edit.
    ''' </summary>
    Private US As New BSD_Settings

    Dim tmpInches As Object
    Dim tmpScale As Object
    Dim tmpBorder As Object
    Dim tmpText As String
    Dim tmpEsta As Object
    Dim tmpBsta As Object
    Dim tmpTotLF As Object
    Dim tmpNoShts As String
    Dim tmpLayBorder As Object
    Dim tmpLayCalls As Object
    Dim tmpPrefix As Object
    Dim tmpDwgNo As String
    ''' <summary>
    ''' Horizontal station length set by the load handler and read by CalcSheet and tbinches_Leave;
    ''' cmdOK_Click declares its own local totLF, so the slope length it may use never reaches this
    ''' field.
    ''' </summary>
    Dim totLF As Object
    Dim dNos As Object
    Dim ips As Double
    ''' <summary>
    ''' Sheet count estimate: total length over length-per-sheet times scale, rounded up to a whole
    ''' sheet.
    ''' </summary>
    Public iNos As Integer
    Dim strgroup As String
    Dim StaFormat As String = "##000.00"
    ''' <summary>
    ''' Drawing-area length of the selected border, rounded to one decimal; it is the default length
    ''' per sheet and the limit checked when that length is edited.
    ''' </summary>
    Dim linearPerSheet As Double

    ''' <summary>
    ''' Fills BorderDS with the borders, restricted to the current project only on a SQL Server
    ''' connection. The shared connection is opened if closed and closed again afterwards.
    ''' </summary>
    Sub Getborders()
        Dim RS As New ADODB.Recordset
        Dim DA As New OleDb.OleDbDataAdapter
        Dim SQL As String

        ' The project filter uses a positional ? parameter, so the parameter appended below must
        ' stay the only one and in this position.
        If Skyline_Globals.ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            SQL = "Select [bid],[bordername],[path],[desc] From [border] WHERE [ProjID]= ?"
        Else
            SQL = "Select [bid],[bordername],[path],[desc] From [border]"
        End If
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = globalDbs
            Cmd.CommandText = SQL
            If Skyline_Globals.ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                Cmd.Parameters.Append(Cmd.CreateParameter("ProjID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , ProjectID))
            End If
            RS.Open(Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            ' With no rows the user is told and the form is closed. The code still goes on to fill
            ' an empty table so the binding step has columns to read.
            If RS.RecordCount < 1 Then
                MsgBox("There is no active border set up for current project!", MsgBoxStyle.Information, "New Group")
                If globalDbs.State = 1 Then globalDbs.Close()
                Me.Close()
            End If
            BorderDS.Clear()
            ' OleDbDataAdapter copies the ADO recordset into a DataTable named "Borders", which is
            ' the name the new BindingSource looks up.
            DA.Fill(BorderDS, RS, "Borders")
            BorderBS = New BindingSource(BorderDS, "Borders")
            If globalDbs.State = 1 Then globalDbs.Close()

        Catch myerror As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(myerror.Message, vbApplicationModal)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the border lookup to BorderBS, showing BorderName and returning BID. The EditValue
    ''' binding to the same BID column means moving BorderBS.Position selects that border, which the
    ''' load handler relies on.
    ''' </summary>
    Private Sub BindBorders()
        Dim RowCount As Integer
        Dim clm As String
        Dim FNm As String
        Dim colName As String
        Dim ValMem As String
        Dim col As Short
        DdBorder.DataBindings.Clear()

        DdBorder.Properties.DataSource = BorderBS
        DdBorder.Properties.ForceInitialize()
        DdBorder.Properties.PopulateColumns()

        ' DataColumnCollection lookup falls back to a case-insensitive match, so this returns the
        ' column's actual spelling as selected (bordername, bid) for the display and value
        ' members.
        colName = BorderDS.Tables(0).Columns.Item("BorderName").ColumnName.ToString
        ValMem = BorderDS.Tables(0).Columns.Item("BID").ColumnName.ToString

        DdBorder.Properties.DisplayMember = colName
        DdBorder.Properties.ValueMember = ValMem

        DdBorder.DataBindings.Add("EditValue", BorderBS, ValMem)

        DdBorder.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup

        ' Of the populated columns, only bordername, desc and path stay visible; bid and any other
        ' column are hidden.
        For col = 0 To DdBorder.Properties.Columns.Count - 1
            FNm = DdBorder.Properties.Columns(col).FieldName.ToLower
            Select Case FNm
                Case "bordername"
                    DdBorder.Properties.Columns(col).Visible = True
                    DdBorder.Properties.Columns(col).Caption = "Border Name"
                Case "desc"
                    DdBorder.Properties.Columns(col).Visible = True
                    DdBorder.Properties.Columns(col).Caption = "Desc"
                Case "path"
                    DdBorder.Properties.Columns(col).Visible = True
                    DdBorder.Properties.Columns(col).Caption = "Path"
                Case Else
                    DdBorder.Properties.Columns(col).Visible = False
            End Select

        Next
        DdBorder.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
        ' With the select's column order (bid, bordername, path, desc), index 1 makes typing
        ' search on the border name.
        DdBorder.Properties.AutoSearchColumnIndex = 1
    End Sub

    ''' <summary>
    ''' Reads the drawing-area length of the newly selected border into linearPerSheet and shows it
    ''' as the length per sheet. A zero length blocks OK and closes the form.
    ''' </summary>
    Private Sub DdBorder_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DdBorder.EditValueChanged
        Dim SQL As String
        Dim RS As New ADODB.Recordset

        SQL = "Select [LenDrawArea],[HgtDrawArea] From [border] where [BID] = ?"
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = globalDbs
        Cmd.CommandText = SQL
        Cmd.Parameters.Append(Cmd.CreateParameter("BID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , DdBorder.EditValue))
        RS.Open(Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If RS.RecordCount > 0 Then

            ' If several rows match, the last one wins; if none match, linearPerSheet keeps its
            ' previous value.
            Do While RS.EOF = False

                linearPerSheet = RS.Fields("LenDrawArea").Value
                RS.MoveNext()

            Loop

            ' Rounds to one decimal with CInt's round-half-to-even: 22.25 becomes 222.5, CInt
            ' gives 222, and the result is 22.2.
            linearPerSheet = CInt(linearPerSheet * 10) / 10
        End If

        RS.Close()

        ' Setting the text raises tbinches_EditValueChanged, which refreshes the linear-feet box
        ' and the sheet count.
        tbinches.Text = linearPerSheet.ToString

        If tbinches.Text = "0" Then
            cmdOK.Enabled = False
            If MsgBox("Draw Area Height not Set for border! Please open Border form and set Draw Area!", vbOKOnly + vbInformation, "New Group") = vbOK Then

                Me.Close()

            End If
        Else
            cmdOK.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' GroupID is the shared current-group value. After OK it holds the group just created; after
    ''' Cancel it holds whatever it held before.
    ''' </summary>
    Private Sub NewGroupForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Not IsNothing(Mainform) Then
            If Mainform.name = "SkylineMain" Then
                Mainform.LoadGroup(GroupID, True)
            Else
                Mainform.show
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the borders, reselects the border saved last time, fills the inputs from saved
    ''' settings, picks the station type from the alignment entity type and shows the station range
    ''' and estimated sheet count.
    ''' </summary>
    Private Sub NewGroupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormTransparentcy(Me)

        ' Any error skips straight to L0, so the name and description are still filled even when
        ' borders or stations fail to load.
        On Error GoTo L0

        chkEditApplyFilter.Properties.Caption = " Apply filter to this group of sheets with negative" & Environment.NewLine & " offset (Left) or positive offset (Right) crossings"

        radGrpLeftRightGroup.Enabled = chkEditApplyFilter.Checked

        ' Saved border id; it is compared as text with each row's bid so the matching row becomes
        ' current and fires the border change handler.
        tmpBorder = US.GetSettings("AlignmentDB", "SheetExtract", "Border", "", "<DEFAULT>", "<NA>")

        Getborders()
        BindBorders()
        For r As Integer = 0 To BorderBS.Count - 1
            If CStr(CType(BorderBS(r), DataRowView)("bid")) = tmpBorder Then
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

        ' Only an alignment taken from a 3D polyline offers slope stationing, and there slope is
        ' preselected.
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

        Dim maxPnt As Integer
        Dim BSta As Double
        Dim ESta As Double
        Dim ESSta As Double

        ' alignSTAs and alignSSTAs hold horizontal and slope stations per alignment point; at
        ' least two points are needed for a range.
        maxPnt = UBound(alignSTAs)
        If maxPnt > 0 Then
            BSta = alignSTAs(0)
            ESta = alignSTAs(maxPnt)
            ESSta = alignSSTAs(maxPnt)
            lblBsta.Text = Format(BSta, StaFormat)
            lblEsta.Text = Format(ESta, StaFormat)
            lblTotLF.Text = Format(ESta - BSta, "###0.00")
            lblTotLFSS.Text = Format(ESSta - BSta, "###0.00")
            totLF = ESta - BSta
            ' Example: BSta 1000 and ESta 2350 give totLF 1350; with 36 per sheet at scale 20 each
            ' sheet covers 720, dNos is 1.875 and iNos is 2.
            dNos = totLF / (tbinches.Text * tbScale.Text)
            iNos = Fix(dNos)

            If dNos - iNos > 0 Then
                iNos = iNos + 1
            End If

            lblNoShts.Text = Format(iNos, "###0")

        End If

' Reached both normally and from the error handler; the name and description combine the alignment
' description with the scale.
L0:
        tbName.Text = AlignDesc & "-" & tbScale.Text
        tbDesc.Text = AlignDesc & " - " & tbScale.Text
        tbName.Focus()
    End Sub
    ''' <summary>
    ''' Validates the entries and stores them as settings, then writes the group row and one sheet
    ''' row per sheet. Finally it computes sheet midpoints, rereads the group and closes the form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim accumLen As Double
        Dim BeginSta As Double
        Dim EndSta As Double
        Dim EndStation As Double
        Dim maxPnt As Integer
        Dim BSta As Double
        Dim ESta As Double
        Dim Leng As Double
        Dim NumberofSheets As Integer

        Dim BeginSSta As Double
        Dim EndSSta As Double
        Dim RetVal As Integer
        Dim SID As Integer
        Dim s As Double
        Dim b As Double
        Dim bidQuery As String
        Dim RS As New ADODB.Recordset
        Dim RSCopy As New ADODB.Recordset
        Dim StationType As Integer
        Dim StaPrecision As Object
        Dim strgroup As String
        Dim totLF As Double
        Dim tmpDwgNo As Integer

        Dim SelectiveOverlap As Boolean
        Dim ToEdgeOverlap As Boolean

        ' A negative border value is taken as no border chosen; nothing is saved or written in
        ' that case.
        If DdBorder.EditValue < 0 Then
            MsgBox("Please select available border first.", MsgBoxStyle.Information, "Create Group")
            Exit Sub
        Else
            SaveSetting("AlignmentDB", "SheetExtract", "Border", CStr(DdBorder.EditValue))
            SaveSetting("AlignmentDB", "SheetExtract", "Prefix", tbPrefix.Text)
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNoPrefix", Trim(tbDwgNoPrefix.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNo", Trim(tbDWGNo.Text))
            SaveSetting("AlignmentDB", "SheetExtract", "DWGNoIncr", tbDwgNoIncr.Text)
            SaveSetting("AlignmentDB", "SheetExtract", "Overlap", tbOverlap.Text)
            SaveSetting("AlignmentDB", "SheetExtract", "OverlapOption", CStr(obOverlap.Checked))
            SaveSetting("AlignmentDB", "SheetExtract", "ToEdgeOption", CStr(cbToEdge.Checked))

            ' padBeg and padEnd are shared values for later steps; the begin pad is also
            ' subtracted from the first sheet's end station below.
            padBeg = CDbl(tbBegDis.Text)
            padEnd = CDbl(tbEndDis.Text)

            Dim tmpCol As Object
            Dim DbScale As Double

            Try
                ' The start number is read before the group row is written, so a start number
                ' beyond the Integer range or not a number stops with nothing written.
                tmpDwgNo = CInt(tbDWGNo.Text)
            Catch myE As OverflowException
                MsgBox("Start Drawing No. outside bounds of an integer! Please reduce length of value", MsgBoxStyle.Information, "New Group")
                Exit Sub
            Catch myE As InvalidCastException
                MsgBox("Start Drawing No. must be a whole number.", MsgBoxStyle.Information, "New Group")
                Exit Sub

            End Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            Dim lent As Integer
            Dim frm As String
            Dim m As Integer
            Dim i As Integer
            ' The pad width follows the typed start number, up to eight digits: "001" gives "0##",
            ' so sheets print as 001, 002 and so on.
            lent = Len(tbDWGNo.Text)

            If lent = 0 Then
                frm = "0"
            ElseIf lent = 1 Then
                frm = "0"
            ElseIf lent = 2 Then
                frm = "0#"
            ElseIf lent = 3 Then
                frm = "0##"
            ElseIf lent = 4 Then
                frm = "0###"
            ElseIf lent = 5 Then
                frm = "0####"
            ElseIf lent = 6 Then
                frm = "0#####"
            ElseIf lent = 7 Then
                frm = "0######"
            Else
                frm = "0#######"
            End If

            strgroup = "select top 1 * from [group]"
            ' A one-row dynamic, optimistic recordset over the group table is enough for AddNew
            ' and Update.
            RS.Open(strgroup, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            With RS
                .AddNew()
                .Fields.Item("Gr_name").Value = tbName.Text
                .Fields.Item("Gr_Description").Value = tbDesc.Text
                .Fields.Item("scale").Value = tbScale.Text
                ' The selected lookup row is a DataRowView, so "bid" is read by column name.
                Dim selele As Object = DdBorder.GetSelectedDataRow
                .Fields.Item("BorderID").Value = selele.Item("bid")

                .Fields.Item("Aid").Value = alignID

                If tbDir.Text <> "" Then
                    .Fields.Item("directory").Value = tbDir.Text
                End If
                .Fields.Item("PadBegSht").Value = tbBegDis.Text
                .Fields.Item("PadEndSht").Value = tbEndDis.Text
                If obHorizontal.Checked = True Then
                    .Fields.Item("statype").Value = 0
                    StationType = 0
                ElseIf obSlope.Checked = True Then
                    .Fields.Item("statype").Value = 1
                    StationType = 1
                End If
                ' Overlap -1 marks overlap-to-edge. Otherwise a positive typed overlap is stored
                ' as given, and an empty or non-positive one as 0.
                If cbToEdge.Checked = True Then
                    .Fields.Item("Overlap").Value = -1
                Else
                    If tbOverlap.Text <> "" AndAlso tbOverlap.Text > 0 Then
                        .Fields.Item("Overlap").Value = CDbl(tbOverlap.Text)
                    Else
                        .Fields.Item("Overlap").Value = 0
                    End If
                End If

                .Fields.Item("Perp2Line").Value = cbMLPerp.Checked


                ' A filter needs a side. Note that LeftRight is written whenever a side is chosen,
                ' even if the filter box is unchecked.
                If chkEditApplyFilter.Checked And IsNothing(radGrpLeftRightGroup.EditValue) Then
                    MsgBox("Please select the Filter option!", MsgBoxStyle.Information, "New Group")
                    Exit Sub
                Else

                    If Not IsNothing(radGrpLeftRightGroup.EditValue) Then
                        If radGrpLeftRightGroup.EditValue = 0 Then

                            .Fields.Item("LeftRight").Value = 0
                        ElseIf radGrpLeftRightGroup.EditValue = 1 Then


                            .Fields.Item("LeftRight").Value = 1
                        End If

                    End If

                End If


                .Fields.Item("createdby").Value = Environment.UserName
                .Fields.Item("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)
                .Update()
                ' The new GroupID is read by moving to the last record after Update, and the sheet
                ' rows below are keyed to it.
                .MoveLast()
                GroupID = .Fields.Item("GroupID").Value
            End With
            RS.Close()
            i = 0

            maxPnt = UBound(alignSTAs)
            dbscale = tbScale.Text
            Leng = tbinches.Text
            tmpCol = CInt(US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", 1, "<DEFAULT>", "<NA>"))
            StaPrecision = "##000.00"
            ' totLF is the horizontal range or the slope range, depending on the chosen station
            ' type, and it drives the sheet count.
            If maxPnt > 0 Then

                BSta = alignSTAs(0)
                ESta = alignSTAs(maxPnt)
                BeginSSta = alignSSTAs(0)
                EndSSta = alignSSTAs(maxPnt)

                lblBsta.Text = Format(BSta, "#0+00.00")
                lblEsta.Text = Format(ESta, "#0+00.00")
                lblTotLF.Text = Format(ESta - BSta, "###0.00")
                lblTotLFSS.Text = Format(EndSSta - BSta, "###0.00")

                If obHorizontal.Checked = True Then
                    totLF = ESta - BSta
                ElseIf obSlope.Checked = True Then
                    totLF = EndSSta - BeginSSta
                End If

                s = totLF / (Leng * dbscale)
                NumberofSheets = Fix(s)
                If s - NumberofSheets > 0 Then
                    NumberofSheets = NumberofSheets + 1
                End If

            End If

            ' b is the station length one sheet covers, scale times length per sheet, for example
            ' 20 × 36 = 720.
            b = dbscale * Leng
            ' The count is recomputed after each fallback. A zero length per sheet or a
            ' non-positive scale is replaced with 10.00, and the last block decides
            ' NumberofSheets.
            If Leng > 0 Then
                s = totLF / (Leng * dbscale)
                NumberofSheets = Fix(s)
                If s - NumberofSheets > 0 Then
                    NumberofSheets = NumberofSheets + 1
                End If
            Else
                Leng = "10.00"
                s = totLF / (Leng * dbscale)
                NumberofSheets = Fix(s)
                If s - NumberofSheets > 0 Then
                    NumberofSheets = NumberofSheets + 1
                End If
            End If

            If dbscale > 0 Then
                s = totLF / (Leng * dbscale)
                NumberofSheets = Fix(s)
                If s - NumberofSheets > 0 Then
                    NumberofSheets = NumberofSheets + 1
                End If
            Else
                dbscale = "10.00"
                s = totLF / (Leng * dbscale)
                NumberofSheets = Fix(s)
                If s - NumberofSheets > 0 Then
                    NumberofSheets = NumberofSheets + 1
                End If
            End If

            RetVal = glbU.calc_shtStas(NumberofSheets, totLF, b)

            strgroup = "select [SID], [Aid], [GroupID], [SheetNo], [Beg_Sta], [End_Sta], [dwgname], [dwgno], [VOffset], [Beg_StaEQ], [End_StaEQ], [MSImage], [MSXref], [PSXref], [BuiltFile], [Date_Created], [CreatedBy] from [sheet]"
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            RS.Open(strgroup, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            ' Sheets start at the first horizontal or slope station, matching the chosen station
            ' type.
            If obHorizontal.Checked = True Then
                accumLen = BSta
            Else
                accumLen = BeginSSta
            End If

            Dim DWGIncr As Integer
            DWGIncr = CInt(tbDwgNoIncr.Text)
            ' One sheet row per sheet. The sheet number runs from the start number in steps of the
            ' increment, for example 1, 3, 5 with an increment of 2.
            For i = 0 To NumberofSheets - 1

                RS.AddNew()

                RS.Fields.Item("Aid").Value = alignID
                RS.Fields.Item("GroupID").Value = GroupID
                RS.Fields.Item("SheetNo").Value = CInt(tmpDwgNo) + i * CInt(DWGIncr)
                RS.Fields.Item("Beg_Sta").Value = accumLen
                RS.Fields.Item("Beg_StaEQ").Value = accumLen
                BeginSta = accumLen
                ' The last sheet always ends at the alignment end and the first is shortened by
                ' the begin pad. Example: start 1000, b 720, pad 50 gives 1000–1670, then
                ' 1670–2390, and the last sheet ends at ESta.
                If i = NumberofSheets - 1 Then
                    If obHorizontal.Checked = True Then
                        RS.Fields.Item("End_Sta").Value = ESta
                        RS.Fields.Item("End_StaEQ").Value = ESta
                        EndSta = ESta
                    Else
                        RS.Fields.Item("End_Sta").Value = EndSSta

                        RS.Fields.Item("End_StaEQ").Value = EndSSta
                        EndSta = EndSSta
                    End If
                ElseIf i = 0 Then
                    RS.Fields.Item("End_Sta").Value = accumLen + b - tbBegDis.Text
                    RS.Fields.Item("End_StaEQ").Value = accumLen + b - tbBegDis.Text
                    EndSta = accumLen + b - tbBegDis.Text
                Else
                    RS.Fields.Item("End_Sta").Value = accumLen + b
                    RS.Fields.Item("End_StaEQ").Value = accumLen + b
                    EndSta = accumLen + b
                End If
                EndStation = EndSta


                ' Station-range naming uses the begin and end stations, for example 1670 formats
                ' as 16+70.00. Otherwise the sheet number padded with frm is used.
                If chkStaionRange.Checked = True Then
                    RS.Fields.Item("DWGName").Value = tbPrefix.Text & Format(BeginSta, "#0+00.00") & "-" & Format(EndStation, "#0+00.00")
                    RS.Fields.Item("dwgno").Value = Trim(tbDwgNoPrefix.Text) & Format(BeginSta, "#0+00.00") & "-" & Format(EndStation, "#0+00.00")
                Else
                    RS.Fields.Item("DWGName").Value = tbPrefix.Text & Format(CInt(tmpDwgNo) + i * CInt(DWGIncr), frm)
                    RS.Fields.Item("dwgno").Value = Trim(tbDwgNoPrefix.Text) & Format(CInt(tmpDwgNo) + i * CInt(DWGIncr), frm)
                End If
                RS.Fields.Item("VOffset").Value = 0.0
                If tbDir.Text <> "" Then
                    ' The built file path is the chosen folder joined with the drawing name,
                    ' written only when a folder was picked.
                    RS.Fields.Item("BuiltFile").Value = tbDir.Text + "\" + RS.Fields.Item("DWGName").Value
                End If

                RS.Fields.Item("createdby").Value = Environment.UserName
                RS.Fields.Item("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)

                RS.Update()
                RS.MoveLast()
                SID = RS.Fields.Item("SID").Value

                ' The next sheet starts where this one ended, following the same first-sheet pad
                ' rule as End_Sta.
                If i = 0 Then
                    accumLen = accumLen + b - tbBegDis.Text
                Else
                    accumLen = accumLen + b
                End If
            Next

            RS.Close()


            ' The connection is closed before CalcSheetMidLL runs on the stored sheets.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If


            glbU.CalcSheetMidLL(GroupID)

            Dim tmpGroup As New BSD_Group
            ' The shared Group is reread from the database, then given the station type chosen
            ' here.
            Group = tmpGroup.ReadGroup(GroupID)
            Group.GroupStaType = StationType
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Recomputes the sheet count from the horizontal totLF. Any error shows "~~" and disables OK;
    ''' success enables OK.
    ''' </summary>
    Private Sub CalcSheet()
        On Error Resume Next

        If tbScale.Text > 0 Then
            dNos = totLF / (tbinches.Text * tbScale.Text)
            iNos = Fix(dNos)

            ' CBool is True for any non-zero remainder, so any fraction of a sheet adds one sheet.
            If CBool(dNos - iNos) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        Else
            ' Only a scale of exactly 0 becomes 10.00, and setting the text raises
            ' tbScale_EditValueChanged. A negative scale is used as is.
            If tbScale.Text = 0 Then
                tbScale.Text = "10.00"
            End If

            dNos = totLF / (tbinches.Text * tbScale.Text)
            iNos = Fix(dNos)

            If CBool(dNos - iNos) Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")
        End If


        If Err.Number <> 0 Then
            lblNoShts.Text = "~~"
            cmdOK.Enabled = False
        Else
            cmdOK.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' A length per sheet above the border's draw area needs confirmation; Cancel restores the
    ''' draw-area length. Linear feet are then updated as scale times length, and the count is
    ''' refreshed.
    ''' </summary>
    Private Sub tbinches_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbinches.EditValueChanged

        If tbinches.Text <> "" And IsNumeric(tbinches.Text) = True And tbScale.Text <> "" And IsNumeric(tbScale.Text) = True Then
            If tbinches.Text > linearPerSheet Then
                If MsgBox("Exceeds Draw Area! Continue?", vbOKCancel, "New Group") = MsgBoxResult.Cancel Then
                    tbinches.Text = linearPerSheet.ToString
                End If
            End If

            ' This raises Tblf_EditValueChanged, which rewrites tbinches only when its quotient
            ' differs, so the two handlers do not loop.
            Tblf.Text = tbScale.Text * tbinches.Text
        End If
        CalcSheet()

    End Sub
    ''' <summary>
    ''' The scale is saved on every edit, and linear feet follow the new scale.
    ''' Tblf_EditValueChanged then recounts the sheets.
    ''' </summary>
    Private Sub tbScale_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbScale.EditValueChanged
        US.SaveSettings("AlignmentDB", "SheetExtract", "Scale", tbScale.Text, "NA", "NA", "NA", "NA", "NA", False)

        If tbinches.Text <> "" And IsNumeric(tbinches.Text) = True And tbScale.Text <> "" And IsNumeric(tbScale.Text) = True Then
            Tblf.Text = tbScale.Text * tbinches.Text
        End If

    End Sub
    ''' <summary>
    ''' Recounts sheets when focus leaves the length-per-sheet box.
    ''' </summary>
    Private Sub tbinches_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbinches.Leave

        If IsNumeric(tbinches.Text) AndAlso tbinches.Text > 0 Then
            dNos = totLF / (tbinches.Text * tbScale.Text)
            iNos = Fix(dNos)

            If dNos - iNos > 0 Then
                iNos = iNos + 1
            End If

            lblNoShts.Text = Format(iNos, "###0")
        Else
            ' A zero, negative or non-numeric length per sheet is replaced by 10.00 before counting.
            tbinches.Text = "10.00"

            dNos = totLF / (tbinches.Text * tbScale.Text)
            iNos = Fix(dNos)
            If dNos - iNos > 0 Then
                iNos = iNos + 1
            End If
            lblNoShts.Text = Format(iNos, "###0")

        End If

    End Sub


    ''' <summary>
    ''' Station-range names ignore the start number and increment. Unchecking re-enables both and
    ''' resets them to 1.
    ''' </summary>
    Private Sub chkStaionRange_CheckedChanged(sender As Object, e As EventArgs) Handles chkStaionRange.CheckedChanged
        If chkStaionRange.Checked = True Then
            tbDWGNo.Enabled = False
            tbDwgNoIncr.Enabled = False
        Else
            tbDWGNo.Enabled = True
            tbDwgNoIncr.Enabled = True
            tbDWGNo.EditValue = 1
            tbDwgNoIncr.Value = 1
        End If


    End Sub

    Private Sub chkEditApplyFilter_CheckedChanged(sender As Object, e As EventArgs) Handles chkEditApplyFilter.CheckedChanged
        radGrpLeftRightGroup.Enabled = chkEditApplyFilter.Checked
    End Sub

    ''' <summary>
    ''' Derives length per sheet from linear feet and scale, for example 720 / 20 = 36, then
    ''' recounts. Errors from non-numeric input are ignored.
    ''' </summary>
    Private Sub Tblf_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tblf.EditValueChanged
        On Error Resume Next

        If IsNumeric(tbScale.Text) = True And IsNumeric(Tblf.Text) = True Then
            If tbinches.Text <> Tblf.Text / tbScale.Text Then
                tbinches.Text = Tblf.Text / tbScale.Text
            End If
        End If

        CalcSheet()
    End Sub

    ''' <summary>
    ''' Turning overlap off zeroes the overlap and clears overlap-to-edge, so cmdOK_Click stores 0
    ''' for Overlap.
    ''' </summary>
    Private Sub obOverlap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obOverlap.CheckedChanged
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
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub
    Private Sub cmdBorder_Click(sender As System.Object, e As System.EventArgs) Handles cmdBorder.Click

    End Sub
    ''' <summary>
    ''' Handles both ButtonClick and ButtonPressed. The picked folder becomes the group's directory
    ''' and the prefix of each sheet's BuiltFile.
    ''' </summary>
    Private Sub tbDir_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles tbDir.ButtonClick, tbDir.ButtonPressed
        Dim FBD As New FolderBrowserDialog
        Try
            FBD.RootFolder = Environment.SpecialFolder.MyComputer
            If FBD.ShowDialog() = DialogResult.OK Then
                tbDir.Text = FBD.SelectedPath
            End If

        Catch myerror As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(myerror.Message, vbApplicationModal)
        End Try
    End Sub

    ''' <summary>
    ''' While the perpendicular option is on, overlap-to-edge cannot be changed, but its checked
    ''' state is kept.
    ''' </summary>
    Private Sub cbMLPerp_CheckedChanged(sender As Object, e As EventArgs) Handles cbMLPerp.CheckedChanged
        If cbMLPerp.Checked = True Then
            cbToEdge.Enabled = False
        Else
            cbToEdge.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads the border rows into BorderDS and a new BindingSource.
    ''' </summary>
    Private Sub btnBorderRefresh_Click(sender As Object, e As EventArgs) Handles btnBorderRefresh.Click
        Getborders()
    End Sub
End Class
