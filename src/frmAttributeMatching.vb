' Lets the user tie drawing label tags to data sources and map the rows of GrdTBElements to those
' tags, keeping all state in shared Globals lists. Load binds GrdTBElements to
' Globals.attlisttoMatch and Gridlabeltags to Globals.AttributeTags, and clears both mode radios.
' Tabular mode fills cboTableSource with table names and then cbofield with the fields of the
' chosen table; plat mode fills cboTableSource with fixed plat items. Committing a field, or a
' plat item, runs SaveAttribute, which rewrites the selected tag's stored default. SelectMatch
' maps or unmaps an element row and keeps the other rows' choices free of tags already taken.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Collections.ObjectModel

Public Class frmAttributeMatching

    Public keywordcollection As List(Of Globals.AttributeData)
    Public nonkeywordcollection As List(Of Globals.AttributeData)
    Private Sub frmAttributeMatching_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grids bind the Globals lists directly, so edits made by SelectMatch and
        ' SaveAttribute change the same objects, and the grids show them after a rebind.
        GrdTBElements.DataSource = Globals.attlisttoMatch

        If Not IsNothing(Globals.AttributeTags) Then
            Gridlabeltags.DataSource = Globals.AttributeTags
        End If

        chkuseUpperCase.Checked = Globals.UseUpperCaseForAttributes
        ' Both combos start empty and neither radio is checked, so no source list appears until
        ' the user picks a mode.
        cboTableSource.DataSource = Nothing
        cbofield.DataSource = Nothing
        radPlat.Checked = False
        radTabular.Checked = False
        cbofield.Items.Clear()
        cboTableSource.Items.Clear()

    End Sub

    ''' <summary>
    ''' While True, cboTableSource_TextChanged returns at once, so rebinding or clearing the table
    ''' combo does not load fields.
    ''' </summary>
    Private Property interaction As Boolean = False
    Private Sub cboTableSource_TextChanged(sender As Object, e As EventArgs) Handles cboTableSource.TextChanged
        If interaction = True Then Return
        ' The handler also fires in plat mode, where cboTableSource holds plat items rather than
        ' tables, so fields load only in tabular mode.
        If radTabular.Checked Then
            ' A label tag row must be selected; with none, the index is -1 and no fields load.
            Dim intselectedrow As Integer = If(Gridlabeltags.SelectedRows.Count > 0, Gridlabeltags.SelectedRows(0).Index, -1)
            If intselectedrow > -1 Then
                ' The old field text is cleared before the new table's fields are bound, so a
                ' field from the previous table is not left showing.
                cbofield.Text = ""
                cbofield.Enabled = True
                Dim fieldval As ObservableCollection(Of Globals.tablefield) = Globals.GetFieldsFromTable(cboTableSource.Text)
                cbofield.DataSource = fieldval
                cbofield.DisplayMember = "sFieldName"

            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires whenever the radio's state changes, and the handler does not test
    ''' Checked.
    ''' </summary>
    Private Sub radTabular_CheckedChanged(sender As Object, e As EventArgs) Handles radTabular.CheckedChanged
        interaction = True

        Try
            cboTableSource.DataSource = Nothing

            lbltable.Text = "Table:"
            lblfield.Visible = True
            cbofield.Visible = True
            Dim tablelist As New ObservableCollection(Of String)
            ' The table names are copied into a new collection, so the combo is bound to a copy
            ' and not to Globals.tableListwithhandle itself.
            For i = 0 To Globals.tableListwithhandle.Count - 1
                tablelist.Add(Globals.tableListwithhandle.Item(i))
            Next

            cboTableSource.DataSource = tablelist
            interaction = True
            cboTableSource.Text = ""
            interaction = False

        Catch

        Finally
            ' The flag is cleared here even when an exception was swallowed above, so field
            ' loading is never left blocked after this handler.
            interaction = False
        End Try
    End Sub
    Private Sub radPlat_CheckedChanged(sender As Object, e As EventArgs) Handles radPlat.CheckedChanged
        ' This handler never clears interaction, so TextChanged loads no fields until
        ' radTabular_CheckedChanged runs and its Finally resets the flag.
        interaction = True
        lbltable.Text = "Plat Data:"
        lblfield.Visible = False
        cbofield.Visible = False
        cboTableSource.DataSource = Nothing
        cbofield.DataSource = Nothing

        Dim plchoices As New ObservableCollection(Of String)
        plchoices.Add("Construction Length")
        plchoices.Add("Construction Method")
        plchoices.Add("Egress")
        plchoices.Add("Line Name")
        plchoices.Add("Ingress")
        plchoices.Add("Material")
        plchoices.Add("Material Length")
        plchoices.Add("Plat Name")
        plchoices.Add("Plat Station")
        plchoices.Add("Scale")
        plchoices.Add("Sheet Name")
        ' These items become the FieldSource in plat mode, and SaveAttribute stores them under the
        ' table source "clsPermit".
        cboTableSource.DataSource = plchoices
    End Sub
    Private Sub getSelectedAttribute()

    End Sub
    Private Function SaveAttribute() As Boolean
        Dim un As Integer = -1
        Dim selattrib As String
        ' un starts at -1, so any selected row passes the index test and un then holds that row's
        ' index for the reselect at the end.
        If Gridlabeltags.SelectedRows.Count > 0 AndAlso Gridlabeltags.SelectedRows(0).Index > un Then
            selattrib = Globals.AttributeTags.Item(Gridlabeltags.SelectedRows(0).Index).tagname
            un = Gridlabeltags.SelectedRows(0).Index
            ' isIncluded is set before the source checks below, so it stays set even when one of
            ' those checks exits early.
            Globals.AttributeTags(un).isIncluded = True
        Else
            MsgBox("Please select Attribute to Edit.", vbInformation, "Select Attribute")
            Exit Function
        End If

        If radTabular.Checked Then
            Dim x As Integer
            If cboTableSource.SelectedIndex = -1 Then
                MsgBox("Please select Table Source.", vbInformation, "Select Table Source")
                Exit Function
            End If

            If cbofield.SelectedIndex = -1 Then
                MsgBox("Please select Field Source.", vbInformation, "Select Field Source")
                Exit Function
            End If


            ' Only the first DwgAttributes entry whose Name equals the tag is updated. If none
            ' matches, nothing is written, but the tag is still marked included.
            For x = 0 To Globals.DwgAttributes.Count - 1
                If selattrib = Globals.DwgAttributes(x).Name Then
                    Dim db As New Skyline.clsDataBaseDefaultsUpdate
                    Dim conn As New ADODB.Connection
                    Dim rs As New ADODB.Recordset
                    Dim strQuery As String
                    strQuery = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and value='{2}'"
                    conn.Open(Globals.ProjectConnectionString)

                    ' The DELETE matches the previous stored value, built from the entry's old
                    ' fields before they change. For tag LINE with table Pipes, field Diameter and
                    ' IsUsed True, the value is "LINE|Pipes|Diameter|True", with single quotes
                    ' doubled for the SQL literal.
                    conn.Execute(Globals.ProcessQuery(String.Format(strQuery, Skyline_Globals.SchemaName, "TemplateLabels", (Globals.DwgAttributes.Item(x).Name & "|" & Globals.DwgAttributes.Item(x).TableSource & "|" & Globals.DwgAttributes.Item(x).FieldSource & "|" & Globals.DwgAttributes.Item(x).IsUsed).Replace("'", "''"))))
                    rs.Open(Globals.ProcessQuery(String.Format("SELECT * FROM {0}[Defaults]", Globals.platSchemaName)), conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    Globals.DwgAttributes.Item(x).TableSource = cboTableSource.Text
                    Globals.DwgAttributes.Item(x).FieldSource = cbofield.Text
                    Globals.DwgAttributes.Item(x).IsUsed = True


                    ' The new value is inserted in the same pipe-joined form, so the next save's
                    ' DELETE finds it.
                    db.InsertDefault("TemplateLabels", "LabelData", Globals.DwgAttributes.Item(x).Name & "|" & Globals.DwgAttributes.Item(x).TableSource & "|" & Globals.DwgAttributes.Item(x).FieldSource & "|" & Globals.DwgAttributes.Item(x).IsUsed, "SkylinePlat", "", "", False)
                    rs.Close()
                    conn.Close()
                    Exit For
                End If
            Next
        ElseIf radPlat.Checked Then
            If cboTableSource.SelectedIndex = -1 Then
                MsgBox("Please select Permit Value.", vbInformation, "Select Permit Value")
                Exit Function
            End If

            For x = 0 To Globals.DwgAttributes.Count - 1
                If selattrib = Globals.DwgAttributes(x).Name Then
                    Dim db As New Skyline.clsDataBaseDefaultsUpdate
                    Dim conn As New ADODB.Connection
                    Dim rs As New ADODB.Recordset
                    Dim strQuery As String
                    strQuery = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and value='{2}'"
                    conn.Open(Globals.ProjectConnectionString)

                    conn.Execute(Globals.ProcessQuery(String.Format(strQuery, Skyline_Globals.SchemaName, "TemplateLabels", (Globals.DwgAttributes.Item(x).Name & "|" & Globals.DwgAttributes.Item(x).TableSource & "|" & Globals.DwgAttributes.Item(x).FieldSource & "|" & Globals.DwgAttributes.Item(x).IsUsed).Replace("'", "''"))))
                    rs.Open(Globals.ProcessQuery(String.Format("SELECT * FROM {0}[Defaults]", Globals.platSchemaName)), conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    ' Plat sources are stored with the fixed table name "clsPermit" and the plat
                    ' item as the field. For tag TAG and item "Plat Station", the value is
                    ' "TAG|clsPermit|Plat Station|True".
                    Globals.DwgAttributes.Item(x).TableSource = "clsPermit"
                    Globals.DwgAttributes.Item(x).FieldSource = cboTableSource.Text
                    Globals.DwgAttributes.Item(x).IsUsed = True

                    db.InsertDefault("TemplateLabels", "LabelData", Globals.DwgAttributes.Item(x).Name & "|" & Globals.DwgAttributes.Item(x).TableSource & "|" & Globals.DwgAttributes.Item(x).FieldSource & "|" & Globals.DwgAttributes.Item(x).IsUsed, "SkylinePlat", "", "", False)
                    rs.Close()
                    conn.Close()
                    Exit For
                End If
            Next
        End If
        ' Every tag with the selected name is flagged, not only the selected row.
        For Y = 0 To Globals.AttributeTags.Count - 1
            If Globals.AttributeTags.Item(Y).tagname = selattrib Then
                Globals.AttributeTags.Item(Y).isIncluded = True
            End If
        Next
        btnremoveAttribute.Enabled = True

        ' The grid is unbound and then rebound so it shows the changed isIncluded values, and row
        ' un is selected again because rebinding moves the selection.
        Gridlabeltags.DataSource = Nothing
        Gridlabeltags.DataSource = Globals.AttributeTags
        Gridlabeltags.Rows(un).Selected = True

    End Function
    ' Choosing the field (a plat item in plat mode) saves the selected tag's source.
    Private Sub SourceChosen(sender As Object, e As EventArgs) Handles cbofield.SelectionChangeCommitted, cboTableSource.SelectionChangeCommitted
        ' In tabular mode, committing a table only loads its fields through TextChanged. The save
        ' waits until a field is committed.
        If sender Is cbofield OrElse radPlat.Checked Then SaveAttribute()
    End Sub

    Private Sub btnrclose_Click(sender As Object, e As EventArgs) Handles btnrclose.Click
        Me.Close()
    End Sub

    Private Sub chkuseUpperCase_CheckedChanged(sender As Object, e As EventArgs) Handles chkuseUpperCase.CheckedChanged
        ' The global flag changes as soon as the box is toggled; this form does not save it
        ' separately.
        Globals.UseUpperCaseForAttributes = chkuseUpperCase.Checked
    End Sub

    ''' <summary>
    ''' isbusy is raised before SelectMatch changes the lists and rebinds the grids, and cleared
    ''' afterwards, so a call that arrives while it is set changes nothing.
    ''' </summary>
    Private Property isbusy As Boolean = False
    Private Sub SelectMatch(sender As Object, e As EventArgs)
        Try
            Try
                Dim tlkeyword As String
                tlkeyword = CStr(GrdTBElements.SelectedRows(0).Cells(1).Value)
                Dim tlkeywordrowindex As Integer
                tlkeywordrowindex = GrdTBElements.SelectedRows(0).Index
                ' The tag text comes from the LookUpEdit that raised the event. The row being
                ' mapped is whichever GrdTBElements row is selected.
                Dim cboelement As DevExpress.XtraEditors.LookUpEdit = TryCast(sender, DevExpress.XtraEditors.LookUpEdit)
                Dim taginput As String
                taginput = cboelement.Text
                If isbusy = True Then Exit Sub
                If taginput <> "Don't Match" Then
                    isbusy = True
                    Globals.attlisttoMatch(tlkeywordrowindex).MapValue = taginput
                    Globals.attlisttoMatch(tlkeywordrowindex).IsMapped = True
                    If Not IsNothing(Globals.AttributeTags) Then
                        'remove items from dropdown list
                        For x = Globals.AttributeTags.Count - 1 To 0 Step -1
                            Dim attname As String = Globals.AttributeTags.Item(x).tagname
                            If attname = taginput Then
                                Globals.AttributeTags.RemoveAt(x)
                                Exit For
                            End If
                        Next
                    End If
                    ' Every other row loses all copies of the chosen tag from its choices, so one
                    ' tag cannot be mapped twice.
                    For i = 0 To Globals.attlisttoMatch.Count - 1
                        If i <> tlkeywordrowindex Then
                            Dim attchoices As New ObservableCollection(Of String)
                            attchoices = Globals.attlisttoMatch(i).MapChoices
                            ' MapChoices is cleared and then given back the same collection after
                            ' the removals.
                            Globals.attlisttoMatch(i).MapChoices = Nothing
                            For j = attchoices.Count - 1 To 0 Step -1
                                If attchoices.Item(j) = taginput Then
                                    attchoices.RemoveAt(j)
                                End If
                            Next
                            Globals.attlisttoMatch(i).MapChoices = attchoices
                        End If
                    Next
                Else
                    'add the tag back to to the list of available attributes
                    Dim taginputmap As String = ""
                    ' Choosing "Don't Match" on a row with no mapping changes nothing; only the
                    ' grids are rebound.
                    If Globals.attlisttoMatch(tlkeywordrowindex).MapValue <> "" Then
                        taginputmap = Globals.attlisttoMatch(tlkeywordrowindex).MapValue
                        Globals.attlisttoMatch(tlkeywordrowindex).MapValue = ""
                        Globals.attlisttoMatch(tlkeywordrowindex).IsMapped = False

                        ' The freed tag returns to every other keyword's choices, as it left them.
                        For i = 0 To Globals.attlisttoMatch.Count - 1
                            ' The freed tag is added to the end of each other row's choices. For
                            ' example, if row 2 held LINE_NAME, rows 0, 1 and 3 each get LINE_NAME
                            ' back.
                            If i <> tlkeywordrowindex Then Globals.attlisttoMatch(i).MapChoices.Add(taginputmap)
                        Next
                        ' The restored tag is a new taginfo with only tagname set, so its other
                        ' fields keep their default values.
                        Dim tinfo As New Globals.taginfo

                        tinfo.tagname = taginputmap
                        If Not IsNothing(Globals.AttributeTags) Then Globals.AttributeTags.Add(tinfo)
                    End If

                End If
                ' Both grids are unbound and then rebound so they show the changed lists, and the
                ' mapped row is selected again.
                GrdTBElements.DataSource = Nothing
                GrdTBElements.DataSource = Globals.attlisttoMatch
                GrdTBElements.Rows(tlkeywordrowindex).Selected = True
                If Not IsNothing(Globals.AttributeTags) Then
                    Gridlabeltags.DataSource = Nothing
                    Gridlabeltags.DataSource = Globals.AttributeTags
                End If
                isbusy = False


            Catch ex As System.Exception
                ' isbusy is reset here as well, so a failed match does not block later ones.
                isbusy = False
                MsgBox(ex.Message, vbExclamation, "Match Attribute")
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub
End Class
