' Scans model space for block references whose names appear in the UserPoint table and imports
' each match as a point on the current alignment. Each matching block becomes a row in [point]
' holding coordinates, optional lat/long, elevation, description and station values, plus a row in
' [defpoints] holding its point number, layer, scale and rotation, linked to the first by the new
' PID. The new PID is then written back into the block's XData under an application name built
' from the alignment ID. Station and offset values come from calcdis and calcsta through shared
' globals, and a status form reports progress and lets the user abort.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils


    ''' <summary>
    ''' When Replace is True, DeletePts clears the existing type-PID points of the current alignment
    ''' before scanning, so imported blocks are not doubled up.
    ''' </summary>
    Function ScanUserPoints(Optional ByVal Replace As Boolean = False) As Integer
        Dim frmSTS As New frmStatus
        Dim AcadEnt
        Dim L, PID, elev, adnum, ad As Integer
        Dim pt As Integer
        Dim X, Y, r, rsp2, addesc, adelev, ocode
        Dim minx
        Dim z2 As Double
        Dim Scale As Object
        Dim rot As Double
        Dim REFID As Integer
        Dim sql As String
        Dim plName As String
        Dim adminrs As New ADODB.Recordset
        Dim adminrsp As New ADODB.Recordset
        Dim [cdate] As String
        Dim desc
        Dim elev2, AttNum As Integer
        Dim c As Integer
        Dim pnt As New Bsd_Point
        Dim SS As AcadSelectionSet
        Dim i As Integer
        Dim xType, xData
        Dim atts(0 To 2) As Short
        Dim attVals(0 To 2)


        ' pt counts imported rows and PID is the point type written into every new [point] row.
        pt = 0
        PID = 1
        ocode = "0"
        frmSTS.Show()
        frmSTS.txtStatus.Text = "0 User Points Imported!"

        ' Binds the active editor document as a COM document, which the selection set, model-space
        ' loop and XData calls below use.
        Skyline_Globals.ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        ' State 0 is ADO's closed state, so the shared connection is opened only when needed.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        If Replace = True Then
            r = DeletePts(Skyline_Globals.alignID, PID)
        ElseIf r = MsgBoxResult.Cancel Then
            Exit Function
        End If
        readIgnoreLayers()



        ' These "top 1" queries fetch at most one row; the recordsets are used only for AddNew, so
        ' little data is loaded.
        rsp2 = "select top 1 * from [point]"
        sql = "select top 1 * from [defpoints]"

        Dim usps As String = "Select * from [UserPoint]"
        Dim prs As New ADODB.Recordset
        prs.Open(usps, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' With no UserPoint rows nothing can match, so the function closes its resources and
        ' returns before touching the drawing.
        If prs.RecordCount = 0 Then
            MsgBox("There is no User Point defined in UserPoint table.", MsgBoxStyle.Information, "Scan User Points")
            prs.Close()
            frmSTS.Close()
            Exit Function
        End If

        adminrsp.Open((rsp2), globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        adminrs.Open((sql), globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ' The timestamp string is passed to GetEntity for each block reference.
        [cdate] = Format(Now, "MM/dd/yyyy HH:mm")

        ' A drawing with no reference row yet gets one created, so REFID is set before GetEntity
        ' is called.
        REFID = GetREFID(Skyline_Globals.Name, Skyline_Globals.Path)
        If REFID = 0 Then
            REFID = CreateRefID(globalDbs, ThisDrawing.Name, ThisDrawing.Path)
        End If

        Dim FilterType(0 To 0) As Short
        Dim FilterData(0 To 0) As Object

        ' DXF group code 100 is the subclass marker, so this filter selects only block references.
        FilterType(0) = 100
        FilterData(0) = "AcDbBlockReference"
        ' Add throws when a set named "ss" already exists, and the handler then reuses and clears
        ' that set.
        Try
            SS = Skyline_Globals.ThisDrawing.SelectionSets.Add("ss")
        Catch

            SS = Skyline_Globals.ThisDrawing.SelectionSets.Item("ss")
            SS.Clear()
        End Try

        frmSTS.Action.Text = "Creating Selection Set"
        ' The loop below walks ModelSpace directly, so SS.Count serves only as the progress total.
        SS.Select(Autodesk.AutoCAD.Interop.Common.AcSelect.acSelectionSetAll, , , FilterType, FilterData)
        ' The four lists run in parallel, one entry per UserPoint row, and share the index A.
        Dim nameInp As New List(Of String)
        Dim descInp As New List(Of String)
        Dim elevInp As New List(Of String)
        Dim pointInp As New List(Of String)
        If prs.RecordCount > 0 Then
            prs.MoveFirst()
            Do While Not prs.EOF
                nameInp.Add(prs.Fields("NAME").Value)
                descInp.Add(prs.Fields("DESCTAG").Value)
                elevInp.Add(prs.Fields("ELEVTAG").Value)
                pointInp.Add(prs.Fields("POINTTAG").Value)

                prs.MoveNext()
            Loop
        End If
        prs.Close()
        For Each AcadEnt In Skyline_Globals.ThisDrawing.ModelSpace
            ' DoEvents keeps the form responsive, so closing it or setting glbExit to 1 takes
            ' effect and jumps to the abort path.
            System.Windows.Forms.Application.DoEvents()
            If Skyline_Globals.glbExit = 1 Or frmSTS.Visible = False Then
                GoTo Label1
            End If
            frmSTS.IncreaseProgress(1, SS.Count)
            frmSTS.Action.Text = "Scanning User Points"

            With AcadEnt
                adnum = 0
                If StrComp(.EntityName, "AcDbBlockReference", CompareMethod.Text) = 0 And nameInp.Count > 0 Then

                    frmSTS.Action.Text = "Retrieving EntID"
                    ' GetEntity runs for every block reference, even one matching no user point
                    ' name, and L becomes the Event_ID of each row written for it.
                    L = GetEntity(globalDbs, AcadEnt, 0, False, REFID, [cdate])
                    frmSTS.Action.Text = .Name
                    For A As Integer = 0 To nameInp.Count - 1
                        ' UCase folds the block name, so a table NAME must be upper case to match.
                        ' If two UserPoint rows share a name, the block is imported once per
                        ' matching row.
                        Dim UserBlk As Object = UCase(AcadEnt.Name)

                        If UserBlk = nameInp(A) Then

                            AcadEnt.GetXData("AD_SHT032404" & Skyline_Globals.alignID, xType, xData)
                            minx = .insertionPoint
                            X = minx(0)
                            Y = minx(1)
                            z2 = minx(2)
                            plName = .layer
                            AttNum = 0
                            ' The layer is compared without regard to case against the first row
                            ' of AllIGLay. A hit sets AttNum to 1, which later writes stadisplay
                            ' as 0.
                            For i = 0 To UBound(AllIGLay, 2)
                                If StrComp(plName, AllIGLay(0, i), CompareMethod.Text) = 0 Then
                                    AttNum = 1
                                    If AttNum = 1 Then Exit For
                                End If
                            Next
                            rot = .rotation
                            Scale = .XScaleFactor
                            ' A failure in either station calculation is counted in c and logged,
                            ' but the block is still written. The station fields below read
                            ' ptStation, ptSlopeSta and ptOffset, not r.
                            r = calcdis(X, Y)
                            If r < 0 Then
                                c = c + 1
                                elev2 = Write_Error_Log("Unable to Calculate Station", X, Y)
                            End If

                            r = calcsta(X, Y, z2, r)
                            If r = 0 Then
                                c = c + 1
                                elev2 = Write_Error_Log("Unable to Calculate Station", X, Y)
                            End If
                            desc = AcadEnt.GetAttributes
                            ocode = "0"
                            addesc = ""
                            adelev = ""
                            ' Tags are matched exactly, and a later attribute with the same tag
                            ' overwrites an earlier value. An elevation tag of "<>" means use the
                            ' insertion Z, so z2 = 12.5 gives adelev "12.5".
                            For elev = LBound(desc) To UBound(desc)
                                If desc(elev).tagstring = pointInp(A) Then
                                    ocode = desc(elev).TextString
                                End If
                                If desc(elev).tagstring = descInp(A) Then
                                    addesc = desc(elev).TextString
                                End If
                                If desc(elev).tagstring = elevInp(A) OrElse elevInp(A) = "<>" Then
                                    If desc(elev).tagstring = elevInp(A) Then
                                        adelev = desc(elev).TextString
                                    End If
                                    If elevInp(A) = "<>" Then
                                        adelev = z2.ToString
                                    End If
                                End If
                            Next elev
                            frmSTS.Action.Text = "Writing X,Y"

                            With adminrsp
                                .AddNew()
                                .Fields("x").Value = X
                                .Fields("Y").Value = Y
                                ' Lat/long are filled only when a projection is set up.
                                If ProjectionParam <> "" Then
                                    frmSTS.Action.Text = "Calulating Lat Long"
                                    pnt = calc_LL(X, Y)
                                    .Fields("lat").Value = pnt.latitude
                                    .Fields("long").Value = pnt.Longitude
                                End If
                                ' A blank or "." elevation leaves z unset. A non-numeric one is
                                ' logged as "No Z" and stored as 0.
                                If adelev <> "" And adelev <> "." Then
                                    If IsNumeric(adelev) Then
                                        .Fields("z").Value = CDbl(adelev)
                                    Else
                                        c = c + 1
                                        elev2 = Write_Error_Log("No Z", X, Y)
                                        .Fields("z").Value = 0.0#
                                    End If
                                End If


                                ' The description fills both desc and code. Without one, the row
                                ' is still saved and the error is counted.
                                If addesc <> "" Then
                                    .Fields("desc").Value = addesc
                                    .Fields("code").Value = addesc
                                Else
                                    c = c + 1
                                    elev2 = Write_Error_Log("No Description", X, Y)
                                End If

                                .Fields("type").Value = PID
                                .Fields("Event_ID").Value = L
                                .Fields("aid").Value = Skyline_Globals.alignID
                                ' Stations are scaled by UnitSF, so ptStation 150 with UnitSF 2
                                ' stores 300. EqStation uses the slope station only for a
                                ' 3D-polyline alignment with useSlope set, and otherwise the plan
                                ' station.
                                .Fields("station").Value = ptStation * UnitSF
                                If AlignEType <> "AcDb3dPolyline" Then
                                    .Fields("EqStation").Value = ptStation * UnitSF
                                Else
                                    If useSlope = 0 Then
                                        .Fields("EqStation").Value = ptStation * UnitSF
                                    Else
                                        .Fields("EqStation").Value = ptSlopeSta * UnitSF
                                    End If
                                End If
                                .Fields("slopestation").Value = ptSlopeSta * UnitSF
                                If AttNum = 0 Then
                                    .Fields("stadisplay").Value = 1
                                Else
                                    .Fields("stadisplay").Value = 0
                                End If
                                .Fields("offset").Value = ptOffset
                                .Update()
                                frmSTS.Action.Text = "Writing Record"
                            End With


                            ' PID is not set above, so its value is read back from the row reached
                            ' by MoveLast after Update.
                            adminrsp.MoveLast()
                            ad = adminrsp.Fields("PID").Value
                            ' XData starts with a 1001 application-name entry, followed by two
                            ' 1000 string entries holding the alignment ID and the new PID. This
                            ' links the block to its point row.
                            atts(0) = 1001
                            attVals(0) = "AD_SHT032404" & Skyline_Globals.alignID
                            atts(1) = 1000
                            attVals(1) = Skyline_Globals.alignID
                            atts(2) = 1000
                            attVals(2) = ad
                            AcadEnt.SetXData(atts, attVals)
                            ' The [defpoints] row shares the pid of the [point] row. A point
                            ' number that is empty or "0" is logged and stored as "0".
                            With adminrs
                                .AddNew()
                                If ocode <> "" And ocode <> "0" Then
                                    .Fields("pnt").Value = ocode
                                Else
                                    c = c + 1

                                    elev2 = Write_Error_Log("No Point Number", X, Y)
                                    .Fields("pnt").Value = "0"
                                End If
                                .Fields("layer").Value = plName
                                .Fields("scale").Value = Scale
                                .Fields("rotation").Value = rot
                                .Fields("pid").Value = ad
                                .Update()
                                frmSTS.Action.Text = "Record saved"
                            End With
                            pt = pt + 1
                        End If
                    Next A
                End If

                ' PBC.Text carries the progress count shown against the selection total.
                frmSTS.Action.Text = "Scanning User Points " & frmSTS.PBC.Text & " Of " & SS.Count
                frmSTS.txtStatus.Text = pt & " User Points Imported!"
            End With
        Next AcadEnt
        ' On normal completion the recordsets are closed, the summary reports pt and the error
        ' count c, and the "ss" selection set is deleted.
        adminrsp.Close()
        adminrs.Close()
        adminrs = Nothing
        adminrsp = Nothing
        frmSTS.Hide()
        MsgBox("Scan successful! " & vbLf & pt & " user points imported!" & vbLf & "With " & c & " errors." & vbLf & "See Error Log for More Details!", MsgBoxStyle.Information, "Scan user points")
        frmSTS.Close()
        Skyline_Globals.ThisDrawing.SelectionSets.Item("ss").Delete()
        Exit Function
' The abort path closes the recordsets and form. Rows already saved by Update remain in the
' tables.
Label1:
        adminrsp.Close()
        adminrs.Close()
        frmSTS.Hide()
        adminrs = Nothing
        adminrsp = Nothing
        MsgBox("Scan error! " & pt & " User Points imported!", MsgBoxStyle.Critical, "Scan user points")
        frmSTS.Close()
    End Function

End Class
