' Lets the user set up how a PI table is drawn: column titles and widths, column count, layer,
' text style, row height, scale, precisions and formats. On load, each control is filled from
' US.GetSettings under the AlignmentDB / PITable1 keys, falling back to a built-in default. The
' text-style lookup is filled from Tsymtable through DwgDB, and the six column dropdowns get their
' choice lists. OK writes every value back under the same keys and closes, while Cancel closes
' without saving. Changing the column count re-runs SetColumnEnabled to show and place the column
' frames.
Imports System.Data.OleDb
Imports System.Text

Public Class PI_table_Form
	''' <summary>
	''' Backing field for ProjectID, 0 until the caller sets it. In this file it is only read to
	''' filter the text-style query.
	''' </summary>
	Private ProjId As Long = 0
	Private Aid As Long = 0
	Private Constr As String = ""

	''' <summary>
	''' Must be set before the form loads, because Load runs populateTextStyles, which builds its
	''' WHERE clause from this value.
	''' </summary>
	Property ProjectID() As Long
		Get
			Return ProjId
		End Get
		Set(ByVal value As Long)
			ProjId = value
		End Set
	End Property

	Property AlignID() As Long
		Get
			Return Aid
		End Get
		Set(ByVal value As Long)
			Aid = value
		End Set
	End Property

	Property ConnectionString() As String
		Get
			Return Constr
		End Get
		Set(ByVal value As String)
			Constr = value
		End Set
	End Property
	Private Sub PI_table_Form_Load(sender As Object, e As EventArgs) Handles Me.Load
		SetFormTransparentcy(Me)

		'Set the user interface data
		cbColumn1.Text = US.GetSettings("AlignmentDB", "PITable1", "Title1", "NUMBER")
		cbColumn2.Text = US.GetSettings("AlignmentDB", "PITable1", "Title2", "LONGITUDE")
		cbColumn3.Text = US.GetSettings("AlignmentDB", "PITable1", "Title3", "LATITUDE")
		cbColumn4.Text = US.GetSettings("AlignmentDB", "PITable1", "Title4", "NORTHING")
		cbColumn5.Text = US.GetSettings("AlignmentDB", "PITable1", "Title5", "EASTING")
		cbColumn6.Text = US.GetSettings("AlignmentDB", "PITable1", "Title6", "STATION")
		seColWidth1.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth1", "0.50")
		seColWidth2.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth2", "0.50")
		seColWidth3.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth3", "0.50")
		seColWidth4.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth4", "0.50")
		seColWidth5.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth5", "0.50")
		seColWidth6.Text = US.GetSettings("AlignmentDB", "PITable1", "ColWidth6", "0.50")
		seColumn.Text = US.GetSettings("AlignmentDB", "PITable1", "NumCols", "3")
		cbLayer.Text = US.GetSettings("AlignmentDB", "PITable1", "Layer", "PITABLE")
		' Boolean defaults pass through GetSettings, and the result is converted implicitly to
		' Checked.
		ceTitles.Checked = US.GetSettings("AlignmentDB", "PITable1", "Titles", True)
		ceLines.Checked = US.GetSettings("AlignmentDB", "PITable1", "Lines", True)
		ceSuffix.Checked = US.GetSettings("AlignmentDB", "PITable1", "Suffix", False)

		CheckEdit1.Checked = US.GetSettings("AlignmentDB", "PITable1", "DisplayedOnly", True)
		CheckEdit2.Checked = US.GetSettings("AlignmentDB", "PITable1", "Commas", True)
		tbDistance.Text = US.GetSettings("AlignmentDB", "PITable1", "Gap", "0.0")

		' The scale default is 200, or the current Group's GroupScale when a Group exists. A
		' previously saved Scale still takes precedence over either.
		Dim ScaleStgValue As Integer = 200
		If Not Group Is Nothing Then
			ScaleStgValue = Group.GroupScale
		End If
		tbScale.Text = US.GetSettings("AlignmentDB", "PITable1", "Scale", ScaleStgValue)

		tbRowHeight.Text = US.GetSettings("AlignmentDB", "PITable1", "RowHT", "0.125")

		' The lookup needs its DataSource before EditValue is assigned, so the stored TSYMID can
		' be matched against the loaded rows.
		populateTextStyles()
		Try
			' The default is -1 when no style was saved. Any conversion or assignment error is
			' swallowed, leaving the lookup as populateTextStyles left it.
			Dim TSYMID As Integer = US.GetSettings("AlignmentDB", "PITable1", "TextStyleID", -1)
			cboTextStyles.EditValue = TSYMID
		Catch ex As Exception
		End Try

		seLLPrec.Text = US.GetSettings("AlignmentDB", "PITable1", "PrecLL", 2)
		seNEPrec.Text = US.GetSettings("AlignmentDB", "PITable1", "PrecNE", 2)
		seCRVPrec.Text = US.GetSettings("AlignmentDB", "PITable1", "PrecCRV", 2)

		' Stored values are list indexes, so the saved number must fall within the items of each
		' format list.
		cbDefAngleFormat.SelectedIndex = US.GetSettings("AlignmentDB", "PITable1", "DefAngleFormat", "0")
		cbLatLongFormat.SelectedIndex = US.GetSettings("AlignmentDB", "PITable1", "LatLongFormat", "0")

		If globalDbs.State = 1 Then globalDbs.Close()

		' Titles were already set through Text above, so a saved title does not have to be one of
		' these items. Note that the defaults are upper case (e.g. "NUMBER") while the items are
		' mixed case.
		cbColumn1.Properties.Items.Add("Number")
		cbColumn1.Properties.Items.Add("Easting")
		cbColumn1.Properties.Items.Add("Northing")
		cbColumn1.Properties.Items.Add("Elevation")
		cbColumn1.Properties.Items.Add("Station")
		cbColumn1.Properties.Items.Add("Offset")
		cbColumn1.Properties.Items.Add("Description")
		cbColumn1.Properties.Items.Add("Bulge")
		cbColumn1.Properties.Items.Add("Deflection")
		cbColumn1.Properties.Items.Add("Latitude")
		cbColumn1.Properties.Items.Add("Longitude")

		cbColumn2.Properties.Items.Add("Number")
		cbColumn2.Properties.Items.Add("Easting")
		cbColumn2.Properties.Items.Add("Northing")
		cbColumn2.Properties.Items.Add("Elevation")
		cbColumn2.Properties.Items.Add("Station")
		cbColumn2.Properties.Items.Add("Offset")
		cbColumn2.Properties.Items.Add("Description")
		cbColumn2.Properties.Items.Add("Bulge")
		cbColumn2.Properties.Items.Add("Deflection")
		cbColumn2.Properties.Items.Add("Latitude")
		cbColumn2.Properties.Items.Add("Longitude")

		cbColumn3.Properties.Items.Add("Number")
		cbColumn3.Properties.Items.Add("Easting")
		cbColumn3.Properties.Items.Add("Northing")
		cbColumn3.Properties.Items.Add("Elevation")
		cbColumn3.Properties.Items.Add("Station")
		cbColumn3.Properties.Items.Add("Offset")
		cbColumn3.Properties.Items.Add("Description")
		cbColumn3.Properties.Items.Add("Bulge")
		cbColumn3.Properties.Items.Add("Deflection")
		cbColumn3.Properties.Items.Add("Latitude")
		cbColumn3.Properties.Items.Add("Longitude")

		cbColumn4.Properties.Items.Add("Number")
		cbColumn4.Properties.Items.Add("Easting")
		cbColumn4.Properties.Items.Add("Northing")
		cbColumn4.Properties.Items.Add("Elevation")
		cbColumn4.Properties.Items.Add("Station")
		cbColumn4.Properties.Items.Add("Offset")
		cbColumn4.Properties.Items.Add("Description")
		cbColumn4.Properties.Items.Add("Bulge")
		cbColumn4.Properties.Items.Add("Deflection")
		cbColumn4.Properties.Items.Add("Latitude")
		cbColumn4.Properties.Items.Add("Longitude")

		cbColumn5.Properties.Items.Add("Number")
		cbColumn5.Properties.Items.Add("Easting")
		cbColumn5.Properties.Items.Add("Northing")
		cbColumn5.Properties.Items.Add("Elevation")
		cbColumn5.Properties.Items.Add("Station")
		cbColumn5.Properties.Items.Add("Offset")
		cbColumn5.Properties.Items.Add("Description")
		cbColumn5.Properties.Items.Add("Bulge")
		cbColumn5.Properties.Items.Add("Deflection")
		cbColumn5.Properties.Items.Add("Latitude")
		cbColumn5.Properties.Items.Add("Longitude")

		cbColumn6.Properties.Items.Add("Number")
		cbColumn6.Properties.Items.Add("Easting")
		cbColumn6.Properties.Items.Add("Northing")
		cbColumn6.Properties.Items.Add("Elevation")
		cbColumn6.Properties.Items.Add("Station")
		cbColumn6.Properties.Items.Add("Offset")
		cbColumn6.Properties.Items.Add("Description")
		cbColumn6.Properties.Items.Add("Bulge")
		cbColumn6.Properties.Items.Add("Deflection")
		cbColumn6.Properties.Items.Add("Latitude")
		cbColumn6.Properties.Items.Add("Longitude")
	End Sub

	''' <summary>
	''' Writes each control under the key Load reads it from. Nothing is persisted unless this
	''' button is used.
	''' </summary>
	Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
		'SAVE INFO TO DBs
		US.SaveSettings("AlignmentDB", "PITable1", "Title1", cbColumn1.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Title2", cbColumn2.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Title3", cbColumn3.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Title4", cbColumn4.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Title5", cbColumn5.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Title6", cbColumn6.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth1", seColWidth1.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth2", seColWidth2.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth3", seColWidth3.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth4", seColWidth4.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth5", seColWidth5.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "ColWidth6", seColWidth6.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "NumCols", seColumn.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Layer", cbLayer.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Titles", ceTitles.Checked)
		US.SaveSettings("AlignmentDB", "PITable1", "Lines", ceLines.Checked)
		US.SaveSettings("AlignmentDB", "PITable1", "DisplayedOnly", CheckEdit1.Checked)
		US.SaveSettings("AlignmentDB", "PITable1", "Commas", CheckEdit2.Checked)
		US.SaveSettings("AlignmentDB", "PITable1", "Gap", tbDistance.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "Scale", tbScale.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "RowHT", tbRowHeight.Text)

		' Saves the lookup's value member, the TSYMID of the chosen style, not its displayed Name.
		US.SaveSettings("AlignmentDB", "PITable1", "TextStyleID", cboTextStyles.EditValue)
		US.SaveSettings("AlignmentDB", "PITable1", "PrecLL", seLLPrec.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "PrecNE", seNEPrec.Text)
		US.SaveSettings("AlignmentDB", "PITable1", "PrecCRV", seCRVPrec.Text)
		' Indexes rather than text are stored, so reordering the items in these lists would change
		' the meaning of settings that were already saved.
		US.SaveSettings("AlignmentDB", "PITable1", "DefAngleFormat", cbDefAngleFormat.SelectedIndex)
		US.SaveSettings("AlignmentDB", "PITable1", "LatLongFormat", cbLatLongFormat.SelectedIndex)
		US.SaveSettings("AlignmentDB", "PITable1", "Suffix", ceSuffix.Checked)
		If globalDbs.State = 1 Then globalDbs.Close()
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub seColumn_EditValueChanged(sender As Object, e As EventArgs) Handles seColumn.EditValueChanged
		SetColumnEnabled()
	End Sub

	''' <summary>
	''' Shows F4 to F6 according to the column count and spaces all six frames 110 apart, starting
	''' from a left offset that shrinks as the count grows. F1 to F3 are never hidden here.
	''' </summary>
	Public Sub SetColumnEnabled()
		' A non-numeric count is reset to 3 before any CInt below runs.
		If Not IsNumeric(seColumn.Text) Then
			seColumn.Text = 3
		End If

		Dim ColLeft As Integer = 6
		Dim Col2Left As Integer = 96
		Dim Col3Left As Integer = 186
		Dim Col4Left As Integer = 276
		Dim Col5Left As Integer = 366
		Dim Col6Left As Integer = 456


		F4.Visible = CInt(seColumn.Text) > 3
		F5.Visible = CInt(seColumn.Text) > 4
		F6.Visible = CInt(seColumn.Text) > 5

		Dim LeftFudge As Integer
		' The extra 5 per missing column applies only below 6. With 3 columns: LeftFudge = (7-3)*5
		' = 20, F1.Left = 4*6 + 20 = 44, F2 = 154, F3 = 264. With 6 columns: LeftFudge stays 0 and
		' F1.Left = 1*6 = 6.
		If CInt(seColumn.Text) < 6 Then
			LeftFudge = (7 - CInt(seColumn.Text)) * 5
		End If
		F1.Left = ((7 - CInt(seColumn.Text)) * ColLeft) + LeftFudge
		F2.Left = F1.Left + 110
		F3.Left = F2.Left + 110
		F4.Left = F3.Left + 110
		F5.Left = F4.Left + 110
		F6.Left = F5.Left + 110

	End Sub

	''' <summary>
	''' When hosted in the SkylineMain MDI parent, opens its text-style navigator. It then reloads
	''' the lookup and tries to keep the current selection.
	''' </summary>
	Private Sub btnTextStyles_Click(sender As Object, e As EventArgs) Handles btnTextStyles.Click
		If Not IsNothing(MdiParent) Then
			Dim fm As SkylineMain = DirectCast(MdiParent, SkylineMain)
			fm.navTextStyles.Show()
		End If
		' The current selection is captured before reloading, since populateTextStyles clears the
		' DataSource. A Nothing EditValue converts to 0.
		Dim TSYMID As Integer = cboTextStyles.EditValue
		populateTextStyles()
		Try
			cboTextStyles.EditValue = TSYMID

		Catch ex As Exception

		End Try
	End Sub

	Private Sub btnRefreshTextStyles_Click(sender As Object, e As EventArgs) Handles btnRefreshTextStyles.Click
		' Same reload-and-restore pattern as btnTextStyles_Click, without opening the navigator.
		Dim TSYMID As Integer = cboTextStyles.EditValue
		populateTextStyles()
		Try
			cboTextStyles.EditValue = TSYMID
		Catch ex As Exception
		End Try

	End Sub
	''' <summary>
	''' Loads the text styles that apply to this project or to all projects (ProjId 0 or NULL) and
	''' have Class 0 or NULL, sorted by Name. The result is bound to cboTextStyles.
	''' </summary>
	Private Sub populateTextStyles()
		' Unbinds the old table first so the lookup never points at stale rows while the new query
		' runs.
		cboTextStyles.Properties.DataSource = Nothing

		Dim SQL As New StringBuilder

		SQL.AppendLine(" SELECT	TSYMID ")
		SQL.AppendLine("    ,	Name ")
		' The same Height column is written in two SQL dialects: CASE for SQL Server, IIF
		' otherwise. Either way, heightacad is used unless it is 0, in which case height is used.
		If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
			SQL.AppendLine("    ,	CASE [Heightacad] WHEN 0 THEN [height] ELSE heightacad END as Height ")
		Else
			SQL.AppendLine("    ,	IIF([Heightacad] = 0,[height],[heightacad]) As Height ")
		End If
		SQL.AppendLine("    ,	Angle  ")
		SQL.AppendLine(" FROM Tsymtable  ")
		SQL.AppendLine(" WHERE ( ")
		' ProjectID is a Long, so it is inserted as a plain number. For example, ProjectID 12
		' matches rows whose ProjId is 12, 0 or NULL.
		SQL.AppendLine("        (Tsymtable.[ProjId]= " & ProjectID & " OR Tsymtable.[ProjId] = 0 OR Tsymtable.[ProjId] IS NULL)  ")
		SQL.AppendLine(" 	    AND ")
		SQL.AppendLine(" 	   (Tsymtable.Class = 0 OR Tsymtable.Class IS NULL) ")
		SQL.AppendLine(" 	  ) ")
		SQL.AppendLine(" ORDER BY Tsymtable.[Name] ")

		' Runs against DwgDB. If that connection is closed, Fill opens it and closes it again
		' afterwards.
		Dim DA As New OleDbDataAdapter(SQL.ToString(), DwgDB)
		SQL.Length = 0
		SQL = Nothing

		Dim DT As New DataTable
		DA.Fill(DT)
		DA.Dispose()
		DA = Nothing

		' Name is what the user sees. TSYMID becomes EditValue, which is what gets saved and
		' restored.
		cboTextStyles.Properties.DataSource = DT
		cboTextStyles.Properties.DisplayMember = "Name"
		cboTextStyles.Properties.ValueMember = "TSYMID"
		cboTextStyles.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
		' Disposing the DataTable does not clear its rows, so the bound lookup keeps its data.
		DT.Dispose()
		DT = Nothing

	End Sub
End Class
