' Lets the user pick one of the current project's alignments and edit its designator, product,
' line and route types, reroute parent, interstate flag and scan option. GetAlignments loads the
' active alignments into CboAlignments, and choosing one reads that row into the editors. The scan
' option radio sets the shared Skyline_Globals.useSlope and GroupStaType values, which
' CmdUpdateAlign_Click writes to the Alignment row and to the matching Group rows. Every query
' uses the shared globalDbs connection, opened from DwgDB only when it is found closed.
Imports DevExpress.XtraEditors
Imports ADODB
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class EditAlignment
    ''' <summary>
    ''' Shown again when this form closes, through a late-bound call to show.
    ''' </summary>
    Public MainForm As Object
    Dim glbU As New glbUtils
    Private useHorizontal As Boolean
    Private useSlope As Boolean
    ''' <summary>
    ''' Setting the form's transparency comes first, then the list is filled. GetAlignments sets
    ''' CboAlignments.EditValue, which raises EditValueChanged and fills the detail editors.
    ''' </summary>
    Private Sub EditAlignment_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetFormTransparentcy(Me)
        GetAlignments()
    End Sub
    ''' <summary>
    ''' Only rows of ProjectID whose Active is null or True are listed. The data source is cleared
    ''' first, so an empty result leaves an empty dropdown.
    ''' </summary>
    Private Sub GetAlignments()
        Dim rs1 As Recordset = New Recordset
        Dim strSel As String = Nothing
        strSel = "Select AID, Name, Description, Beg_Station, Beg_MP, Date_Created , Handle, EType, MatKey, Length, SlopeLength, MastDWG, GroupID, UseSlope from Alignment where ProjID = " & ProjectID & " And (Active is null OR Active = True)"
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        rs1.Open(strSel, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        CboAlignments.Properties.DataSource = Nothing
        If rs1.RecordCount > 0 Then
            Dim Da As OleDbDataAdapter = New OleDbDataAdapter()
            Dim Dt As DataTable = New DataTable()
            ' This Fill overload copies the rows of the ADODB recordset into the DataTable, so the
            ' combo is bound to a detached copy rather than to the recordset.
            Da.Fill(Dt, rs1)
            CboAlignments.Properties.DataSource = Dt
            CboAlignments.Properties.DisplayMember = "Name"
            CboAlignments.Properties.ValueMember = "AID"
            CboAlignments.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            ' Preselects the alignment held in alignID, which triggers the detail load for that
            ' row.
            CboAlignments.EditValue = CInt(alignID)
        End If
        rs1.Close()
        MyDa.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the selected alignment by AID and fills the editors only when exactly one row comes
    ''' back.
    ''' </summary>
    Private Sub CboAlignments_EditValueChanged(sender As Object, e As EventArgs) Handles CboAlignments.EditValueChanged
        Dim sSQL As String
        Dim RsAlign As New Recordset
        Try
            sSQL = "Select Parent_AID, Designator, ProductType, LineType, RouteType, Interstate, UseSlope from Alignment where (AID = " & CboAlignments.EditValue & ")"
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            RsAlign.Open(sSQL, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If (RsAlign.RecordCount = 1) Then
                ' A True UseSlope selects index 1. When that changes the index,
                ' radScanOption_SelectedIndexChanged also updates Skyline_Globals.useSlope and
                ' GroupStaType.
                If RsAlign.Fields("UseSlope").Value = True Then
                    radScanOption.SelectedIndex = 1
                Else
                    radScanOption.SelectedIndex = 0
                End If
                ' Appending "" turns a null field into an empty string before it goes into the
                ' text box.
                cbDesignator.Text = RsAlign.Fields("Designator").Value & ""
                cbProductType.Text = RsAlign.Fields("ProductType").Value & ""
                cbLineType.Text = RsAlign.Fields("LineType").Value & ""
                cbRouteType.Text = RsAlign.Fields("RouteType").Value & ""
                ' The parent is set only for values above 0, so an alignment without a parent
                ' keeps whatever parent was shown before.
                If RsAlign.Fields("Parent_AID").Value > 0 Then
                    CboAlignmentsParent.EditValue = RsAlign.Fields("Parent_AID").Value
                End If
                chkInterstate.Checked = RsAlign.Fields("Interstate").Value
            End If
            RsAlign.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Closes the recordset if an exception left it open.
            If RsAlign.State <> ObjectStateEnum.adStateClosed Then RsAlign.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Any error while showing MainForm is swallowed, so closing this form never fails.
    ''' </summary>
    Private Sub EditAlignment_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not IsNothing(MainForm) Then
                MainForm.show()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reopens the selected row with an optimistic lock and overwrites every editable field. Empty
    ''' text falls back to defaults: Designator gets "DWGNAME:HANDLE", and the three type fields get
    ''' "Unknown".
    ''' </summary>
    Private Sub CmdUpdateAlign_Click(sender As Object, e As EventArgs) Handles CmdUpdateAlign.Click
        Dim sSql As String
        Dim RsAlign As New Recordset
        Dim ModCnt As Integer
        Try
            sSql = "Select Parent_AID, Designator, ProductType, LineType, RouteType, Interstate, UseSlope from Alignment where (AID = " & CboAlignments.EditValue & ")"
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            RsAlign.Open(sSql, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If RsAlign.RecordCount = 0 Then
                MsgBox("Cannot update alignment, the record doesn't exist!")
                RsAlign.Close()
                Exit Sub
            End If
            ' Reads the shared flag set by the radio group, not the form's own useSlope field.
            If Skyline_Globals.useSlope = True Then
                RsAlign.Fields("UseSlope").Value = True
            Else
                RsAlign.Fields("UseSlope").Value = False
            End If
            If cbDesignator.Text = "" Then
                RsAlign.Fields("Designator").Value = "DWGNAME:HANDLE"
            Else
                RsAlign.Fields("Designator").Value = cbDesignator.Text
            End If
            If cbProductType.Text = "" Then
                RsAlign.Fields("ProductType").Value = "Unknown"
            Else
                RsAlign.Fields("ProductType").Value = cbProductType.Text
            End If
            If cbLineType.Text = "" Then
                RsAlign.Fields("LineType").Value = "Unknown"
            Else
                RsAlign.Fields("LineType").Value = cbLineType.Text
            End If
            If cbRouteType.Text = "" Then
                RsAlign.Fields("RouteType").Value = "Unknown"
            Else
                RsAlign.Fields("RouteType").Value = cbRouteType.Text
            End If
            ' The parent combo's value is written even when the combo is hidden because the line
            ' type is not Reroute. Any value that is not above 0 is stored as 0.
            If CboAlignmentsParent.EditValue > 0 Then
                RsAlign.Fields("Parent_AID").Value = CboAlignmentsParent.EditValue
            Else
                RsAlign.Fields("Parent_AID").Value = 0
            End If
            If chkInterstate.Checked = True Then
                RsAlign.Fields("Interstate").Value = True
            Else
                RsAlign.Fields("Interstate").Value = False
            End If
            RsAlign.Update()
            RsAlign.Close()
            MessageBox.Show("Update Alignment Successfully!")
            Dim sSql1 As String
            ' This is keyed by the current CboAlignments choice.
            sSql1 = "Update [Group] SET StaType = " & GroupStaType & " WHERE AID = " & CboAlignments.EditValue
            ' ModCnt receives the number of affected records. GroupStaType comes from the radio
            ' group: 0 for index 0 and 1 otherwise.
            globalDbs.Execute(sSql1, ModCnt)
            If ModCnt < 0 Then
                MessageBox.Show("Unable to Apply Update in Group table!")
            End If
            ' Reloads the list, which reselects alignID rather than the alignment just edited.
            GetAlignments()
        Catch ex As Exception
            MessageBox.Show("Unable to update alignment: " & ex.Message)
        Finally
            If RsAlign.State <> ObjectStateEnum.adStateClosed Then
                ' If the failure came mid-edit, CancelUpdate drops the pending field changes
                ' before the close.
                If RsAlign.EditMode <> EditModeEnum.adEditNone Then RsAlign.CancelUpdate()
                RsAlign.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Only the "Reroute" line type shows the parent picker. That picker shares the alignment
    ''' list's data source, so any listed alignment can be chosen as the parent.
    ''' </summary>
    Private Sub cbLineType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLineType.SelectedIndexChanged
        If cbLineType.Text = "Reroute" Then
            lblParent.Visible = True
            CboAlignmentsParent.Visible = True
            CboAlignmentsParent.Properties.DataSource = CboAlignments.Properties.DataSource
            CboAlignmentsParent.Properties.DisplayMember = "Name"
            CboAlignmentsParent.Properties.ValueMember = "AID"
        Else
            lblParent.Visible = False
            CboAlignmentsParent.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Index 0 sets useSlope to False and GroupStaType to 0. Any other index sets them to True and
    ''' 1.
    ''' </summary>
    Private Sub radScanOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles radScanOption.SelectedIndexChanged

        If radScanOption.SelectedIndex = 0 Then
            Skyline_Globals.useSlope = False
            GroupStaType = 0
        Else
            Skyline_Globals.useSlope = True
            GroupStaType = 1
        End If
    End Sub
End Class
