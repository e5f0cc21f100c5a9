' Edits graph-view definitions stored in the GVTable of the drawing database, working through the
' shared ADODB objects globalDbs and globalRst and reopening the connection from DwgDB whenever it
' is closed. cmdAdd_Click checks the form, writes one new GVTable row, then refreshes the list
' through formActivate with NewGv set. rowSelection does the reverse mapping, from the focused
' lstGView row back into the controls, so both must agree on field names and codes. Choosing a
' feature fills the station, data and filter lists from the Attribute table, and choosing a filter
' column then fills the value list. Edit handlers only raise the Dirty flag through dirt.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports ADODB
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Events
Imports ManagedMapApi
Imports PMLJson

Partial Public Class frmGraphView
    Inherits XtraForm

    ''' <summary>
    ''' Each required box is checked for emptiness only, and the first blank one stops the sub
    ''' before the database is touched. Field types are left to the recordset to convert.
    ''' </summary>
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        ' Any runtime error jumps to err, which shows the error and ends the sub.
        On Error GoTo err
        If tbName.Text = "" Then
            MsgBox("Invalid Name!")
            Exit Sub
        End If
        If tbVerScale.Text = "" Then
            MsgBox("Invalid Scale!")
            Exit Sub
        End If
        If tbMLProfText.Text = "" Then
            MsgBox("Invalid Match Line Text Size!")
            Exit Sub
        End If

        If tbObjSize.Text = "" Then
            MsgBox("Invalid Object Size!")
            Exit Sub
        End If

        If cboObjLayer.Text = "" Then
            MsgBox("Invalid Object Layer!")
            Exit Sub
        End If

        If cboObjType.Text = "" Then
            MsgBox("Invalid Object Type!")
            Exit Sub
        End If
        If tbMin.Text = "" Then
            MsgBox("Invalid Minimum Range!")
            Exit Sub
        End If
        If tbMax.Text = "" Then
            MsgBox("Invalid Maximum Range!")
            Exit Sub
        End If
        If tbGridStaFont.Text = "" Then
            MsgBox("Invalid Grid Station Font!")
            Exit Sub
        End If
        If cbGridStaLayer.Text = "" Then
            MsgBox("Invalid Grid Station Layer!")
            Exit Sub
        End If
        If cbMajorGrid.Text = "" Then
            MsgBox("Invalid Major Grid Layer!")
            Exit Sub
        End If
        If cbMinorGrid.Text = "" Then
            MsgBox("Invalid Minor Grid Layer!")
            Exit Sub
        End If
        If tbGridStaTxtHt.Text = "" Then
            MsgBox("Invalid Grid Station Text Size!")
            Exit Sub
        End If
        If tbGridStaTxtAng.Text = "" Then
            MsgBox("Invalid Grid Station Text Angle!")
            Exit Sub
        End If
        If tbVSpace.Text = "" Then
            MsgBox("Invalid Vertical Grid Spacing!")
            Exit Sub
        End If
        If tbHSpace.Text = "" Then
            MsgBox("Invalid Horizontal Grid Spacing!")
            Exit Sub
        End If
        ' The connection is opened only if closed, so an open one is reused. It is closed again at
        ' the end of the sub and in the error path.
        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)

        ' A keyset cursor with optimistic locking gives an updatable recordset, which AddNew and
        ' Update need.
        globalRst.Open("select * from [GVTable]", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With globalRst
            .AddNew()
            .Fields("Name").Value = tbName.Text
            ' Option buttons map to GVType codes 0 to 5, the same codes rowSelection reads back,
            ' so the two mappings must change together. If no option is checked, GVType is left
            ' unassigned.
            If optLine.Checked Then
                .Fields("GVType").Value = 0
            ElseIf optBar.Checked Then
                .Fields("GVType").Value = 1
            ElseIf optPoint.Checked Then
                .Fields("GVType").Value = 2
            ElseIf optLog.Checked Then
                .Fields("GVType").Value = 3
            ElseIf opttpoint.Checked Then
                .Fields("GVType").Value = 4
            ElseIf optStepGraph.Checked Then
                .Fields("GVType").Value = 5
            End If

            .Fields("Feature").Value = cboFeature.EditValue
            .Fields("StationCol").Value = cboStation.EditValue
            .Fields("DataCol").Value = cboData.EditValue
            ' Text is a String, so IsDBNull is false here and the shown text is stored, including
            ' the literal "Not Selected".
            If Not IsDBNull(cboFilter.Text) Then .Fields("FilterCol").Value = cboFilter.Text
            If Not IsDBNull(cboValues.Text) Then .Fields("Value").Value = cboValues.Text
            .Fields("RangeMin").Value = tbMin.Text
            .Fields("RangeMax").Value = tbMax.Text
            .Fields("ObjSize").Value = tbObjSize.Text
            .Fields("ObjLayer").Value = cboObjLayer.Text
            .Fields("ObjType").Value = cboObjType.Text
            .Fields("MLSize").Value = tbMLProfText.Text

            ' Auto scale is stored as Vscale 0.0. rowSelection treats a stored 0 as auto scale, so
            ' a typed scale of 0 comes back as auto.
            If cbAutoScale.Checked Then
                .Fields("Vscale").Value = 0.0
            Else
                .Fields("Vscale").Value = tbVerScale.Text
            End If
            .Fields("DrawGrid").Value = cbDrawGrid.Checked
            .Fields("MNGridLnsNo").Value = tbMinorGridLn.Text
            .Fields("StationFont").Value = tbGridStaFont.Text
            .Fields("StationLayer").Value = cbGridStaLayer.Text
            .Fields("StationSize").Value = tbGridStaTxtHt.Text
            .Fields("StationAngle").Value = tbGridStaTxtAng.Text
            .Fields("GridVertSpcMJ").Value = tbVSpace.Text
            .Fields("GridHorSpcMN").Value = tbHSpace.Text
            .Fields("GridLayerMJ").Value = cbMajorGrid.Text
            .Fields("GridLayerMN").Value = cbMinorGrid.Text

            .Fields("showstations").Value = cbShowStations.Checked
            .Fields("TogUserDatum").Value = cbUserDatum.Checked
            .Fields("inverty").Value = cbInvertY.Checked

            ' A blank datum is saved as "0.00" and a blank Y axis as "Left". rowSelection applies
            ' the same defaults when these fields are null.
            If IsDBNull(tbUserDatum.Text) Or tbUserDatum.Text = "" Then
                .Fields("UserDatum").Value = "0.00"
            Else
                .Fields("UserDatum").Value = tbUserDatum.Text
            End If

            If cboYAxis.Text <> "" Then
                .Fields("YAxis").Value = cboYAxis.Text
            Else
                .Fields("YAxis").Value = "Left"
            End If

            .Update()
        End With
        globalRst.Close()

        ' Checking the box fires its CheckedChanged handler only if the value changes, and that
        ' handler sets NewGv to False. NewGv is set to True afterwards so it ends True before
        ' formActivate gets the row after the focused one.
        CBShowAllGraphs.Checked = True

        NewGv = True
        formActivate(lstGView.FocusedRowHandle + 1)

        If globalDbs.State = ObjectStateEnum.adStateOpen Then globalDbs.Close()

        Exit Sub
' Reached only through On Error. A pending AddNew is cancelled so no half-filled row is kept. The
' recordset is closed so the next Open on globalRst does not meet an already open object.
err:
        MsgBox(Err.Description)
        If globalRst.State = ObjectStateEnum.adStateOpen Then
            If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
            globalRst.Close()
        End If
        If globalDbs.State = ObjectStateEnum.adStateOpen Then globalDbs.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the value list with "Not Selected" first, then the sorted distinct values of the
    ''' chosen filter column in the selected feature's table.
    ''' </summary>
    Private Sub cboFilter_EditValueChanged(sender As Object, e As EventArgs) Handles cboFilter.EditValueChanged
        Dim strsqlv As String, rec As New Recordset
        dirt()
        cboValues.SelectedText = ""
        cboValues.Properties.Items.Clear()
        cboValues.Properties.Items.Add("Not Selected")
        If Not IsDBNull(cboFilter.EditValue) And cboFilter.EditValue <> "Not Selected" Then
            ' Table and column names go inside brackets with any "]" doubled, so a column named
            ' a]b becomes [a]]b] and stays one identifier.
            strsqlv = "select  distinct [" & Replace(cboFilter.EditValue & "", "]", "]]") & "] from [" & Replace(cboFeature.EditValue & "", "]", "]]") & "] order by [" & Replace(cboFilter.EditValue & "", "]", "]]") & "]"
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            rec.Open(strsqlv, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' The keyset cursor reports a real RecordCount, so an empty result skips the loop and
            ' leaves only "Not Selected".
            If rec.RecordCount > 0 Then
                rec.MoveFirst()
                While Not rec.EOF
                    cboValues.Properties.Items.Add(rec.Fields(0).Value)
                    rec.MoveNext()
                End While
            End If
            cboValues.Enabled = True
            LabelControl19.Enabled = True
            rec.Close()
        Else
            ' No usable filter column means no value can be chosen, so the value list is reset and
            ' disabled along with its label.
            cboValues.EditValue = "Not Selected"
            cboValues.Enabled = False
            LabelControl19.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Every edit handler calls this to mark the form as changed.
    ''' </summary>
    Private Sub dirt()
        Dirty = True
    End Sub

    ''' <summary>
    ''' Clears the old feature's station, data and filter lists first, so attributes from the
    ''' previous feature cannot remain. PopAttLst then refills them. The value list stays disabled
    ''' until a filter column is picked.
    ''' </summary>
    Private Sub cboFeature_EditValueChanged(sender As Object, e As EventArgs) Handles cboFeature.EditValueChanged
        dirt()
        cboStation.Properties.DataSource = Nothing
        cboData.Properties.DataSource = Nothing
        cboStation.Properties.Columns.Clear()
        cboData.Properties.Columns.Clear()
        cboFilter.Properties.Items.Clear()
        cboFilter.Properties.Items.Add("Not Selected")

        If cboFeature.EditValue <> "" Then
            cboStation.Enabled = True
            cboData.Enabled = True
            cboFilter.Enabled = True
            PopAttLst(cboFeature.EditValue)
            LabelControl16.Enabled = True
            LabelControl17.Enabled = True
            LabelControl18.Enabled = True
            cboValues.Text = ""
            cboValues.Enabled = False
            LabelControl19.Enabled = False
        Else
            cboStation.Enabled = False
            cboData.Enabled = False
            cboFilter.Enabled = False
            LabelControl16.Enabled = False
            LabelControl17.Enabled = False
            LabelControl18.Enabled = False
            cboValues.Text = ""
            cboValues.Enabled = False
            LabelControl19.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Loads the feature's attribute names in Column order. One DataTable serves as the source for
    ''' both the station and the data lookups, and the same names are appended to the filter list
    ''' after "Not Selected".
    ''' </summary>
    Private Sub PopAttLst(ByRef code As String)
        Dim rec As New Recordset, strsql As String

        ' Single quotes in the code are doubled, so ab'c is sent as 'ab''c'.
        strsql = "select [Attribute] from [Attribute] where [Code] = '" & Replace(code & "", "'", "''") & "' order by [Column]"
        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        rec.Open(strsql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If rec.RecordCount > 0 Then
            Dim dta As New System.Data.OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            dta.Fill(dt, rec)
            cboStation.Properties.DataSource = dt
            cboData.Properties.DataSource = dt

            ' Rewinds the cursor so the loop starts at the first row, wherever Fill left it.
            rec.MoveFirst()
            While Not rec.EOF
                cboFilter.Properties.Items.Add(rec.Fields(0).Value)
                rec.MoveNext()
            End While
            cboStation.Properties.DisplayMember = "Attribute"
            cboStation.Properties.ValueMember = "Attribute"
            cboData.Properties.DisplayMember = "Attribute"
            cboData.Properties.ValueMember = "Attribute"


        End If
        ' The recordset is closed on both paths, but the connection is left open.
        rec.Close()
    End Sub

    Private Sub lstGV_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Copies the focused grid row into the editing controls and exits when no row is focused
    ''' (negative handle). On error a message is shown and the controls stay partly filled.
    ''' </summary>
    Sub rowSelection()
        Dim dr As DataRow

        If lstGView.FocusedRowHandle < 0 Then Exit Sub
        On Error GoTo err
        dr = lstGView.GetFocusedDataRow
        lblID.Text = dr("GVID")

        tbName.Text = dr("Name")
        ' A GVType outside 0 to 5 leaves the option buttons as they were.
        Select Case dr("GVType")
            Case 0
                optLine.Checked = True
            Case 1
                optBar.Checked = True
            Case 2
                optPoint.Checked = True
            Case 3
                optLog.Checked = True
            Case 4
                opttpoint.Checked = True
            Case 5
                optStepGraph.Checked = True
        End Select

        ' When the feature differs, assigning it fires cboFeature_EditValueChanged. That reloads
        ' the station and data sources, so this must come before StationCol and DataCol are set.
        If Not IsDBNull(dr("Feature")) Then
            cboFeature.EditValue = dr("Feature")
        End If
        cboStation.EditValue = dr("StationCol")
        cboData.EditValue = dr("DataCol")

        ' Assigning the filter fires its handler, which fills cboValues before the stored Value is
        ' set below.
        If Not IsDBNull(dr("FilterCol")) Then
            cboFilter.EditValue = dr("FilterCol")
        Else
            cboFilter.EditValue = "Not Selected"
        End If

        If Not IsDBNull(dr("Value")) Then
            cboValues.EditValue = dr("Value")
        Else
            cboValues.EditValue = "Not Selected"
        End If
        ' While TGBlock is checked, the range and actual min/max boxes keep their current
        ' contents.
        If Not TGBlock.Checked Then
            tbMin.Text = dr("RangeMin")
            tbMax.Text = dr("RangeMax")
        End If

        tbObjSize.Text = dr("ObjSize")
        cboObjLayer.Text = dr("ObjLayer")
        cboObjType.Text = dr("ObjType")
        tbMLProfText.Text = dr("MLSize")

        ' A stored 0.0 is the auto-scale marker written by cmdAdd_Click.
        Dim verscale As Double = dr("VScale")
        tbVerScale.Text = verscale

        If verscale = 0.0 Then
            cbAutoScale.Checked = True
        Else
            cbAutoScale.Checked = False
        End If
        cbDrawGrid.Checked = dr("DrawGrid")
        tbMinorGridLn.Text = dr("MNGridLnsNo")
        tbGridStaFont.Text = dr("StationFont")
        cbGridStaLayer.Text = dr("StationLayer")
        tbGridStaTxtHt.Text = dr("StationSize")
        tbGridStaTxtAng.Text = dr("StationAngle")
        tbVSpace.Text = dr("GridVertSpcMJ")
        tbHSpace.Text = dr("GridHorSpcMN")
        cbMajorGrid.Text = dr("GridLayerMJ")
        cbMinorGrid.Text = dr("GridLayerMN")

        cbShowStations.Checked = dr("ShowStations")
        cbUserDatum.Checked = dr("togUserDatum")
        cbInvertY.Checked = dr("invertY")
        If IsDBNull(dr("UserDatum")) Then
            tbUserDatum.Text = "0.00"
        Else
            tbUserDatum.Text = dr("UserDatum")
        End If

        If IsDBNull(dr("YAxis")) Then
            cboYAxis.Text = "Left"
        Else
            cboYAxis.Text = dr("YAxis")
        End If

        If Not TGBlock.Checked Then
            tbActualMin.Text = "0.0000"
            tbActualMax.Text = "0.0000"
        End If

' Normal completion also falls through to this label. Err.Number is 0 then, so no message appears.
err:
        If Err.Number > 0 Then
            MsgBox(Err.Description)
        End If

    End Sub

    Private Sub cbAutoScale_CheckedChanged(sender As Object, e As EventArgs) Handles cbAutoScale.Click
        dirt()
    End Sub

    Private Sub cbDrawGrid_CheckedChanged(sender As Object, e As EventArgs) Handles cbDrawGrid.CheckedChanged
        dirt()
    End Sub

    Private Sub cbInvertY_CheckedChanged(sender As Object, e As EventArgs) Handles cbInvertY.CheckedChanged
        dirt()
    End Sub

    Private Sub cbMajorGrid_Click(sender As Object, e As EventArgs) Handles cbMajorGrid.Click
        dirt()
    End Sub

    Private Sub cbMinorGrid_Click(sender As Object, e As EventArgs) Handles cbMinorGrid.Click
        dirt()
    End Sub

    Private Sub cboData_EditValueChanged(sender As Object, e As EventArgs) Handles cboData.EditValueChanged
        dirt()
    End Sub

    Private Sub cboObjLayer_Click(sender As Object, e As EventArgs) Handles cboObjLayer.Click
        dirt()
    End Sub


    Private Sub cboObjType_EditValueChanged(sender As Object, e As EventArgs) Handles cboObjType.EditValueChanged
        dirt()
    End Sub

    Private Sub cboStation_EditValueChanged(sender As Object, e As EventArgs) Handles cboStation.EditValueChanged
        dirt()
    End Sub


    ''' <summary>
    ''' Refreshes the editor so the newly chosen value shows before the form is marked dirty.
    ''' </summary>
    Private Sub cboValues_EditValueChanged(sender As Object, e As EventArgs) Handles cboValues.EditValueChanged
        cboValues.Refresh()
        dirt()
    End Sub

    ''' <summary>
    ''' NewGv is the inverse of the checkbox, and formActivate(0) runs on every change of it.
    ''' </summary>
    Private Sub CBShowAllGraphs_CheckedChanged(sender As Object, e As EventArgs) Handles CBShowAllGraphs.CheckedChanged
        If CBShowAllGraphs.Checked = True Then
            NewGv = False
        Else
            NewGv = True
        End If
        formActivate(0)
    End Sub

    ''' <summary>
    ''' A station location can only be set while stations are shown, so unchecking also clears it.
    ''' </summary>
    Private Sub cbShowStations_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowStations.CheckedChanged
        cbStaLocation.Enabled = cbShowStations.Checked

        If Not cbShowStations.Checked Then cbStaLocation.Checked = False
        dirt()
    End Sub

    ''' <summary>
    ''' With the user datum toggled on, the typed datum box is locked and cmdDatums becomes
    ''' available. Toggling it off reverses both.
    ''' </summary>
    Private Sub cbUserDatum_CheckedChanged(sender As Object, e As EventArgs) Handles cbUserDatum.CheckedChanged
        If cbUserDatum.Checked Then
            tbUserDatum.Enabled = False
            cmdDatums.Enabled = True
        Else
            tbUserDatum.Enabled = True
            cmdDatums.Enabled = False
        End If
        dirt()
    End Sub

End Class
