' Collects the settings for a plat sheet group and then creates the group's Group and Plat
' records, one record for each closed property outline. The settings are the border, the fixed or
' automatic scale, the units, the file and drawing-number prefixes, the start number and the
' increment. Load restores each setting from the SkylinePlat defaults. Load also fills the border
' lookup through Getborders and then BindBorders, proposes a group name and shows the alignment's
' station range. Most edit handlers write their value back as defaults. Picking a border reads its
' draw-area length, and a zero length disables OK. The OK click writes the group, sizes a tile
' around each property, writes its Plat row and finally erases the tile outlines; closing then
' asks the main form to reload the group.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.OleDb
Imports Skyline.clsMain

Public Class frmPlatSheetSets
    ''' <summary>
    ''' Set by the opener; on close a form named "SkylineMain" is told to reload the new group, any
    ''' other form is shown again, and cmdOK calls PopGroup(-1) on it.
    ''' </summary>
    Public Property Mainform As SkylineMain
    Dim glbU As New glbUtils
    ''' <summary>
    ''' Getborders assigns a new BindingSource over BorderDS on each call, so DdBorder sees the new
    ''' instance only after BindBorders binds it again.
    ''' </summary>
    Dim BorderBS As New BindingSource
    ''' <summary>
    ''' Holds the single "Borders" table filled from the border query; BindBorders reads its first
    ''' table for the display and value column names.
    ''' </summary>
    Dim BorderDS As New DataSet
    Dim US As New TORRAVIO_Settings
    ''' <summary>
    ''' Draw-area length of the selected border, rounded to one decimal; a value of zero keeps OK
    ''' disabled.
    ''' </summary>
    Dim linearPerSheet As Double
    ''' <summary>
    ''' Shows at least three integer digits and two decimals, so station 45.5 displays as "045.50".
    ''' </summary>
    Dim StaFormat As String = "##000.00"
    Dim tmpLayBorder, tmpLayCalls, tmpPrefix As Object
    Dim tmpDwgNo As String
    Dim totLF As Object
    Dim dNos As Object
    ''' <summary>
    ''' Stays False while Load runs, so restoring the saved border does not save it again; the
    ''' Finally block sets it even if Load fails.
    ''' </summary>
    Dim isloaded As Boolean = False

    Private Sub frmPlatGroup_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Skyline.BSD_Form_support.SetFormTransparentcy(Me)
            workingDocument = Skyline.AcadUtil.GetCurrentDocument
            ' Must run before BindBorders, which reads the column names from BorderDS.Tables(0).
            Getborders()
            BindBorders()
            ProjectConnectionString = Skyline_Globals.AlignDB
            Dim layers As SortedList(Of String, ObjectId) = AcadUtil.GetDrawingLayers()

            Dim dt As New DataTable
            dt.Columns.Add("LayerName", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Linetype", GetType(String))

            Dim row As DataRow


            ' Each layer's name fills both the LayerName and Description columns, and its linetype
            ' comes from the layer's ObjectId.
            For Each lay As KeyValuePair(Of String, ObjectId) In layers
                row = dt.NewRow
                row(0) = lay.Key
                row(1) = lay.Key
                row(2) = AcadUtil.GetLineTypeFromLayer(lay.Value, Nothing)
                dt.Rows.Add(row)
            Next

            ' The stored border ID is converted to Int32, and assigning EditValue raises
            ' DdBorder_EditValueChanged, which reads that border's draw area; a non-numeric stored
            ' value throws into the silent catch and leaves the later fields unfilled.
            Dim BorderName As String = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "BorderName", Nothing)
            If BorderName <> "" Then
                DdBorder.EditValue = Convert.ToInt32(BorderName)
            End If

            ' 1 selects metric and 0 selects US; any other value leaves both boxes unchecked.
            Dim UnitSetting As Integer = ProjUnits
            Select Case UnitSetting
                Case 1
                    chkMetricUnits.Checked = True
                Case 0
                    chkUSUnits.Checked = True
            End Select

            tbScale.Text = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "Scale", Nothing)
            ' A fixed-scale form with no stored scale falls back to 1.
            If tbScale.Text = "" And chkAutoScale.Checked = False Then tbScale.Text = 1
            tbPrefix.Text = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "FnamePrefix", Nothing)

            If tbPrefix.Text = "" Then tbPrefix.Text = "SHT"

            tbDwgNoPrefix.Text = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "DWGPrefix", Nothing)
            If tbDwgNoPrefix.Text = "" Then tbDwgNoPrefix.Text = "P1-"


            tbDWGNo.Text = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "DWGStart", Nothing)
            If tbDWGNo.Text = "" Then
                tbDWGNo.Text = "001"
                ' A missing start number is stored right away so the next load finds "001".
                Skyline.Globals.SaveDefaultSetting("SheetGroup", "DWGStart", "001", "SkylinePlat", Nothing)
            End If
            Dim DrawingNoIncr As String = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "DWGIncrement", Nothing)
            If DrawingNoIncr = "" Then
                tbDwgNoIncr.Text = "1"
            Else
                tbDwgNoIncr.Text = DrawingNoIncr
            End If

            ' Counts existing groups whose name starts with "<AlignDesc>-<scale> (Plat)", with
            ' quotes doubled for SQL; with AlignDesc "Main", scale 40 and two matches, the name
            ' becomes "Main-40 (Plat)(2)".
            dt = CreateDatatable($"select * from {platSchemaName}[Group] where GR_Name like '{(AlignDesc + "-" + tbScale.Text).Replace("'", "''")} (Plat)%'", False, Nothing)
            If dt.Rows.Count > 0 Then
                tbName.Text = AlignDesc & "-" & tbScale.Text & " (Plat)" & "(" & dt.Rows.Count & ")"
                tbDesc.Text = AlignDesc & " - " & tbScale.Text & " (Plat)" & "(" & dt.Rows.Count & ")"
            Else
                tbName.Text = AlignDesc & "-" & tbScale.Text & " (Plat)"
                tbDesc.Text = AlignDesc & " - " & tbScale.Text & " (Plat)"
            End If

            Dim ScaleType As String = Skyline.Globals.GetDefaultSetting("SheetGroup", "SkylinePlat", "ScaleType", Nothing)
            ' Checking the box here raises chkAutoScale_CheckedChanged, which replaces the name
            ' just built with the "-Varies (Plat)" form and clears tbScale, so the stored scale
            ' only seeds the name query above.
            If ScaleType = "Auto" Then chkAutoScale.Checked = True

            tbName.Focus()



            Dim ub As Integer


            ' Without an alignment the station summary group is hidden.
            If align = "" Then
                GroupControl1.Visible = False
            Else
                Dim bsta, esta, sslength As Double
                ub = UBound(alignSTAs)
                ' Needs at least two stations; for example bsta 100 and esta 1350.5 give a total
                ' of "1250.50", while the second total uses the last entry of alignSSTAs in place
                ' of esta.
                If ub > 0 Then
                    bsta = alignSTAs(0)
                    esta = alignSTAs(ub)
                    sslength = alignSSTAs(ub)

                    lblBsta.Text = Format(bsta, StaFormat)
                    lblEsta.Text = Format(esta, StaFormat)
                    lblTotLF.Text = Format(esta - bsta, "###0.00")
                    lblTotLFSS.Text = Format(sslength - bsta, "###0.00")
                    totLF = esta - bsta


                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        Finally
            isloaded = True
        End Try
    End Sub

    Private Sub frmPlatGroup_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            If Not IsNothing(Mainform) Then
                ' Only the main form reloads the group by its new GroupID; other callers are
                ' simply redisplayed.
                If Mainform.Name = "SkylineMain" Then
                    Mainform.LoadGroup(GroupID, True)
                Else
                    Mainform.Show()
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    Public Sub Getborders()
        Try
            Dim strSQL As String = ""
            Dim rst As New ADODB.Recordset
            Dim adp As New OleDbDataAdapter

            ' On SQL Server only the current project's borders are listed; other connection types
            ' return every border.
            If ConnectionType = Skyline.BSD_DataTypes.ConnectionType.SQLServer Then
                strSQL = "Select [bid], [bordername], [path], [desc] From [border] " & "WHERE [ProjID]= " & ProjectID
            Else
                strSQL = "Select [bid],[bordername],[path],[desc] From [border]"
            End If

            Try
                ' State 0 means closed; the connection is opened on DwgDB here and closed again
                ' once the rows are copied.
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                rst.Open(Source:=strSQL, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)

                ' An empty result warns the user and closes both the connection and the form.
                If rst.RecordCount < 1 Then
                    MsgBox("There Is no active border Set up For current project!", vbInformation, "New Group")
                    If globalDbs.State = 1 Then globalDbs.Close()
                    Me.Close()
                End If

                BorderDS.Clear()
                ' OleDbDataAdapter.Fill accepts an ADO Recordset and copies its rows into the
                ' "Borders" table after the old rows are cleared.
                adp.Fill(BorderDS, rst, "Borders")

                BorderBS = New BindingSource(BorderDS, "Borders")
                If globalDbs.State = 1 Then globalDbs.Close()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub BindBorders()
        Try

            DdBorder.DataBindings.Clear()
            DdBorder.Properties.DataSource = BorderBS
            DdBorder.Properties.ForceInitialize()
            DdBorder.Properties.PopulateColumns()

            ' DataColumnCollection lookups fall back to a case-insensitive match, so "BorderName"
            ' and "BID" resolve to the query's bordername and bid columns.
            Dim DisplayMember As String = BorderDS.Tables(0).Columns("BorderName").ColumnName.ToString
            Dim ValueMember As String = BorderDS.Tables(0).Columns("BID").ColumnName.ToString

            DdBorder.Properties.DisplayMember = DisplayMember
            DdBorder.Properties.ValueMember = ValueMember
            ' Binding EditValue to BID makes the lookup's value the border ID that cmdOK and the
            ' draw-area query use.
            DdBorder.DataBindings.Add("EditValue", BorderBS, ValueMember)

            DdBorder.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup

            ' Only the name, description and path columns stay visible; bid and any other column
            ' is hidden but stays available as the value member.
            For i As Int16 = 0 To DdBorder.Properties.Columns.Count - 1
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
                        Continue For
                End Select
            Next

            DdBorder.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoFilter
            ' Index 1 follows the query's column order (bid, bordername, path, desc), so typing
            ' filters on the border name.
            DdBorder.Properties.AutoSearchColumnIndex = 1
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub DdBorder_EditValueChanged(sender As Object, e As EventArgs) Handles DdBorder.EditValueChanged
        Try
            Dim rstLen As New ADODB.Recordset
            ' The selected border ID is appended directly to the query.
            Dim sql As String = "Select [LenDrawArea],[HgtDrawArea] From [border] where [BID] = " & DdBorder.EditValue
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rstLen.Open(Source:=sql, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
            If rstLen.RecordCount > 0 Then
                ' When several rows match, the last row's LenDrawArea wins.
                Do While Not rstLen.EOF
                    linearPerSheet = rstLen.Fields("LenDrawArea").Value
                    rstLen.MoveNext()
                Loop
                ' Rounds to one decimal: 10.47 becomes 104.7, CInt gives 105, and the result is
                ' 10.5.
                linearPerSheet = CInt(linearPerSheet * 10) / 10
            End If
            rstLen.Close()
            ' If no row matched, the value from the previous border is kept.
            If linearPerSheet.ToString = "0" Then
                Me.cmdOK.Enabled = False
                If MsgBox("Draw Area Height Not Set For border! Please open Border form And Set Draw Area!", vbInformation, "New Group") = MsgBoxResult.Ok Then
                    Me.Close()
                End If

            Else
                ' Saved only after Load has finished, so the restore during Load does not write
                ' the default back.
                If isloaded Then Skyline.Globals.SaveDefaultSetting("SheetGroup", "BorderName", DdBorder.EditValue, "SkylinePlat", Nothing)
                Me.cmdOK.Enabled = True
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            Dim dwgno As Integer = 1
            Dim rst As New ADODB.Recordset
            Dim rstPlat As New ADODB.Recordset
            Dim atArgs As New List(Of ObjectId)
            Try
                ' Hidden while the drawing is edited; the outer Finally shows the form again on
                ' every path, including an early exit.
                Me.Hide()
                Me.Cursor = Cursors.WaitCursor

                Dim zone As Integer
                Dim scale1 As Integer

                ' A non-numeric increment throws here; the error is reported and no group is
                ' written.
                Dim DrawingNoIncr As Integer = Convert.ToInt32(tbDwgNoIncr.Text)
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

                Dim dwgLength As Integer = Len(tbDWGNo.Text)
                Dim LenSheets As String

                ' The picture width follows the length of the start-number text, e.g. "001" gives
                ' "0##", so 5 formats as "005"; the numbering itself always starts at 1.
                If dwgLength = 0 Then
                    LenSheets = "0"
                ElseIf dwgLength = 1 Then
                    LenSheets = "0"
                ElseIf dwgLength = 2 Then
                    LenSheets = "0#"
                ElseIf dwgLength = 3 Then
                    LenSheets = "0##"
                ElseIf dwgLength = 4 Then
                    LenSheets = "0###"
                ElseIf dwgLength = 5 Then
                    LenSheets = "0####"
                ElseIf dwgLength = 6 Then
                    LenSheets = "0#####"
                ElseIf dwgLength = 7 Then
                    LenSheets = "0######"
                Else
                    LenSheets = "0#######"
                End If

                Dim i As Integer = 0
                Dim ub As Integer = UBound(alignSTAs)
                Dim scaling As Double = Val(tbScale.Text)
                Dim stationsFormat As String = "##000.00"
                Dim selectedBorder As Object = (DdBorder.GetSelectedDataRow)

                Dim borderHgt As Double = 0.0
                Dim borderLength As Double = 0.0
                ' Draw-area height and length stay 0 when the border row is missing.
                Dim dtBorder As DataTable = CreateDatatable($"Select [LenDrawArea],[HgtDrawArea] From [border] where [BID] = {DdBorder.EditValue}", False, Nothing)
                If dtBorder.Rows.Count > 0 Then
                    borderHgt = CDbl(dtBorder.Rows(0)("HgtDrawArea"))
                    borderLength = CDbl(dtBorder.Rows(0)("LenDrawArea"))
                End If

                'Get the list of propert bsta from propertyLocation table
                Dim dtProperty As DataTable = CreateDatatable($"Select distinct([Handle]), reftable, reftable_ID from [Event_Crossing] Inner Join [PropLocation] on [Event_Crossing].reftable_ID = [PropLocation].PARCEL_ID where [PropLocation].AID ={AlignID} and [Event_Crossing].reftable = 'Property'", False, Nothing)
                ' Without crossed property parcels no group row is written and the form reappears.
                If dtProperty.Rows.Count = 0 Then
                    MsgBox("No scanned properties found. Please Scan Properies first!", MsgBoxStyle.Information, "Create Plat Sheets")
                    Exit Sub
                End If

                Dim sql As String = "Select top 1 * from [group]"
                ' Opening "top 1" with a keyset cursor yields an updatable recordset that AddNew
                ' appends the new group to.
                rst.Open(Source:=sql, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                With rst
                    .AddNew()
                    .Fields("Gr_name").Value = tbName.Text
                    .Fields("Gr_Description").Value = tbDesc.Text
                    If chkAutoScale.Checked = False Then
                        .Fields("scale").Value = tbScale.Text
                    Else
                        ' A scale of 0 marks an auto-scaled group, whose scale varies per sheet.
                        .Fields("scale").Value = 0
                    End If
                    .Fields("GR_Type").Value = 2

                    selectedBorder = (DdBorder.GetSelectedDataRow)
                    .Fields("BorderID").Value = selectedBorder.Item("bid")
                    .Fields("Aid").Value = AlignID
                    .Fields("statype").Value = 0
                    ' Applied after the loop as the loaded group's GroupStaType.
                    zone = 2
                    .Fields("createdby").Value = System.Environment.UserName
                    .Fields("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)
                    .Fields("LastUsed").Value = True


                    .Update()
                    ' The new GroupID is read from the last row after Update, and every Plat row
                    ' below is linked to it.
                    .MoveLast()
                    GroupID = .Fields("GroupID").Value
                End With

                rst.Close()

                ' The row index i drives the sheet number, so a handle that is not a closed
                ' polyline still uses up a number: with increment 1 and row 1 skipped, the sheets
                ' are 1 and 3.
                For i = 0 To dtProperty.Rows.Count - 1
                    ' Only AutoCAD exceptions are caught per property; any other error jumps to
                    ' the outer handler, which shows the message and stops the remaining
                    ' properties.
                    Try
                        Dim handle As String = CStr(dtProperty.Rows(i)(0))
                        Dim ent As Entity = AcadUtil.GetEntityByHandle(handle)
                        ' Reset for each property so a scale from the previous parcel is not
                        ' carried over.
                        scale1 = 0
                        Dim tcPoly As Polyline = TryCast(ent, Polyline)
                        Dim leftRailCenter, rightRailCenter As Point2d

                        If Not IsNothing(tcPoly) Then
                            If tcPoly.Closed = True Then
                                Dim polypoints As Integer = tcPoly.NumberOfVertices
                                Dim plinePoints As New Point3dCollection
                                For selectedPointIndex As Integer = 0 To polypoints - 1
                                    Dim pt As Point3d = tcPoly.GetPoint3dAt(selectedPointIndex)
                                    plinePoints.Add(pt)

                                Next selectedPointIndex

                                Dim plinePointExtents As Extents3d = tcPoly.Bounds.Value

                                ' The tile is centred on the polygon's centroid, and the same
                                ' point is stored as CentroidX and CentroidY.
                                Dim centroidX As Point3d = AcadUtil.GetCentroid(tcPoly)
                                Dim tileScales1 As Integer()
                                If chkAutoScale.Checked = True Then

                                    If chkUSUnits.Checked Then
                                        ' Scales are tried in ascending order, so the smallest
                                        ' scale that fits wins; metric drawings try only 10, 100
                                        ' and 1000.
                                        tileScales1 = {10, 20, 30, 40, 50, 60, 70, 80, 90, 100, 200, 300, 400, 500, 600, 700, 800, 900, 1000, 1200, 1500, 2000, 2500, 3000, 3500, 4000, 4500, 5000, 6000, 7000, 8000, 9000, 10000, 15000, 20000, 25000, 30000, 35000, 40000, 45000, 50000, 60000, 70000, 80000, 90000, 100000}
                                    Else
                                        tileScales1 = {10, 100, 1000}
                                    End If

                                    For Each tilescale As Integer In tileScales1
                                        scale1 = tilescale

                                        Dim tileX As Double = (plinePointExtents.MaxPoint.X - plinePointExtents.MinPoint.X)

                                        ' Example: a 30 by 20 draw area and a parcel 700 wide and
                                        ' 500 tall fail at 10 (300) and 20 (600); at 30 the width
                                        ' fits under 900, the height passes 500 ≤ 600 and 500 <
                                        ' 900, and scale 30 is accepted.
                                        If tileX < (borderLength * scale1) Then

                                            plinePoints = Globals.GenerateTilePoints(centroidX, borderHgt, borderLength, scale1)

                                            ' The rail centres lie half a scaled sheet length
                                            ' either side of the centroid; with centroid X 5000,
                                            ' length 30 and scale 30 they are at 5450 and 4550.
                                            rightRailCenter = New Point2d(centroidX.X + borderLength * scale1 / 2, centroidX.Y)
                                            leftRailCenter = New Point2d(centroidX.X - borderLength * scale1 / 2, centroidX.Y)

                                            ' The outline is drawn before the height checks and
                                            ' erased at once if rejected; if no scale fits, scale1
                                            ' ends at the list's last value and the row is still
                                            ' written.
                                            Dim plyline As Polyline = CType(AcadUtil.Draw2DPoly(plinePoints, "0", True, True, False, 0.0), Polyline)
                                            Dim plinePoints2 As New Point3dCollection
                                            Dim tileVy As Double = (plinePointExtents.MaxPoint.Y - plinePointExtents.MinPoint.Y)

                                            ' A parcel taller than the scaled draw height rejects
                                            ' this scale, and the loop moves on to the next larger
                                            ' one.
                                            If tileVy > (borderHgt * scale1) Then
                                                Dim lay2del As New List(Of ObjectId)

                                                lay2del.Add(plyline.ObjectId)
                                                AcadUtil.deleteEntity(lay2del)
                                            Else
                                                Dim tileVy2 As Double = (plinePointExtents.MaxPoint.Y - plinePointExtents.MinPoint.Y)
                                                If tileVy2 < (borderLength * scale1) Then
                                                    atArgs.Add(plyline.ObjectId)

                                                    ' Stops the search so that only the first accepted
                                                    ' tile is kept for this parcel.
                                                    Exit For

                                                Else

                                                    Dim lay2del As New List(Of ObjectId)

                                                    lay2del.Add(plyline.ObjectId)

                                                    AcadUtil.deleteEntity(lay2del)

                                                End If

                                            End If

                                        End If
                                    Next
                                Else

                                    ' A non-integer scale such as "12.5" makes Convert.ToInt32
                                    ' throw a System.Exception, which ends the run with a message.
                                    scale1 = Convert.ToInt32(tbScale.Text)
                                    rightRailCenter = New Point2d(centroidX.X + borderLength * scale1 / 2, centroidX.Y)
                                    leftRailCenter = New Point2d(centroidX.X - borderLength * scale1 / 2, centroidX.Y)


                                    ' Rewriting the name after the group row is saved changes only
                                    ' the form and the saved GroupName default.
                                    tbName.Text = AlignDesc & "-" & tbScale.Text
                                    tbDesc.Text = tbName.Text

                                    plinePoints = Globals.GenerateTilePoints(centroidX, borderHgt, borderLength, scale1)
                                    Dim plyline As Polyline = CType(AcadUtil.Draw2DPoly(plinePoints, "0", True, True, False, 0.0), Polyline)
                                    atArgs.Add(plyline.ObjectId)

                                End If

                                sql = "Select [Plat_ID], [Aid], [GroupID], [SheetNo], [Beg_Sta], [End_Sta], " _
                                & "[dwgname], [dwgno], [BuiltFile], [VOffset]," _
                                & "[MidLeftptx], [midleftpty], [midrightptx], [midrightpty], [Beg_StaEQ], [End_StaEQ],  [CentroidX], [CentroidY], " _
                                & " [Date_Created], [CreatedBy],  [Scale], [Handle] " _
                                & "from [Plat]"
                                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                                rst.Open(Source:=sql, ActiveConnection:=globalDbs, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset,
                                             LockType:=ADODB.LockTypeEnum.adLockOptimistic)

                                ' Each accepted parcel appends one Plat row linked to the new
                                ' GroupID.
                                rst.AddNew()

                                rst.Fields("Aid").Value = AlignID
                                rst.Fields("GroupID").Value = GroupID
                                ' Sheet number is 1 + i × increment; with increment 2 the rows
                                ' give 1, 3, 5 and so on.
                                rst.Fields("SheetNo").Value = (dwgno) + (i * DrawingNoIncr)

                                rst.Fields("Scale").Value = scale1

                                rst.Fields("CentroidX").Value = centroidX.X
                                rst.Fields("CentroidY").Value = centroidX.Y

                                rst.Fields("midleftptx").Value = leftRailCenter.X
                                rst.Fields("midleftpty").Value = leftRailCenter.Y
                                rst.Fields("midrightptx").Value = rightRailCenter.X
                                rst.Fields("midrightpty").Value = rightRailCenter.Y

                                ' Stores the property polyline's handle, not the tile outline's
                                ' handle.
                                rst.Fields("Handle").Value = tcPoly.Handle.ToString
                                ' Stations come from the first crossing row for this handle on the
                                ' current alignment; without a match the four station fields stay
                                ' empty.
                                Dim sql2 As String = String.Format("Select * From proplocation " _
                                 & "inner join [event_Crossing]  " _
                                 & "on [Event_Crossing].[RefTable_ID] = [proplocation].[Parcel_ID] " _
                                 & "where [Event_Crossing].[Handle] = '{0}' " _
                                 & "and [proplocation].[AID] = {1}", Convert.ToString(dtProperty.Rows(i)("Handle")).Replace("'", "''"), AlignID)
                                Dim dtRelated As DataTable = CreateDatatable(sql2, False, Nothing)
                                If dtRelated.Rows.Count > 0 Then
                                    rst.Fields("Beg_Sta").Value = dtRelated.Rows(0)("Station1")
                                    rst.Fields("End_Sta").Value = dtRelated.Rows(0)("Station2")
                                    rst.Fields("Beg_StaEQ").Value = dtRelated.Rows(0)("EQStation1")
                                    rst.Fields("End_StaEQ").Value = dtRelated.Rows(0)("EQStation2")
                                End If

                                ' With prefix "SHT", picture "0##", i = 4 and increment 2, the
                                ' number is 9, giving "SHT009"; the drawing number with prefix
                                ' "P1-" becomes "P1-009".
                                rst.Fields("DWGName").Value = tbPrefix.Text & Format((dwgno) + (i * DrawingNoIncr), LenSheets)
                                rst.Fields("dwgno").Value = Trim(tbDwgNoPrefix.Text) & Format((dwgno) + (i * DrawingNoIncr), LenSheets)

                                rst.Fields("VOffset").Value = 0.0
                                rst.Fields("createdby").Value = System.Environment.UserName
                                rst.Fields("date_created").Value = FormatDateTime(Now, DateFormat.ShortDate)
                                rst.Update()

                                rst.MoveLast()
                                ' Plat_ID is read from the last row after Update.
                                Dim Plat_ID As Integer = rst.Fields("Plat_ID").Value
                                rst.Close()

                            End If

                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                Next
                Mainform.PopGroup(-1)
                'Load the newly added group class
                Dim bsGroup As New TORRAVIO_Group
                ' Reloads the saved group and applies the station type and group type written to
                ' its row.
                Group = bsGroup.ReadGroup(GroupID)
                Group.GroupStaType = zone
                Group.GroupType = 2

                ' The accepted tile outlines only served to fit the tiles and are erased once
                ' every row is written.
                AcadUtil.deleteEntity(atArgs)
                AcadUtil.RegenDrawing()
                ' The count is of accepted tiles, which can differ from the number of Plat rows
                ' written.
                MessageBox.Show(atArgs.Count & " Tiles created for this Plat Group", "Tiles Created")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Create Plat Sheets")
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        Finally
            Me.Show()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub chkAutoScale_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoScale.CheckedChanged
        Try
            If chkAutoScale.Checked = True Then
                ' Auto scale clears tbScale, which raises its change handler and stores an empty
                ' Scale default, so the next load leaves the field empty.
                tbName.Text = AlignDesc & "-Varies (Plat)"
                tbDesc.Text = AlignDesc & " - Varies (Plat)"
                tbScale.Text = ""
                tbScale.Enabled = False
                Skyline.Globals.SaveDefaultSetting("SheetGroup", "ScaleType", "Auto", "SkylinePlat", Nothing)
            Else
                tbScale.Enabled = True
                Skyline.Globals.SaveDefaultSetting("SheetGroup", "ScaleType", "Fixed", "SkylinePlat", Nothing)
                ' Returning to a fixed scale always resets the scale to 10 and rebuilds the name
                ' and description.
                tbScale.Text = "10"
                tbName.Text = AlignDesc & "-" & tbScale.Text & " (Plat)"
                tbDesc.Text = AlignDesc & " - " & tbScale.Text & " (Plat)"
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub tbScale_EditValueChanged(sender As Object, e As EventArgs) Handles tbScale.EditValueChanged
        ' Runs on every edit, including the changes made by code in Load and the auto-scale
        ' handler.
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "Scale", tbScale.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub chkMetricUnits_CheckedChanged(sender As Object, e As EventArgs) Handles chkMetricUnits.CheckedChanged
        ' Saves only on the checked transition, so clearing the box does not overwrite the stored
        ' units.
        If chkMetricUnits.Checked Then Skyline.Globals.SaveDefaultSetting("SheetGroup", "Units", "Metric", "SkylinePlat", Nothing)
    End Sub

    Private Sub chkUSUnits_CheckedChanged(sender As Object, e As EventArgs) Handles chkUSUnits.CheckedChanged
        If chkUSUnits.Checked Then Skyline.Globals.SaveDefaultSetting("SheetGroup", "Units", "US", "SkylinePlat", Nothing)
    End Sub

    Private Sub tbPrefix_EditValueChanged(sender As Object, e As EventArgs) Handles tbPrefix.EditValueChanged
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "FnamePrefix", tbPrefix.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub tbDwgNoPrefix_EditValueChanged(sender As Object, e As EventArgs) Handles tbDwgNoPrefix.EditValueChanged
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "DWGPrefix", tbDwgNoPrefix.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub btnBorderRefresh_Click(sender As Object, e As EventArgs) Handles btnBorderRefresh.Click
        Getborders()
    End Sub

    Private Sub tbName_EditValueChanged(sender As Object, e As EventArgs) Handles tbName.EditValueChanged
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "GroupName", tbName.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub tbDwgNoIncr_Leave(sender As Object, e As EventArgs) Handles tbDwgNoIncr.Leave
        ' Increment and start number are saved when the field loses focus rather than on every
        ' keystroke.
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "DWGIncrement", tbDwgNoIncr.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub tbDWGNo_Leave(sender As Object, e As EventArgs) Handles tbDWGNo.Leave
        Skyline.Globals.SaveDefaultSetting("SheetGroup", "DWGStart", tbDWGNo.Text, "SkylinePlat", Nothing)
    End Sub

    Private Sub chkUserTractNo_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserTractNo.CheckedChanged

        ' Checking the box locks the file prefix, the drawing prefix and the start number;
        ' unchecking unlocks them.
        If chkUserTractNo.Checked Then
            tbPrefix.Enabled = False
            tbDwgNoPrefix.Enabled = False
            tbDWGNo.Enabled = False

        Else
            tbPrefix.Enabled = True
            tbDwgNoPrefix.Enabled = True
            tbDWGNo.Enabled = True

        End If
    End Sub
End Class
