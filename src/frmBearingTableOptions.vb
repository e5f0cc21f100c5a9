''' <summary>
''' Edits the segment (bearing) table options, which are kept as rows in the Defaults table under
''' category "PlatOptions" and name "SkylinePlat". On load the form fills both style lookups from
''' the parent's cbMetesBounds data source, copies each stored setting into its control, and then
''' sets _loaded. After that, each change handler deletes its setting's rows and inserts the current
''' value, or leaves no row when the value is empty or not positive. The location button opens the
''' border template drawing and asks for a point. It writes the formatted X and Y into the text
''' boxes, whose own handlers then save them, and it discards the drawing.
''' </summary>
Public Class frmBearingTableOptions
    ''' <summary>
    ''' Gates every change handler, so that filling the controls during Load writes nothing back. It
    ''' is set at the end of Load even when loading threw part way, because the exception is
    ''' swallowed.
    ''' </summary>
    Public _loaded As Boolean = False
    ''' <summary>
    ''' Border name given to readBorder to locate the template drawing for the location picker. If
    ''' it is left empty, the lookup runs with an empty name.
    ''' </summary>
    Public bordername As String = ""

    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads Parent.cbMetesBounds. If it is
    ''' Nothing, the exception is swallowed, the stored settings are not read, and _loaded is still
    ''' set.
    ''' </summary>
    Public Parent As SkylineMain

    Private Sub frmBearingTableOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Both style lookups share one data source, show its Name column and keep TSYMID as
            ' EditValue. Stored style values are converted to Int32 on load, so they can match
            ' TSYMID.
            cboitemstyle.Properties.DataSource = Parent.cbMetesBounds.Properties.DataSource
            cboitemstyle.Properties.DisplayMember = "Name"
            cboitemstyle.Properties.ValueMember = "TSYMID"
            cboitemstyle.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            cboitemstyle.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
            cboitemstyle.Properties.AutoSearchColumnIndex = 1

            cbobearingtableheaderstyle.Properties.DataSource = Parent.cbMetesBounds.Properties.DataSource
            cbobearingtableheaderstyle.Properties.DisplayMember = "Name"
            cbobearingtableheaderstyle.Properties.ValueMember = "TSYMID"
            cbobearingtableheaderstyle.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            cbobearingtableheaderstyle.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
            cbobearingtableheaderstyle.Properties.AutoSearchColumnIndex = 1

            ' Reads every stored option row for this category and name, each with "setting" and
            ' "value" columns. Settings not listed below are ignored, and if a setting appears
            ' twice the later row wins.
            Dim bearingdt As DataTable = GetDefaultSettingDatatable("PlatOptions", "SkylinePlat", "", Nothing)
            For i = 0 To bearingdt.Rows.Count - 1
                Dim intcategory = bearingdt.Rows(i)("setting")
                Select Case bearingdt.Rows(i)("setting")

                    Case "SegmentTableMaxLinesNumber"
                        ' A non-numeric stored value throws here, which skips every later row and
                        ' both defaults below.
                        nummaxlines.Value = Convert.ToInt32(bearingdt.Rows(i)("value"))
                    Case "SegmentTableMaxLines"
                        ' Any stored value other than "MaxLines", including "Unlimited", selects
                        ' unlimited mode. Nothing is saved here because _loaded is still False.
                        If bearingdt.Rows(i)("value") = "MaxLines" Then
                            radmaxlines.Checked = True
                        Else
                            radunlimitedlines.Checked = True
                        End If
                    Case "SegmentTableType"
                        cbobearingtableLabelType.Text = bearingdt.Rows(i)("value")

                    Case "SegmentTableItemStyle"
                        ' Converted to an integer so the lookup can match it against TSYMID and
                        ' show the style's name.
                        cboitemstyle.EditValue = Convert.ToInt32(bearingdt.Rows(i)("value"))

                    Case "SegmentTableItemStyleSize"
                        numItemTextSize.EditValue = bearingdt.Rows(i)("value")

                    Case "SegmentTableLocationX"
                        Dim tblx = bearingdt.Rows(i)("value")
                        btlocx.Text = bearingdt.Rows(i)("value")

                    Case "SegmentTableLocationY"
                        btlocy.Text = bearingdt.Rows(i)("value")

                    Case "SegmentTableHeaderStyle"
                        Dim tblhdr = bearingdt.Rows(i)("value")
                        cbobearingtableheaderstyle.EditValue = Convert.ToInt32(bearingdt.Rows(i)("value"))

                    Case "SegmentCalloutTableLayer"
                        cbotablelayer.Text = bearingdt.Rows(i)("value")

                End Select
            Next
            ' With no stored mode row, unlimited is the default. This is not written back until
            ' the user changes it.
            If radmaxlines.Checked = False And radunlimitedlines.Checked = False Then
                radunlimitedlines.Checked = True
            End If
            ' An empty label type falls back to "Numeric". The default is saved only when the
            ' selection later changes.
            If cbobearingtableLabelType.Text = "" Then
                cbobearingtableLabelType.Text = "Numeric"
            End If
        Catch ex As Exception

        End Try
        ' Set after the defaults above so they are not persisted. From here on, every edit goes to
        ' the database immediately.
        _loaded = True

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Replaces the stored callout table layer. An empty layer name leaves no row, so the next load
    ''' keeps the control's initial text.
    ''' </summary>
    Private Sub cbotablelayer_LayerChanged(sender As Object, e As EventArgs) Handles cbotablelayer.LayerChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            ' platSchemaName is placed directly in front of [Defaults], and the category and
            ' setting are inserted as literal text between quotes.
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentCalloutTableLayer"), False)
            If cbotablelayer.Text <> "" Then
                dataupdate.InsertDefault("PlatOptions", "SegmentCalloutTableLayer", cbotablelayer.Text, "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the table location by clicking in the border template drawing instead of
    ''' typing coordinates.
    ''' </summary>
    Private Sub cmdsetbtloc_Click(sender As Object, e As EventArgs) Handles cmdsetbtloc.Click
        Try
            Try
                Dim borders As New TORRAVIO_Borders_cls
                ' Decimal places for the picked coordinates, defaulting to 2. For example, X =
                ' 1234.5678 becomes 1234.57 before any digit grouping that regional settings add.
                Dim precision As String = GetDefaultSetting("PlatOptions", "SkylinePlat", "DistancePrecision", Nothing)
                If precision = "" Then
                    precision = "2"
                End If
                ' Fills BdrPath and BdrName for bordername from DwgDB. The two are concatenated
                ' directly below, so BdrPath must end with a path separator.
                borders.readBorder(bordername, DwgDB)

                Dim BdrTemplate As String = borders.BdrPath & borders.BdrName & ".dwg"
                Dim msg As String

                ' Select Case True runs the first case whose expression is True. Here that is only
                ' the file existence test, and everything else goes to the message.
                Select Case True
                    Case My.Computer.FileSystem.FileExists(BdrTemplate)
                        ' Remembered so the code can tell whether opening the template actually
                        ' made a new document active.
                        Dim prevDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        openTemplate(BdrTemplate)
                        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document

                        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        ' If no new document became active, the method returns quietly. The form
                        ' is still visible because it has not been hidden yet.
                        If acDoc Is Nothing OrElse acDoc Is prevDoc Then
                            Exit Sub
                        End If
                        Dim ptResult As Autodesk.AutoCAD.EditorInput.PromptPointResult
                        Dim pt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("")
                        ' Hidden so the user can click in the drawing, and shown again on both the
                        ' cancel path and the success path below.
                        Me.Hide()
                        pt.Message = vbLf & "Select location for Bearing Table: "
                        ptResult = acDoc.Editor.GetPoint(pt)

                        Dim borderpt As Autodesk.AutoCAD.Geometry.Point3d = ptResult.Value
                        ' Only Cancel is tested. Any other prompt status goes on to write the
                        ' coordinates.
                        If ptResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                            ' The template is closed without saving, so the border file on disk is
                            ' never changed by picking a point.
                            Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(acDoc)
                            Me.Show()
                            Exit Sub
                        End If
                        ' Setting Text raises each box's EditValueChanged. Because _loaded is
                        ' True, those handlers store SegmentTableLocationX and
                        ' SegmentTableLocationY.
                        btlocx.Text = FormatNumber(borderpt.X, Convert.ToInt32(precision))
                        btlocy.Text = FormatNumber(borderpt.Y, Convert.ToInt32(precision))
                        msg = acDoc.Name
                        BdrTemplate = msg
                        Me.Show()
                        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(acDoc)
                    Case Else
                        ' {0} is a line break and {1} is the full template path the code tried, so
                        ' the user sees exactly which file is missing.
                        Dim message = String.Format("Template does not exist{0}in the path specified in the Project Database.{0}{0}{1}{0}{0}" &
                               "Please select or import a valid Border Template", vbCrLf, BdrTemplate)
                        MsgBox(message, MsgBoxStyle.Information, "Invalid Template")
                End Select
            Catch ex As Exception

            End Try

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Any failure to open the drawing is swallowed here. The caller checks that a new document
    ''' became active before picking a point.
    ''' </summary>
    Function openTemplate(ByVal blockloc As String)
        Try
            Try
                openDWG(blockloc, True)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' This runs on uncheck as well as check, so the mode row is cleared whichever way the choice
    ''' moves. Only a checked state resets the line count, clears its row and writes "Unlimited".
    ''' </summary>
    Private Sub radunlimitedlines_CheckedChanged(sender As Object, e As EventArgs) Handles radunlimitedlines.CheckedChanged
        If _loaded Then
            ' Resetting to 5 raises nummaxlines' ValueChanged, which saves "5". The delete two
            ' lines below then removes that row again, so unlimited mode ends with no count row
            ' whether or not the value changed.
            If radunlimitedlines.Checked = True Then nummaxlines.Value = 5
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableMaxLines"), False)
            If radunlimitedlines.Checked = True Then ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableMaxLinesNumber"), False)
            If radunlimitedlines.Checked = True Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableMaxLines", "Unlimited", "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on uncheck as well as check. The mode row is always deleted, but "MaxLines" is inserted
    ''' only when this button becomes checked.
    ''' </summary>
    Private Sub radmaxlines_CheckedChanged(sender As Object, e As EventArgs) Handles radmaxlines.CheckedChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableMaxLines"), False)
            If radmaxlines.Checked = True Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableMaxLines", "MaxLines", "SkylinePlat", System.Environment.UserName, "TEXT", False)
                ' The count can be edited only in MaxLines mode. Switching away disables it, and
                ' the unlimited handler resets the count.
                nummaxlines.Enabled = True
            Else
                nummaxlines.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the count as text. Zero or less leaves no row, so the next load keeps the control's
    ''' initial value.
    ''' </summary>
    Private Sub nummaxlines_EditValueChanged(sender As Object, e As EventArgs) Handles nummaxlines.ValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableMaxLinesNumber"), False)
            If nummaxlines.Value > 0 Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableMaxLinesNumber", CStr(nummaxlines.Value), "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If

        End If
    End Sub

    Private Sub cboitemstyle_EditValueChanged(sender As Object, e As EventArgs) Handles cboitemstyle.EditValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableItemStyle"), False)
            ' Only a positive TSYMID is stored. Otherwise the row is just deleted, and the next
            ' load leaves the lookup unset.
            If cboitemstyle.EditValue > 0 Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableItemStyle", CStr(cboitemstyle.EditValue), "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If

        End If
    End Sub

    Private Sub numItemTextSize_EditValueChanged(sender As Object, e As EventArgs) Handles numItemTextSize.EditValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableItemStyleSize"), False)
            ' The size is stored as the editor value's text. An empty value leaves no row, so the
            ' next load keeps the editor's initial value.
            If numItemTextSize.EditValue.ToString <> "" Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableItemStyleSize", numItemTextSize.EditValue.ToString, "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives both typed edits and coordinates from the location picker, and stores the text
    ''' exactly as shown, including any formatting.
    ''' </summary>
    Private Sub btlocx_EditValueChanged(sender As Object, e As EventArgs) Handles btlocx.EditValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableLocationX"), False)
            If btlocx.Text <> "" Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableLocationX", btlocx.Text, "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the X handler for the Y coordinate. Empty text only deletes the row.
    ''' </summary>
    Private Sub btlocy_EditValueChanged(sender As Object, e As EventArgs) Handles btlocy.EditValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableLocationY"), False)
            If btlocy.Text <> "" Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableLocationY", btlocy.Text, "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the item style: a non-positive value deletes the stored header style without
    ''' replacing it.
    ''' </summary>
    Private Sub cbobearingtableheaderstyle_EditValueChanged(sender As Object, e As EventArgs) Handles cbobearingtableheaderstyle.EditValueChanged
        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableHeaderStyle"), False)
            If cbobearingtableheaderstyle.EditValue > 0 Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableHeaderStyle", CStr(cbobearingtableheaderstyle.EditValue), "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bound to cbobearingtableLabelType despite its name. It saves only when the selected index
    ''' changes, and stores the displayed text.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbobearingtableLabelType.SelectedIndexChanged

        If _loaded Then
            Dim dataupdate As New clsDataBaseDefaultsUpdate
            Dim sqlQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = '{2}'"
            ExecuteQuery(String.Format(sqlQuery, platSchemaName, "PlatOptions", "SegmentTableType"), False)
            If cbobearingtableLabelType.Text <> "" Then
                dataupdate.InsertDefault("PlatOptions", "SegmentTableType", cbobearingtableLabelType.Text, "SkylinePlat", System.Environment.UserName, "TEXT", False)
            End If
        End If
    End Sub

End Class
