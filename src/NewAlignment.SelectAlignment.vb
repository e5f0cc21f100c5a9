' Collects the settings for a new centerline, has the user pick a polyline in the drawing, and
' records it as a new row in the Alignment table. On load the form fills default name and
' description fields, the station label and the material lookup. The select button hides the form
' and calls SelectAlignment, which checks the picked entity, inserts the Alignment row and keeps
' the new AID in NewAlignID. WriteAlignmenttoPoint then passes the entity to the writer for its
' type and goes back to that same row to store the lengths, so it needs NewAlignID set first.
' globalDbs is opened when found closed and is closed again after each stage.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Data.OleDb
Imports ADODB
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls

Imports Autodesk.AutoCAD.ApplicationServices
Imports TORRAVIO_Database_updates

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = DwgDB


        FileNamedSaved()
        TORRAVIO_Form_support.SetFormTransparentcy(Me)
        Me.Text = "New Centerline:" & Project
        ' The leading "*" is only on the name; the description gets the same project-plus-yyyyMMdd
        ' text without it.
        tbName.Text = "*" & Project & Format(Now, "yyyyMMdd")
        tbDesc.Text = Project & Format(Now, "yyyyMMdd")
        GetMaterials()
        GetUnits()

    End Sub


    ''' <summary>
    ''' Sets the station label from ProjUnits: 0 gives miles, 1 or 4 gives kilometers, and any other
    ''' value leaves the label text unchanged.
    ''' </summary>
    Private Sub GetUnits()
        If (ProjUnits = 0) Then
            lblmeasure.Text = "Mile Post"
        ElseIf ProjUnits = 1 Then
            lblmeasure.Text = "Kilometer Post"
        ElseIf ProjUnits = 4 Then
            lblmeasure.Text = "Kilometer Post"
        End If

    End Sub

    Public Sub GetMaterials()
        Dim DefaultTypeMatDescCat As String, DefaultMatKey As Integer, cnnMatDesc As Connection, rstMatDesc As Recordset
        Dim strMatDesc As String, CatSQL As String
        Dim cmdMatDesc As ADODB.Command

        ' The stored defaults fall back to category "PIPE" and material key 0 when no setting
        ' exists.
        DefaultTypeMatDescCat = US.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultCategory", "PIPE", "ALIGNDB", "ALIGNDB")
        DefaultMatKey = US.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultMatKey", 0, "ALIGNDB", "ALIGNDB")

        cnnMatDesc = New Connection
        rstMatDesc = New Recordset

        Try
            cnnMatDesc.Open(DwgDB)

            ' An empty category stops the load before any query runs; the Finally block still
            ' closes the connection on this Exit Sub.
            If DefaultTypeMatDescCat <> "" Then
                ' This closing parenthesis ends the "AND( (" group opened in the WHERE clause, and
                ' "?" is bound to the category by the parameter appended below.
                CatSQL = " AND MatDesc.MatCategory = ?)"
            Else
                MsgBox("Please set default category first!", MsgBoxStyle.Information, "New Centerline")
                Exit Sub
            End If
            ' Rows qualify if they belong to the current project, to project 0 or to no project,
            ' and their category has MATEvent 0 or 2; they are sorted by description.
            strMatDesc = "SELECT matkey, matdesc, MatDesc.MatNum, MatDesc.MatType, MatDesc.MatCategory" &
          " FROM MatDesc " &
          "INNER JOIN MatCategory ON MatDesc.MatCategory = MatCategory.MatCategory " &
          "WHERE ((MatDesc.ProjID=" & ProjectID & ")  OR (MatDesc.ProjID=0) OR (MatDesc.ProjID Is Null))  " &
            " AND( (MatCategory.MATEvent=0 or MatCategory.MATEvent=2) " &
          CatSQL & " Order by Matdesc.matdesc"

            cmdMatDesc = New ADODB.Command
            cmdMatDesc.ActiveConnection = cnnMatDesc
            cmdMatDesc.CommandText = strMatDesc
            cmdMatDesc.Parameters.Append(cmdMatDesc.CreateParameter("MatCategory", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, DefaultTypeMatDescCat))
            rstMatDesc.Open(cmdMatDesc, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


            Try
                Ds = New DataSet
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' Copies the open recordset into a "matdesc" table in Ds, which the BindingSource
            ' below then exposes to the lookup.
            myDa.Fill(Ds, rstMatDesc, "matdesc")

            BS = New BindingSource(Ds, "matdesc")
            LUMatdesc.Properties.DataSource = BS

            LUMatdesc.Properties.AutoSearchColumnIndex = 0
            LUMatdesc.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            LUMatdesc.Properties.BestFitRowCount = 5
            LUMatdesc.Properties.DisplayMember = "matdesc"
            LUMatdesc.Properties.DropDownRows = 15
            LUMatdesc.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoFilter
            LUMatdesc.Properties.ValueMember = "matkey"
            LUMatdesc.Properties.ForceInitialize()
            ' PopulateColumns builds the columns in SELECT order: 0 matkey, 1 matdesc, 2 MatNum, 3
            ' MatType, 4 MatCategory, which is why the indexes below are used for captions and for
            ' hiding the key and type.
            LUMatdesc.Properties.PopulateColumns()
            LUMatdesc.Properties.Columns.Item(1).Caption = "Material Description"
            LUMatdesc.Properties.Columns.Item(2).Caption = "Bubble #"
            LUMatdesc.Properties.Columns.Item(4).Caption = "Category"
            LUMatdesc.Properties.Columns(0).Visible = False
            LUMatdesc.Properties.Columns(3).Visible = False
            ' Preselects the row whose matkey equals the stored default; with the fallback of 0
            ' this works only if some row has key 0.
            LUMatdesc.EditValue = DefaultMatKey
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Finally
            ' Runs on success, on the caught exception and on the early exit, so the connection is
            ' closed on every one of those paths.
            If cnnMatDesc.State = ObjectStateEnum.adStateOpen Then cnnMatDesc.Close()
        End Try

    End Sub

    Private Sub CmdSelect_Click(sender As Object, e As EventArgs) Handles CmdSelect.Click
        Dim AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument

        ' Model space is made active so the pick that follows works on model space entities.
        AcadDoc = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), Autodesk.AutoCAD.Interop.AcadDocument)
        AcadDoc.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acModelSpace
        Me.Hide()
        ' The slope option sets both useSlope and GroupStaType (1 for slope, 0 for horizontal)
        ' before the pick.
        If obSlope.Checked = True Then
            useSlope = True
            GroupStaType = 1
        Else
            useSlope = False
            GroupStaType = 0
        End If

        ' On failure the form is shown again so the user can retry; on success it is closed.
        If SelectAlignment() = False Then
            Me.Show()
        Else
            Me.Close()
        End If

    End Sub

    Private Function SelectAlignment() As Boolean
        Dim ObjAlign As Object, PickPoint As Object
        Dim REFNUM As Long

        Dim rstAlignment As New Recordset, strSQLAlignment As String
        Dim strDate As String, AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument


        Dim PID As Long

        Me.Hide()
        Err.Clear()

        AcadDoc = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), Autodesk.AutoCAD.Interop.AcadDocument)
        AcadDoc.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acModelSpace
        Try
            ' GetEntity throws a COMException when the user cancels or picks empty space, which is
            ' treated as "nothing selected".
            AcadDoc.Utility.GetEntity(ObjAlign, PickPoint, "Select Centerline:")

        Catch ex As System.Runtime.InteropServices.COMException
            MsgBox("Error: Nothing Selected!", MsgBoxStyle.Critical)
            Return False
        End Try
        AcadDoc.Utility.Prompt("")
        ' Only old-style 2D polylines, 3D polylines and lightweight polylines are accepted; a 2D
        ' polyline of Type 3 is rejected with the splined-entity message.
        If ObjAlign.EntityName = "AcDb2dPolyline" Then
            If ObjAlign.Type = 3 Then
                MsgBox("Error: Splined Entity Selected!", MsgBoxStyle.Critical)
                Return False
            End If
        ElseIf ObjAlign.EntityName = "AcDb3dPolyline" Then
            '3d poly line is good to use
        ElseIf ObjAlign.EntityName = "AcDbPolyline" Then
            'lightweight poly line is good to use
        Else
            MsgBox("Error: Wrong Entity Type Selected!", MsgBoxStyle.Critical)
            Return False
        End If

        BegStaHor = Tbbstation1.Text
        BegStaSlope = Tbbsstation1.Text
        strDate = FormatDateTime(Now, DateFormat.ShortDate)

        ' A returned 0 means the drawing has no reference ID yet, so one is created from the
        ' drawing name and path.
        REFNUM = glbU.GetREFID(AcadDoc.Name, AcadDoc.Path) 'get refid
        ' State 0 is a closed connection.
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

        If REFNUM = 0 Then
            REFNUM = glbU.CreateRefID(globalDbs, AcadDoc.Name, AcadDoc.Path)
        End If
        'write alignment to Entity table
        ENTID = glbU.GetEntity(globalDbs, ObjAlign, 0, 0, REFNUM, strDate)
        'insert alignment information
        strSQLAlignment = "SELECT   * FROM [Alignment] where projid = 0 "
        ' The projid = 0 filter only opens an updatable keyset cursor on the table for the AddNew
        ' below.
        rstAlignment.Open(strSQLAlignment, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' Day of month without a leading zero, then hours, minutes and seconds, read as a number:
        ' day 5 at 14:03:09 gives 5140309. WriteAlignmenttoPoint later replaces this value with
        ' iPntID.
        PID = Format(Now(), "dHHmmss")

        With rstAlignment
            Try
                .AddNew()
                .Fields("Name").Value = Me.tbName.Text
                .Fields("Description").Value = Me.tbDesc.Text
                .Fields("createdby").Value = Environment.UserName
                .Fields("date_created").Value = strDate
                .Fields("Beg_Station").Value = BegStaHor
                .Fields("Beg_SlopeStation").Value = BegStaSlope
                .Fields("Direction").Value = True
                .Fields("ProjID").Value = ProjectID
                .Fields("Beg_MP").Value = CDbl(Me.TbBegMp.Text)
                .Fields("matkey").Value = Me.LUMatdesc.EditValue
                .Fields("MastDWG").Value = AcadDoc.FullName
                .Fields("Handle").Value = ObjAlign.Handle
                .Fields("EType").Value = ObjAlign.EntityName
                .Fields("PID").Value = PID

                ' Each empty combo is stored as a fixed placeholder instead of an empty string.
                If cbDesignator.Text <> String.Empty Then
                    .Fields("Designator").Value = cbDesignator.Text
                Else
                    .Fields("Designator").Value = "DWGNAME:HANDLE"
                End If

                If cbProductType.Text <> String.Empty Then
                    .Fields("ProductType").Value = cbProductType.Text
                Else
                    .Fields("ProductType").Value = "UNKNOWN"
                End If

                If cbLineType.Text <> String.Empty Then
                    .Fields("LineType").Value = cbLineType.Text
                Else
                    .Fields("LineType").Value = "UNKNOWN"
                End If

                If cbRouteType.Text <> String.Empty Then
                    .Fields("RouteType").Value = cbRouteType.Text
                Else
                    .Fields("RouteType").Value = "UNKNOWN"
                End If

                If chkInterstate.Checked Then
                    ' SQL Server stores the flag as 1 or 0, while the other connection types take
                    ' a Boolean.
                    If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
                        .Fields("Interstate").Value = 1
                    Else
                        .Fields("Interstate").Value = True
                    End If
                Else
                    If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
                        .Fields("Interstate").Value = 0
                    Else
                        .Fields("Interstate").Value = False
                    End If
                End If

                ' A parent alignment is stored only for reroutes with a parent picked; both
                ' conditions are evaluated because And does not short-circuit.
                If cbLineType.Text = "Reroute" And IsDBNull(CboAlignments.EditValue) = False Then
                    .Fields("Parent_AID").Value = CboAlignments.EditValue
                End If
                If useSlope = True Then
                    .Fields("UseSlope").Value = True
                Else
                    .Fields("UseSlope").Value = False
                End If

                .Update()
                ' The AID of the row just added is read back and kept in NewAlignID and alignID,
                ' which WriteAlignmenttoPoint uses to find the row again.
                NewAlignID = rstAlignment.Fields("AID").Value
                alignID = NewAlignID
            Catch ex As System.Exception
                ' Any pending add is cancelled before the recordset is closed, so no half-filled
                ' row is left in edit mode.
                If .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate()
                rstAlignment.Close()
                MsgBox("Unable to Add new Centerline", MsgBoxStyle.Critical, "Error")
                Return False
            End Try
        End With
        rstAlignment.Close()
        ' The connection is closed here; WriteAlignmenttoPoint reopens it when it finds it closed.
        If globalDbs.State = 1 Then globalDbs.Close()
        Try
            ' The Alignment row has already been stored when this runs, so a False here only
            ' brings the form back.
            If WriteAlignmenttoPoint(ObjAlign) = False Then

                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Unable to Add new Alignment", MsgBoxStyle.Critical, "Error")
            Return False
        End Try
        Return True
    End Function


    Private Function WriteAlignmenttoPoint(ObjAlign As Object) As Boolean
        Dim rstsampleline As New Recordset

        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

        ' The entity name is compared ignoring case and decides which writer handles the polyline;
        ' any other type returns False before the Alignment row is updated.
        If StrComp(ObjAlign.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Then
            Write2dAlignment(ObjAlign)
        ElseIf StrComp(ObjAlign.EntityName, "AcDbPolyline", CompareMethod.Text) = 0 Then
            WritePolyLine(ObjAlign)
        ElseIf StrComp(ObjAlign.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Then
            Write3dAlignment(ObjAlign)
        Else
            Return False
        End If

        Try
            ' Reopens the row just inserted, using its AID, so the values found by the writer can
            ' be stored on it.
            rstsampleline.Open("select * from [alignment] where aid = " & NewAlignID, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            rstsampleline.MoveLast()
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show(exp.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        rstsampleline.Fields("PID").Value = iPntID
        ' For example, a start station of 0 and an endHorSta of 1250.5 give a stored length of
        ' 1250.5.
        rstsampleline.Fields("length").Value = endHorSta - Me.BegStaHor
        ' Only the 3D writer runs the slope stations on from the slope starting station.
        rstsampleline.Fields("slopelength").Value = endSlopeSta - If(StrComp(ObjAlign.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0, Me.BegStaSlope, Me.BegStaHor)
        rstsampleline.Update()
        ' When checked, points on this alignment whose deflection angle is strictly between -1 and
        ' 1 have station display turned off, except the BEGIN STA. and END STA. points.
        If CblessthanDegree.Checked = True Then globalDbs.Execute("UPDATE Point SET Point.StaDisplay = 0 WHERE (((Point.DefAngle) < 1 And (Point.DefAngle) > -1) AND ((Point.AID) = " & NewAlignID & ") AND ((Point.[Desc]) <> 'BEGIN STA.') AND ((Point.[Desc]) <> 'END STA.'));", , -1)
        rstsampleline.Close()
        InsertAligmentIntoTriggerEvent(False)
        If globalDbs.State = 1 Then globalDbs.Close()
        Return True
    End Function

End Class
