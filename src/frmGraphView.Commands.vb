' Command handlers for a form that edits graph-view settings held in the GVTable table of the
' drawing database through ADODB. Update checks the required inputs, opens the shared connection
' globalDbs if it is closed, and edits the GVTable row whose GVID is in lblID through the shared
' recordset globalRst. It then closes both and calls formActivate. Delete asks for confirmation,
' passes the ID to glbU.DeleteGV and refreshes the list. Calc reads the largest and smallest value
' of the chosen data column, optionally filtered, and then closes the connection.
Imports ADODB
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports DevExpress.XtraEditors
Imports DevExpress.Xpo.Metadata.Helpers

Partial Public Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click

        Try
            ' Every required field must be non-empty. The first empty one shows its message and
            ' nothing is written. Any exception from here on, including a non-numeric ID, is
            ' caught below and its message shown.
            If tbName.Text = "" Then
                MsgBox("Invalid Name!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbVerScale.Text = "" Then
                MsgBox("Invalid Scale!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbMLProfText.Text = "" Then
                MsgBox("Invalid Match Line Text Size!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbObjSize.Text = "" Then
                MsgBox("Invalid Object Size!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If cboObjLayer.Text = "" Then
                MsgBox("Invalid Object Layer!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If cboObjType.Text = "" Then
                MsgBox("Invalid Object Type!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbMin.Text = "" Then
                MsgBox("Invalid Minimum Range!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbMax.Text = "" Then
                MsgBox("Invalid Maximum Range!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbGridStaFont.Text = "" Then
                MsgBox("Invalid Grid Station Font!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If cbGridStaLayer.Text = "" Then
                MsgBox("Invalid Grid Station Layer!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If cbMajorGrid.Text = "" Then
                MsgBox("Invalid Major Grid Layer!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If cbMinorGrid.Text = "" Then
                MsgBox("Invalid Minor Grid Layer!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbGridStaTxtHt.Text = "" Then
                MsgBox("Invalid Grid Station Text Size!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbGridStaTxtAng.Text = "" Then
                MsgBox("Invalid Grid Station Text Angle!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbVSpace.Text = "" Then
                MsgBox("Invalid Vertical Grid Spacing!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            If tbHSpace.Text = "" Then
                MsgBox("Invalid Horizontal Grid Spacing!", MsgBoxStyle.Information, "Graph View Settings Update")
                Exit Sub
            End If

            ' A State of 0 means the connection is closed, so it is opened only then and an open
            ' connection is reused.
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' A keyset cursor with optimistic locking makes the rows editable, and the field
            ' assignments below apply to the current row. If no row has this GVID there is no
            ' current row, the first assignment raises an error, and the Catch block handles it.
            globalRst.Open("select * from [GVTable] where GVID = " & CInt(lblID.Text), globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            With globalRst
                .Fields("Name").Value = tbName.Text

                If optLine.Checked = True Then
                    .Fields("GVType").Value = 0
                ElseIf optBar.Checked = True Then
                    .Fields("GVType").Value = 1
                ElseIf optPoint.Checked = True Then
                    .Fields("GVType").Value = 2
                ElseIf optLog.Checked = True Then
                    .Fields("GVType").Value = 3
                ElseIf opttpoint.Checked = True Then
                    .Fields("GVType").Value = 4
                ElseIf optStepGraph.Checked Then
                    .Fields("GVType").Value = 5
                End If

                .Fields("Feature").Value = cboFeature.EditValue

                .Fields("StationCol").Value = cboStation.EditValue

                .Fields("DataCol").Value = cboData.EditValue

                If IsDBNull(cboFilter.Text) = False Then
                    .Fields("FilterCol").Value = cboFilter.Text
                End If

                If IsDBNull(cboValues.Text) = False Then
                    .Fields("Value").Value = cboValues.Text
                End If

                ' With TGBlock checked, RangeMin and RangeMax keep their stored values, but tbMin
                ' and tbMax still had to be non-empty to get this far.
                If TGBlock.Checked = False Then
                    .Fields("RangeMin").Value = tbMin.Text
                    .Fields("RangeMax").Value = tbMax.Text
                End If

                .Fields("ObjSize").Value = tbObjSize.Text
                .Fields("ObjLayer").Value = cboObjLayer.Text
                .Fields("ObjType").Value = cboObjType.Text
                .Fields("MLSize").Value = tbMLProfText.Text
                ' With auto scale on, Vscale is stored as 0.0 whatever tbVerScale holds, yet
                ' tbVerScale must still be non-empty to pass the checks above.
                If cbAutoScale.Checked = True Then
                    .Fields("Vscale").Value = 0.0
                Else
                    .Fields("Vscale").Value = tbVerScale.Text
                End If

                .Fields("DrawGrid").Value = cbDrawGrid.Checked
                ' Unlike the other sizes, tbMinorGridLn gets no emptiness check before it is
                ' written.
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
                ' An empty user datum is stored as the text "0.00".
                If IsDBNull(tbUserDatum.Text) = True Or (tbUserDatum.Text = "") = True Then
                    .Fields("UserDatum").Value = "0.00"
                Else
                    .Fields("UserDatum").Value = tbUserDatum.Text
                End If

                ' An empty Y axis choice is stored as "Left".
                If cboYAxis.Text <> "" Then
                    .Fields("YAxis").Value = cboYAxis.Text
                Else
                    .Fields("YAxis").Value = "Left"
                End If

                ' Update commits the edited row. The recordset and connection are closed only
                ' after it succeeds, and on failure the Catch block closes them.
                .Update()

            End With
            globalRst.Close()
            ' A State of 1 means open.
            If globalDbs.State = 1 Then globalDbs.Close()

            ' The refresh runs only after a successful write. It receives the row handle focused
            ' in lstGView.
            formActivate(lstGView.FocusedRowHandle)
        Catch ex As System.Exception
            ' A pending edit is cancelled before closing, so a half-written row is not committed.
            ' Closing the connection here makes the next handler reopen it.
            If globalRst.State = ADODB.ObjectStateEnum.adStateOpen Then
                If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                globalRst.Close()
            End If
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any error jumps to L0, so a failed delete ends silently with no message. This handler
    ''' neither opens nor closes globalDbs itself.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        On Error GoTo L0
        If lstGView.RowCount > 0 Then

            ' MsgBox returns 1 only for OK. Cancel, or closing the box, exits without deleting.
            Dim atn As Long = MsgBox("Warning! This will delete the current Graph View!", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Alignment Database")
            If atn <> 1 Then Exit Sub

            glbU.DeleteGV(CInt(lblID.Text))

            ' After the delete the form is refreshed with row 0, then the list moves to its first
            ' row if any rows remain.
            formActivate(0)

            If lstGView.RowCount > 0 Then
                lstGView.MoveFirst()
            End If

        End If
L0:
    End Sub

    ''' <summary>
    ''' Dirty triggers the prompt. An answer of 7 (No) keeps the form open, and Yes closes an open
    ''' connection and then the form.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs)

        If Dirty = True Then
            Dim ans As Integer = MsgBox("Do you wish to Abandon Changes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Wait!")
            If ans = 7 Then
                Exit Sub
            End If
        End If
        If globalDbs.State = 1 Then globalDbs.Close()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills tbActualMax and tbActualMin with the data column's maximum and minimum, to four
    ''' decimals. Nothing happens when no data column is chosen. Any error jumps to L0, leaving
    ''' whichever boxes were already set.
    ''' </summary>
    Private Sub cmdCalc_Click(sender As Object, e As EventArgs) Handles cmdCalc.Click

        Dim strSel As String
        Dim strSql As String
        Dim rstH As New Recordset
        On Error GoTo L0

        If cboData.EditValue <> "" Then

            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB)
            End If

            ' The filter applies only when a filter column and a value are both chosen and neither
            ' is "Not Selected". Otherwise strSel stays Nothing, which concatenates as empty text,
            ' so MAX and MIN cover the whole table.
            If cboFilter.EditValue <> "" And IsDBNull(cboValues.EditValue) = False And cboFilter.EditValue <> "Not Selected" And CStr(cboValues.EditValue) <> "Not Selected" Then

                ' Numeric values for a non-text column go in unquoted. Text is quoted with each
                ' single quote doubled so it stays one literal.
                rstH.Open("select [" & cboFilter.EditValue & "] from [" & cboFeature.EditValue & "] where 1 = 0", globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                ' The preceding query with "where 1 = 0" returns no rows but still exposes the
                ' filter column's data type, which decides how the value is written into the SQL.
                Dim colType As DataTypeEnum = rstH.Fields(0).Type
                rstH.Close()
                ' For example, value 12 on a numeric column gives Where [Col] = 12, while on a
                ' text column it gives Where [Col] = '12'. A text value O'Brien becomes
                ' 'O''Brien'.
                If IsNumeric(cboValues.EditValue) = True And colType <> DataTypeEnum.adVarWChar And colType <> DataTypeEnum.adWChar And colType <> DataTypeEnum.adLongVarWChar _
                    And colType <> DataTypeEnum.adVarChar And colType <> DataTypeEnum.adChar And colType <> DataTypeEnum.adLongVarChar Then
                    strSel = " Where [" & cboFilter.EditValue & "] = " & cboValues.EditValue
                Else
                    strSel = " Where [" & cboFilter.EditValue & "] = '" & Replace(CStr(cboValues.EditValue), "'", "''") & "'"
                End If
            End If

            ' For example, feature Pipes and data column Depth with no filter give select
            ' MAX([Depth]) as MAXVAL from [Pipes].
            strSql = "select MAX([" & cboData.EditValue & "]) as MAXVAL from [" & cboFeature.EditValue & "]" & strSel

            rstH.Open(strSql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' MAX over no matching rows returns one row holding Null, so the Null check yields
            ' "0.0000". A maximum of 12.5 formats as "12.5000".
            If rstH.EOF = False AndAlso IsDBNull(rstH.Fields("maxval").Value) = False Then
                tbActualMax.Text = Format(CDbl(rstH.Fields("maxval").Value), "###0.0000")
            Else
                tbActualMax.Text = "0.0000"
            End If
            rstH.Close()

            ' The MIN query reuses the same strSel, so both limits come from the same filtered
            ' rows.
            strSql = "select MIN([" & cboData.EditValue & "]) as MINVAL from [" & cboFeature.EditValue & "]" & strSel
            rstH.Open(strSql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            If rstH.EOF = False AndAlso IsDBNull(rstH.Fields("minval").Value) = False Then
                tbActualMin.Text = Format(CDbl(rstH.Fields("minval").Value), "###0.0000")
            Else
                tbActualMin.Text = "0.0000"
            End If
            rstH.Close()

        End If

' Success also falls through to L0, so the connection is closed whether or not the queries worked.
L0:

        If globalDbs.State = 1 Then globalDbs.Close()

    End Sub

End Class
