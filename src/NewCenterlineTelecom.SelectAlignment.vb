' Lets the user pick a polyline in AutoCAD and record it as a new alignment in the drawing
' database, and fills a material lookup from that database. CmdSelect_Click sets the slope mode
' and calls SelectAlignment. SelectAlignment checks the picked entity, registers it and inserts
' the Alignment row, then hands off to WriteAlignmenttoPoint. WriteAlignmenttoPoint runs a writer
' chosen by entity type, then completes the row from iPntID, endHorSta and endSlopeSta. The shared
' connection globalDbs is opened on demand and closed after each stage, and NewAlignID and
' BegStaHor carry values from the first stage to the second.
Imports acapp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Any failure after the connection opens is swallowed by the empty Catch, so the lookup simply
    ''' stays unpopulated, and Finally always closes the connection.
    ''' </summary>
    Sub GetMaterials()
        Dim MatCategory As String
        Dim DefaultMatKey As Integer
        MatCategory = US.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultCategory", "PIPE", "ALIGNDB", "ALIGNDB")
        DefaultMatKey = US.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultMatKey", 0, "ALIGNDB", "ALIGNDB")
        Dim tmprs As New ADODB.Connection
        Dim rs As New ADODB.Recordset

        Try
            tmprs.Open(DwgDB)

            ' The fragment ends with ")" to close the "AND(" group opened in the query below, so
            ' it cannot be left out of the SQL. An empty category exits through Finally, which
            ' still closes the connection.
            If MatCategory <> "" Then
                MatCategory = " AND MatDesc.MatCategory = '" & Replace(MatCategory, "'", "''") & "')"
            Else
                MsgBox("Please set default category first!", MsgBoxStyle.Information, "New Alignment")
                Exit Sub
            End If


            Dim Query As String
            ' With the default category this reads: project rows or shared rows (ProjID 0 or
            ' Null), AND (MATEvent 0 or 2 AND MatCategory = 'PIPE'), sorted by description.
            Query = "SELECT matkey, matdesc, MatDesc.MatNum, MatDesc.MatType, MatDesc.MatCategory FROM MatDesc INNER JOIN MatCategory ON MatDesc.MatCategory = MatCategory.MatCategory WHERE ((MatDesc.ProjID=" & ProjectID & ") " &
                    " OR (MatDesc.ProjID=0) OR (MatDesc.ProjID Is Null))" &
                    "   AND( (MatCategory.MATEvent=0 or MatCategory.MATEvent=2) " &
                    MatCategory & " Order by Matdesc.matdesc"

            rs.Open(Query, tmprs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


            Try
                Ds = New DataSet
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' The table name "matdesc" must match the data member given to the BindingSource on
            ' the next line.
            myDa.Fill(Ds, rs, "matdesc")

            BS = New BindingSource(Ds, "matdesc")
            LUMatdesc.Properties.DataSource = BS


            LUMatdesc.Properties.AutoSearchColumnIndex = 0
            LUMatdesc.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            LUMatdesc.Properties.BestFitRowCount = 5
            LUMatdesc.Properties.DisplayMember = "matdesc"
            LUMatdesc.Properties.DropDownRows = 15
            LUMatdesc.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoFilter
            LUMatdesc.Properties.ValueMember = "matkey"

            ' PopulateColumns builds one column per selected field in query order, so indexes 0 to
            ' 4 below map to matkey, matdesc, MatNum, MatType and MatCategory.
            LUMatdesc.Properties.ForceInitialize()

            LUMatdesc.Properties.PopulateColumns()

            LUMatdesc.Properties.Columns(1).Caption = "Material Description"
            LUMatdesc.Properties.Columns(2).Caption = "Bubble #"

            LUMatdesc.Properties.Columns(4).Caption = "Category"

            'Hide the First Column
            LUMatdesc.Properties.Columns(0).Visible = False

            'Hide the Material Type Column
            LUMatdesc.Properties.Columns(3).Visible = False
            ' Preselects the row whose matkey equals the stored default key.
            LUMatdesc.EditValue = DefaultMatKey
        Catch ex As System.Exception
        Finally
            If tmprs.State <> ADODB.ObjectStateEnum.adStateClosed Then tmprs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Model space is made active before the form hides, so the pick happens there. If selection or
    ''' saving fails, the form reappears so the user can try again.
    ''' </summary>
    Private Sub CmdSelect_Click(sender As Object, e As EventArgs) Handles CmdSelect.Click
        Dim AcDoc As Autodesk.AutoCAD.Interop.AcadDocument
        AcDoc = acapp.DocumentManager.MdiActiveDocument.GetAcadDocument
        AcDoc.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acModelSpace
        Me.Hide()
        ' The slope option sets both useSlope and GroupStaType, with GroupStaType 1 for slope and
        ' 0 otherwise.
        If obSlope.Checked = True Then
            useSlope = True
            GroupStaType = 1
        Else
            useSlope = False
            GroupStaType = 0
        End If
        If SelectAlignment() = False Then
            Me.Show()
            Return
        End If
        Me.Close()
    End Sub

    Private Function SelectAlignment() As Boolean
        Dim Align As Object
        Dim Alignento As New ADODB.Recordset
        Me.Hide()
        Err.Clear()
        Dim Alignment As Object
        Dim AcDoc As Autodesk.AutoCAD.Interop.AcadDocument
        AcDoc = acapp.DocumentManager.MdiActiveDocument.GetAcadDocument
        AcDoc.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acModelSpace
        Try
            ' GetEntity fills Align with the picked object. A cancelled or empty pick raises a
            ' COMException, which ends the method before anything is written.
            AcDoc.Utility.GetEntity(Align, Alignment, "Select Alignment:")
        Catch ex As System.Runtime.InteropServices.COMException
            MsgBox("Error: Nothing Selected!", MsgBoxStyle.Critical)
            Return False
        End Try
        AcDoc.Utility.Prompt("")

        ' Only lightweight polylines, 3D polylines and 2D polylines whose Type is not 3 get
        ' through. These are the three kinds WriteAlignmenttoPoint can dispatch.
        If Align.EntityName = "AcDb2dPolyline" Then
            If Align.Type = 3 Then
                MsgBox("Error: Splined Entity Selected!", MsgBoxStyle.Critical)
                Return False
            End If
        ElseIf Align.EntityName = "AcDb3dPolyline" OrElse Align.EntityName = "AcDbPolyline" Then
            'Do nothing
        Else
            MsgBox("Error: Wrong Entity Type Selected!", MsgBoxStyle.Critical)
            Return False
        End If

        ' BegStaHor is set here because WriteAlignmenttoPoint later subtracts it from the end
        ' stations.
        BegStaHor = Tbbstation1.Text

        Dim getdate As String
        getdate = FormatDateTime(Now, DateFormat.ShortDate)

        'Make the Alignment a Reference ID
        Dim refID As Long
        ' A reference ID of 0 means the drawing is not registered yet, so one is created on the
        ' open shared connection.
        refID = glbU.GetREFID(AcDoc.Name, AcDoc.Path)
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        If refID = 0 Then
            refID = glbU.CreateRefID(globalDbs, AcDoc.Name, AcDoc.Path)
        End If
        ENTID = glbU.GetEntity(globalDbs, Align, 0, False, refID, getdate)
        Dim sql As String
        ' The projid = 0 filter only limits the rows fetched; the recordset is opened updatable so
        ' AddNew can insert the new alignment.
        sql = "SELECT   * FROM [Alignment] where projid = 0 "
        Alignento.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' Built from day of month and time, for example day 5 at 14:03:07 gives 5140307.
        ' WriteAlignmenttoPoint later overwrites this field with iPntID.
        Dim PID As Long = Format(Now, "dHHmmss") 'this is our root PID we define
        With Alignento
            Try
                .AddNew()
                .Fields("Name").Value = tbName.Text
                .Fields("Description").Value = tbDesc.Text
                .Fields("createdby").Value = Environment.UserName
                .Fields("date_created").Value = getdate
                .Fields("Beg_Station").Value = BegStaHor
                .Fields("Direction").Value = True
                .Fields("ProjID").Value = ProjectID
                ' Non-numeric milepost text makes CDbl throw, so the Catch cancels the pending row
                ' and returns False.
                .Fields("Beg_MP").Value = CDbl(TbBegMp.Text)
                'added this line for now until ado is updated
                .Fields("matkey").Value = 0
                .Fields("MastDWG").Value = AcDoc.FullName
                .Fields("Handle").Value = Align.Handle
                .Fields("EType").Value = Align.EntityName
                .Fields("PID").Value = PID
                ' Blank combo boxes fall back to fixed placeholder values rather than leaving the
                ' fields empty.
                If cbDesignator.Text <> String.Empty Then .Fields("Designator").Value = cbDesignator.Text Else .Fields("Designator").Value = "DWGNAME:HANDLE"
                If cbProductType.Text <> String.Empty Then .Fields("ProductType").Value = cbProductType.Text Else .Fields("ProductType").Value = "UNKNOWN"
                If cbLineType.Text <> String.Empty Then .Fields("LineType").Value = cbLineType.Text Else .Fields("LineType").Value = "UNKNOWN"
                If cbRouteType.Text <> String.Empty Then .Fields("RouteType").Value = cbRouteType.Text Else .Fields("RouteType").Value = "UNKNOWN"
                If chkInterstate.Checked Then
                    ' Interstate is written as 1 or 0 for SQL Server connections and as a Boolean
                    ' for every other connection type.
                    If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                        .Fields("Interstate").Value = 1
                    Else
                        .Fields("Interstate").Value = True
                    End If
                Else
                    If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                        .Fields("Interstate").Value = 0
                    Else
                        .Fields("Interstate").Value = False
                    End If
                End If
                ' A parent alignment is linked only when the line type is Reroute and an alignment
                ' is chosen in CboAlignments.
                If cbLineType.Text = "Reroute" And IsDBNull(CboAlignments.EditValue) = False Then
                    .Fields("Parent_AID").Value = CboAlignments.EditValue
                End If

                If useSlope = True Then
                    .Fields("UseSlope").Value = True
                Else
                    .Fields("UseSlope").Value = False
                End If
                .Update()
                ' The new AID is read back from the record just saved. WriteAlignmenttoPoint uses
                ' it to find the row again.
                NewAlignID = Alignento.Fields("AID").Value
                alignID = NewAlignID
            Catch ex As System.Exception
                ' The pending edit is cancelled only when the recordset is on a record and still
                ' editing, and then the recordset and shared connection are closed.
                If Not (Alignento.BOF Or Alignento.EOF) AndAlso Alignento.EditMode <> ADODB.EditModeEnum.adEditNone Then Alignento.CancelUpdate()
                Alignento.Close()
                If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
                MsgBox("Unable to Add new Alignment", MsgBoxStyle.Critical, "Error")
                Return False
            End Try
        End With
        ' The connection is closed between stages; WriteAlignmenttoPoint reopens it.
        Alignento.Close()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()

        Try
            ' Exceptions thrown by the point writers get the same failure message as a failed
            ' insert.
            If WriteAlignmenttoPoint(Align) = False Then Return False
        Catch ex As System.Exception
            MsgBox("Unable to Add new Alignment", MsgBoxStyle.Critical, "Error")
            Return False
        End Try
        Return True
    End Function

    Private Function WriteAlignmenttoPoint(ByVal ObjAlign As Object) As Boolean
        Dim PointAlign As New ADODB.Recordset
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        ' The comparison ignores case. The writer chosen here must run before the row update
        ' below, which reads iPntID, endHorSta and endSlopeSta.
        If StrComp(ObjAlign.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Then
            Write2dAlignment(ObjAlign)
        ElseIf StrComp(ObjAlign.EntityName, "AcDbPolyline", CompareMethod.Text) = 0 Then
            WritePolyLine(ObjAlign)
        ElseIf StrComp(ObjAlign.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Then
            Write3dAlignment(ObjAlign)
        Else
            'I don't support reading real time sql objects
            Return False
        End If
        Try
            ' This reopens only the row just created, found by NewAlignID, and MoveLast positions
            ' the recordset on it for the update.
            PointAlign.Open("select * from [alignment] where aid = " & NewAlignID, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            PointAlign.MoveLast()
        Catch ex As System.Exception
            If PointAlign.State <> ADODB.ObjectStateEnum.adStateClosed Then PointAlign.Close()
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        With PointAlign
            .Fields("PID").Value = iPntID
            ' Lengths are measured from the starting station. For example, BegStaHor 1000 and
            ' endHorSta 3500 give a length of 2500.
            .Fields("length").Value = endHorSta - BegStaHor
            .Fields("slopelength").Value = endSlopeSta - BegStaHor
            .Update()
        End With

        If CblessthanDegree.Checked = True Then ' then update sta display
            ' For this alignment, points with a deflection strictly between -1 and 1 get
            ' StaDisplay 0, except the begin and end stations. A DefAngle of 0.5 is hidden, while
            ' 1.0 keeps its display.
            globalDbs.Execute("UPDATE Point SET Point.StaDisplay = 0 WHERE (((Point.DefAngle) < 1 And (Point.DefAngle) > -1) AND ((Point.AID) = " & NewAlignID & ") AND ((Point.[Desc]) <> 'BEGIN STA.') AND ((Point.[Desc]) <> 'END STA.'));")
        End If
        PointAlign.Close()


        '=================================
        'Insert the Alignment into the Trigger Event
        'Note:  Handled by the New Command
        '_________________________________
        InsertAligmentIntoTriggerEvent(False)

        ' The alignment is now added to the trigger event, and the shared connection is closed so
        ' the next operation starts from a closed state.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        Return True
    End Function
End Class
