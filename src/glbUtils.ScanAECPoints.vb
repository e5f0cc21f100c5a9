' Imports Civil 3D point entities from the active drawing into the alignment database.
' ScanAECPoints gathers point entities into a selection set and runs calcdis and calcsta on each
' one. It appends a [point] row with coordinates and station values, and a [defpoints] row linked
' to it by PID. It then writes that PID back onto the entity as xdata. The connection globalDbs,
' the recordset globalRst, the alignment settings and the cancel flag glbExit come from outside
' the method. Each exit after the selection set is made deletes it and closes both recordsets and
' the status form.
Imports System.Data.OleDb
Imports ADODB
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Ribbon
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class glbUtils

#Region "Scan Autocad Civil 3D AEC Points"
    ''' <summary>
    ''' Returns Nothing on every path. When ReplaceScan is True, the alignment's existing points of
    ''' type 1 are deleted through DeletePts before scanning, and the error and cancel message boxes
    ''' are suppressed, although the final result message still appears.
    ''' </summary>
    Public Function ScanAECPoints(Optional ByRef ReplaceScan As Boolean = False)
       
        
        Dim StatForm As New frmStatus
        Dim innt_Ret As Integer
        Dim Status As Integer
        Dim pointCount As Integer
        ' Counts zombie (proxy) entities met in the loop; it is reported only when no point was
        ' imported.
        Dim invalidPointCount As Integer
        Dim ipn As Integer
        Dim i As Integer
        Dim prjt As String
        Dim defPointSQL As String
        Dim entAEC As Object
        Dim tpnt As String
        Dim descLayer As String
        Dim pntLayer As String
        Dim aecDesc As String
        Dim objXDatatype As Object
        Dim objXDataValue As Object
        Dim aecNorth As Double
        Dim aecEast As Double
        Dim aecEle As Double
        Dim rotate As Double
        Dim scalefc As Double
        Dim aecType As Integer
        Dim pointRst As New Recordset
        Dim aid As Integer
        'Local Points
        Dim ConnLclPoint As New Connection
        Dim RstLclPoint As New Recordset
        Dim lat As Double
        Dim lon As Double
        ' Holds the PID of the [point] row just added, which is reused for the defpoints link and
        ' the entity xdata.
        Dim defPointCld1 As Integer
        Dim TORRAVIOPt As New Torravio_Point
        ' Counts points whose layer matched an ignore entry; such points are still written but are
        ' left out of pointCount.
        Dim invalidLayerCnt As Integer

        Dim ErrorLog As Integer
        Dim Type(2) As Short
        Dim dataValue(2) As Object
        aid = 0
        pointCount = 0
        invalidPointCount = 0
        prjt = "select top 1 * from [point]"
        defPointSQL = "select top 1 * from [defpoints]"
        aecType = 1
        If ReplaceScan = True Then
            ' aecType is both the type passed to DeletePts and the type written to every new row,
            ' so deletion and insertion use the same alignment and type keys.
            innt_Ret = DeletePts(alignID, aecType)
            Status = innt_Ret
        Else
            If Status = 2 Then Exit Function
        End If
        StatForm.Show()
        StatForm.txtStatus.Text = "0 AEC Points Imported!"
        ' Runs before the loop, which compares each point's layer against AllIGLay.
        readIgnoreLayers()
        
        prjt = "select top 1 * from [point]"
        defPointSQL = "select top 1 * from [defpoints]"
        ' A State of 0 is adStateClosed, so DwgDB is opened only when the shared connection is not
        ' already open.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB, "", "", -1)
        End If
        ' Top 1 keeps the fetched set small; the keyset cursor with optimistic locking lets
        ' AddNew/Update append rows and MoveLast reach the appended row.
        globalRst.Open(prjt, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        pointRst.Open(defPointSQL, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        '*****************************************************************************************************
        ' Use Selection set to speed up Scan
        ' - Job in C4 v7.2 Take 56 Seconds to scan, with selectionset 8 Seconds
        ' 27884 AECC DB Point (new name for GeneralSegmentedEntities,GEOPOINT)
        ' 27884 AECCDBCOGOPOINT Points
        Type(0) = DxfCode.Subclass
        ' Each filter entry pairs DXF group 100 (the subclass marker) with one subclass name, so
        ' only Civil 3D point subclasses are requested.
        dataValue(0) = "AECCDBPOINT"

        'RPRO-23 - compatible with earlier versions
        Type(1) = DxfCode.Subclass
        dataValue(1) = "AECCDBCOGOPOINT"

        Type(2) = DxfCode.Subclass
        dataValue(2) = "AECC_POINT"

        '********************
        ' Optional: Delete any old selection sets
        ' Note: it is faster to call ALL selected entities (by pressing 5 key) than layer Iginore 
        ' In fact this selectionset includes everything on the drawings. 
        On Error Resume Next
        '******************* Store Point Label in a table in SQL
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        ' Add raises an error when a set named "ss" already exists; Resume Next lets the code fall
        ' back to that set and clear it instead of failing.
        Dim ss1 As AcadSelectionSet = ThisDrawing.SelectionSets.Add("ss")
        If Err.Number <> 0 Then
            ss1 = ThisDrawing.SelectionSets.Item("ss")
            ss1.Clear()
        End If
        ' From here, any runtime error jumps to L0, which cancels pending edits and closes
        ' everything.
        On Error GoTo L0

        ' If the filtered selection returns nothing, every entity in the drawing is selected, and
        ' the EntityName tests below skip anything that is not a point.
        ss1.Select(Interop.Common.AcSelect.acSelectionSetAll, , , Type, dataValue)
        If ss1.Count < 1 Then
            ss1.Select(Interop.Common.AcSelect.acSelectionSetAll)
        End If

        For Each entAEC In ss1
            ' DoEvents lets the status form handle clicks, so closing it or setting glbExit can
            ' stop the scan between entities.
            System.Windows.Forms.Application.DoEvents()
            ' glbExit = 1 is a user cancel: it reports "Scan Canceled" and resets the flag. A
            ' closed form with glbExit = 0 is reported as an error. Rows already written stay in
            ' the database.
            If glbExit = 1 Or StatForm.Visible = False Then
                ThisDrawing.SelectionSets.Item("ss").Delete()
                globalRst.Close()
                pointRst.Close()
                If glbExit = 0 Then
                    If ReplaceScan = False Then
                        MsgBox("Scan error! " & pointCount & " points imported! & " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Alignment Database")
                    End If
                Else
                    If ReplaceScan = False Then
                        MsgBox("Scan Canceled! " & pointCount & " points imported! & " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Alignment Database")
                    End If
                    glbExit = 0
                End If
                StatForm.Close()
                Exit Function
            End If

            ' Advances the progress bar by one step out of the selection set's total count.
            StatForm.IncreaseProgress(1, ss1.Count)
            With entAEC
                If StrComp(.EntityName, "ACDBZOMBIEENTITY", 1) = 0 Then
                    invalidPointCount = invalidPointCount + 1
                Else
                    If StrComp(.EntityName, "AECCDBPOINT", 1) = 0 Or StrComp(.EntityName, "AECCDBCOGOPOINT", 1) = 0 _
                        Or StrComp(.EntityName, "COGO POINT", 1) = 0 Then
                        entAEC.GetXData("AD_SHT032404" & alignID, objXDatatype, objXDataValue)
                        aecEast = entAEC.Easting
                        aecNorth = .northing
                        ' Entities named COGO POINT are not asked for Elevation; their z is stored
                        ' as 0.
                        If StrComp(.EntityName, "COGO POINT", 1) <> 0 Then
                            aecEle = .Elevation
                        Else
                            aecEle = 0
                        End If
                        pntLayer = .Layer
                        ipn = 0 'which is compared with UBOUND(allIGLay,0) default = 0
                        ' Ignore-layer names sit in row 0 of AllIGLay, and its second dimension is
                        ' walked. Matching is case-insensitive, and the first match ends the
                        ' search.
                        For i = 0 To UBound(AllIGLay, 2)
                            If StrComp(pntLayer, AllIGLay(0, i), vbTextCompare) = 0 Then
                                ipn = 1
                                invalidLayerCnt = invalidLayerCnt + 1
                                If ipn = 1 Then
                                    Exit For
                                End If
                            End If
                        Next i
                        ' Points off the ignore list get stadisplay = 1 and are counted in
                        ' pointCount. Points on an ignored layer take the Else branch, which
                        ' writes the same rows with stadisplay = 0.
                        If ipn = 0 Then
                            ' An empty description falls back to the layer name, and the same text
                            ' fills both desc and code.
                            If entAEC.Description = "" Then
                                aecDesc = .Layer
                            Else
                                aecDesc = entAEC.Description
                            End If
                            descLayer = aecDesc
                            rotate = 0
                            scalefc = 0
                            ' The calcdis result is passed into calcsta, and the fields below then
                            ' read ptStation, ptSlopeSta and ptOffset.
                            Status = calcdis(aecEast, aecNorth)
                            Status = calcsta(aecEast, aecNorth, aecEle, Status, False)

                            With globalRst
                                .AddNew()
                                StatForm.Action.Text = "Adding Point Record"
                                .Fields("x").Value = aecEast
                                .Fields("Y").Value = aecNorth
                                .Fields("z").Value = aecEle
                                '****************************
                                If ProjectionParam <> "" Then
                                    StatForm.Action.Text = "Calculating Latitude, Longitude"
                                    ' Latitude and longitude are taken from the returned point,
                                    ' not from lat and lon; both fields stay unset when
                                    ' ProjectionParam is empty.
                                    TORRAVIOPt = calc_LL(aecEast, aecNorth, lat, lon)
                                    .Fields("lat").Value = TORRAVIOPt.latitude
                                    .Fields("long").Value = TORRAVIOPt.Longitude
                                    StatForm.Action.Text = "Calculation Latitude, Longitude Done"
                                End If
                                '****************************
                                .Fields("desc").Value = aecDesc
                                StatForm.txtStatus.Text = entAEC.Description
                                .Fields("code").Value = aecDesc
                                .Fields("type").Value = aecType
                                .Fields("aid").Value = alignID
                                ' Stations are stored scaled by UnitSF; for example, ptStation 250
                                ' with UnitSF 0.3048 stores 76.2.
                                .Fields("station").Value = ptStation * UnitSF
                                ' EqStation uses the slope station only for 3D polyline alignments
                                ' with useSlope set; every other case uses the plan station.
                                If AlignEType <> "AcDb3dPolyline" Then
                                    .Fields("EqStation").Value = ptStation * UnitSF
                                Else
                                    If useSlope = False Then
                                        .Fields("EqStation").Value = ptStation * UnitSF
                                    Else
                                        .Fields("EqStation").Value = ptSlopeSta * UnitSF
                                    End If
                                End If
                                .Fields("slopestation").Value = ptSlopeSta * UnitSF
                                .Fields("stadisplay").Value = 1
                                .Fields("offset").Value = ptOffset
                                .Update()
                            End With
                            ' The PID is read after MoveLast, so it relies on the new row sorting
                            ' last in the keyset.
                            globalRst.MoveLast()
                            defPointCld1 = globalRst.Fields("PID").Value

                            'add PID to AEC point
                            'establish Xdata type
                            Type(0) = 1001
                            ' Group 1001 names the xdata application as the fixed prefix plus
                            ' alignID, so each alignment keeps its own tag on the entity. The two
                            ' 1000 strings hold the alignment id and the PID.
                            dataValue(0) = "AD_SHT032404" & alignID
                            Type(1) = 1000
                            dataValue(1) = alignID
                            Type(2) = 1000
                            dataValue(2) = defPointCld1
                            entAEC.SetXData(Type, dataValue) 'write pid and pn to aec point
                            ' The point's Number goes into defpoints.pnt, while scale and rotation
                            ' are always written as 0.
                            tpnt = .Number
                            With pointRst
                                .AddNew()
                                StatForm.Action.Text = "Adding Defpoint Record"
                                .Fields("pnt").Value = tpnt
                                .Fields("layer").Value = entAEC.Layer
                                .Fields("scale").Value = scalefc
                                .Fields("rotation").Value = rotate
                                ' The pid field is what ties the defpoints row to the [point] row
                                ' added above.
                                .Fields("pid").Value = defPointCld1
                                .Update()
                            End With
                            pointCount = pointCount + 1
                        Else
                            ' Layer-ignored point: the same records are written, but stadisplay is
                            ' 0 and pointCount is not incremented.
                            If entAEC.Description = "" Then
                                aecDesc = .Layer
                            Else
                                aecDesc = entAEC.Description
                            End If
                            descLayer = aecDesc
                            rotate = 0
                            scalefc = 0
                            StatForm.txtStatus.Text = .Description
                            StatForm.Action.Text = "Calculating Station"
                            Status = calcdis(aecEast, aecNorth)
                            Status = calcsta(aecEast, aecNorth, aecEle, Status, False)

                            With globalRst
                                .AddNew()
                                .Fields("x").Value = aecEast
                                .Fields("Y").Value = aecNorth
                                .Fields("z").Value = aecEle
                                '****************************
                                If ProjectionParam <> "" Then
                                    StatForm.Action.Text = "Calculating Latitude, Longitude"
                                    TORRAVIOPt = calc_LL(aecEast, aecNorth, lat, lon)
                                    .Fields("lat").Value = TORRAVIOPt.latitude
                                    .Fields("long").Value = TORRAVIOPt.Longitude
                                    StatForm.Action.Text = "Calculation Latitude, Longitude Done"
                                End If
                                '****************************
                                .Fields("desc").Value = aecDesc
                                .Fields("code").Value = aecDesc
                                .Fields("type").Value = aecType
                                .Fields("aid").Value = alignID
                                .Fields("station").Value = ptStation * UnitSF
                                If AlignEType <> "AcDb3dPolyline" Then
                                    .Fields("EqStation").Value = ptStation * UnitSF
                                Else
                                    If useSlope = False Then
                                        .Fields("EqStation").Value = ptStation * UnitSF
                                    Else
                                        .Fields("EqStation").Value = ptSlopeSta * UnitSF
                                    End If
                                End If
                                .Fields("slopestation").Value = ptSlopeSta * UnitSF
                                .Fields("stadisplay").Value = 0
                                .Fields("offset").Value = ptOffset
                                .Update()
                            End With
                            globalRst.MoveLast()
                            defPointCld1 = globalRst.Fields("PID").Value
                            'add PID to AEC point
                            'establish Xdata type
                            Type(0) = 1001
                            dataValue(0) = "AD_SHT032404" & alignID
                            Type(1) = 1000
                            dataValue(1) = alignID
                            Type(2) = 1000
                            dataValue(2) = defPointCld1
                            entAEC.SetXData(Type, dataValue) 'write pid and pn to aec point
                            tpnt = .Number
                            With pointRst
                                StatForm.Action.Text = "Adding Defpoint Record"
                                .AddNew()
                                .Fields("pnt").Value = tpnt
                                .Fields("layer").Value = entAEC.Layer
                                .Fields("scale").Value = scalefc
                                .Fields("rotation").Value = rotate
                                .Fields("pid").Value = defPointCld1
                                .Update()
                            End With
                            ' An extra cancel check inside the ignored-layer branch, so a cancel
                            ' or close is seen right after this point's rows are written.
                            If glbExit = 1 Or StatForm.Visible = False Then
                                ThisDrawing.SelectionSets.Item("ss").Delete()
                                globalRst.Close()
                                pointRst.Close()
                                If glbExit = 0 Then
                                    If ReplaceScan = False Then
                                        MsgBox("Scan error! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Scan AEC points")
                                    End If
                                Else
                                    If ReplaceScan = False Then
                                        MsgBox("Scan Canceled! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Scan AEC points")
                                    End If
                                    glbExit = 0
                                End If
                                StatForm.Close()
                                Exit Function
                            End If
                        End If
                    End If
                End If

            End With
            ' A per-entity cancel check after processing, reached for zombies, non-point entities
            ' and imported points alike.
            If glbExit = 1 Or StatForm.Visible = False Then
                ThisDrawing.SelectionSets.Item("ss").Delete()
                globalRst.Close()
                pointRst.Close()
                If glbExit = 0 Then
                    If ReplaceScan = False Then
                        MsgBox("Scan error! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Scan AEC points")
                    End If
                Else
                    If ReplaceScan = False Then
                        MsgBox("Scan Canceled! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Scan AEC points")
                    End If
                    glbExit = 0
                End If
                StatForm.Close()
                Exit Function
            End If
            ' PBC.Text supplies the current progress count shown against the selection size.
            StatForm.Action.Text = "Scanning AEC Points " & StatForm.PBC.Text & " Of " & ss1.Count
            StatForm.txtStatus.Text = pointCount & " AEC Points Imported!"

        Next
        ' Normal completion: the selection set is deleted so the next scan can create "ss" again,
        ' and both recordsets are released.
        ThisDrawing.SelectionSets.Item("ss").Delete()
        globalRst.Close()
        pointRst.Close()
        StatForm.Hide()
        ' Message choice: any import reports success with the ignored count. With no imports,
        ' zombies trigger a proxy-entity warning; otherwise a zero-count success is shown.
        If pointCount > 0 Then
            MsgBox("Scan successful! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Information, "Scan AEC points")
        Else
            If invalidPointCount > 0 Then
                MsgBox(pointCount & " points imported! " & invalidPointCount & " points are Proxy Entities! Please check your drawing.", MsgBoxStyle.Information, "Scan AEC points")
            Else
                MsgBox("Scan successful! " & vbLf & pointCount & " points imported!" & vbLf & "With " & ErrorLog & " errors." & vbLf & "See Error Log for More Details!", MsgBoxStyle.Information, "Scan AEC points") 'RPRO-18 added error log count
            End If
        End If

        StatForm.Close()
        invalidLayerCnt = 0
        Return Nothing
        ' A failing record update, PID read or xdata write ends the scan here as an error, so the
        ' point is not counted as imported.
L0:
        ThisDrawing.SelectionSets.Item("ss").Delete()
        ' Cancelling a pending AddNew discards the half-filled row, so Close does not meet a
        ' recordset still in edit mode.
        If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
        If pointRst.EditMode <> EditModeEnum.adEditNone Then pointRst.CancelUpdate()
        globalRst.Close()
        pointRst.Close()
        StatForm.Close()
        ' Like the cancel paths, the error message is skipped during a replace scan.
        If ReplaceScan = False Then
            MsgBox("Scan error! " & pointCount & " points imported! " & invalidLayerCnt & " Ingored By Layer Settings", MsgBoxStyle.Critical, "Scan AEC points")
        End If
        Return Nothing
    End Function

#End Region

End Class
