' Imports point blocks from the active AutoCAD drawing into the alignment database as scanned
' points. NewScanPointBlocks selects the block references named with one of six fixed point block
' names or with an SC_ name built from the codes readCodes returns, can first delete the existing
' scanned points, and then walks the selection once. For each block it places the point against
' the alignment through calcdis and calcsta, reads its attributes by tag, and appends a row to the
' point table. It then tags the block with XData that carries alignID and the new PID, and appends
' a defpoints row with the block's number, layer, scale and rotation, linked by that PID. Missing
' values for a point are logged and counted rather than ending the scan. The SimpleScanned label
' handles both a user stop and a runtime error by discarding pending edits and releasing the
' recordsets and the selection set.
Imports ADODB
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils


    ''' <summary>
    ''' ans steers the replace step: Cancel returns at once, Yes leads to a confirmation prompt
    ''' before points are deleted, and any other value, including the default Abort, imports without
    ''' deleting. ans also picks the message SimpleScanned shows. The method reads shared members it
    ''' never sets here, such as alignID, UnitSF, AlignEType, useSlope, ProjectionParam and the
    ''' station values ptStation, ptSlopeSta and ptOffset.
    ''' </summary>
    Function NewScanPointBlocks(Optional ByRef ans As MsgBoxResult = MsgBoxResult.Abort, Optional ByRef autoscan As Boolean = 0)
        Dim x As Object
        Dim i As Integer
        Dim ptRec As New ADODB.Recordset
        Dim PntFrm As New frmStatus
        Dim defpoints As New ADODB.Recordset
        Dim matchRecord As New ADODB.Recordset
        Dim PntBlock As Object
        Dim PntAtts As Object
        Dim Atts As Object
        Dim PntXAtts2, PntXType As Object
        Dim pntx As Object, pnty As Object
        Dim Layer As Object, layerLock As String
        Dim XAttType As Object
        Dim PntStation As Object
        Dim PntElev, PntElevZ As Double
        Dim PntScale As Object
        Dim PntROT As Double
        Dim PntType As Integer
        Dim PntCount, EventID As Integer
        Dim PID As Integer
        Dim PtDelAns As Object
        Dim Fcodes(2) As Short
        Dim XDataVal(2) As Object
        Dim pk As Integer
        Dim strSQL As Object
        Dim b_count As Integer
        Dim j As Integer
        Dim latlong As New Bsd_Point
        Dim datstr1 As String

        Dim PntNumAtt, PntCodeAtt, PntZAtt As Object
        Dim PntOvrDesc As Object

        XAttType = 0
        PntCount = 0
        ' PntType 1 is written into every point row and is also what DeletePts receives, so a
        ' replace only removes points of that same type for the current alignment.
        PntType = 1
        b_count = 0
        j = 0

        ' Cleared at the start so that a stop request left over from an earlier run does not end
        ' this scan at its first block.
        glbExit = 0
        'Just in case the layers got changed since last use
        PntFrm.Action.Text = "Reading Ingored Layers"
        ' Refreshes AllIGLay, which the layer loops in each branch compare against to set
        ' stadisplay.
        readIgnoreLayers()

        PntFrm.Action.Text = ""

        ' Yes is confirmed by the replace prompt below before DeletePts runs. Cancel returns
        ' before the database is opened or anything is selected.
        If ans = MsgBoxResult.Cancel Then
            Exit Function
        End If

        ' Both tables are opened whole with a keyset cursor and optimistic locking, so AddNew and
        ' Update can append rows and MoveLast can reach the row just appended to read its PID.
        strSQL = "select * from [point]"

        Dim defpointsSQL As String
        defpointsSQL = "select * from [defpoints]"

        ' State 0 is the ADO closed state. The shared connection is opened only when it is closed,
        ' because opening an already open connection raises an error.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        ptRec.Open(strSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        defpoints.Open(defpointsSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        datstr1 = Format(Now, "MM/dd/yyyy hh:mm")

        Dim DwgID As Integer
        Dim FileName As String
        Dim drawingPath As String
        ' The document is taken from the drawing that is active right now, so the scan, the
        ' selection set and the XData all work on the drawing in front of the user.
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        FileName = ThisDrawing.Name
        drawingPath = ThisDrawing.Path

        DwgID = GetREFID(FileName, drawingPath)

        'if no refid exists for this drawing create a new one
        If DwgID = 0 Then
            DwgID = CreateRefID(globalDbs, ThisDrawing.Name, ThisDrawing.Path)
        End If

        Dim All_Code_Count As Integer
        ' AllCodes, filled here, supplies the extra SC_ block names that are added to the
        ' selection filter below.
        All_Code_Count = readCodes(AllCodes)

        'READ ALL POINT BLOCKS
        Dim CodeStr As String
        ' The three filter pairs are matched by index: group code 0 limits the selection to Insert
        ' entities, 100 to the AcDbBlockReference subclass, and 2 to the block name. A
        ' comma-separated name list matches any one of its names.
        Dim FilterType(2) As Short
        Dim FData(2) As Object
        FilterType(0) = 0
        FData(0) = "Insert"
        FilterType(1) = 100
        FData(1) = "AcDbBlockReference"
        FilterType(2) = 2
        If IsNothing(AllCodes) = False Then
            For pk = 0 To AllCodes.Count - 1
                ' CodeStr starts as Nothing, which concatenates as an empty string. Codes 5 and
                ' 12, for example, give ",SC_5,SC_12", so the name list ends
                ' "...,SURVEY_SHP_DATA,SC_5,SC_12".
                CodeStr = CodeStr & ",SC_" & AllCodes(pk).Code.ToString
            Next
            FData(2) = "POINT,SRVPNO1,FD-PNT01,FD-PNT02,OVERRIDE_PT,SURVEY_SHP_DATA" & CodeStr
        Else
            FData(2) = "POINT,SRVPNO1,FD-PNT01,FD-PNT02,OVERRIDE_PT,SURVEY_SHP_DATA"
        End If
        '--------------------------- Point Block Import --------------------------------------------

        On Error Resume Next

        ' Selection set names must be unique in the drawing. If a set called "ss" is still there
        ' from an earlier run, Add fails, and the existing set is reused after Clear empties it.
        Dim ss1 As AcadSelectionSet
        ss1 = ThisDrawing.SelectionSets.Add("ss")

            If Err.Number <> 0 Then
                ss1 = ThisDrawing.SelectionSets.Item("ss")
                ss1.Clear()

            End If
        ' From here on any runtime error jumps to SimpleScanned, which deletes "ss" and closes
        ' both recordsets, so this must come only after the set and the recordsets exist.
        On Error GoTo SimpleScanned

        ' acSelectionSetAll searches the whole drawing and ignores the point arguments, so only
        ' the filter decides which blocks are picked.
        ss1.Select(AcSelect.acSelectionSetAll, , , FilterType, FData)

        ' With nothing to import, the method cleans up and returns before the replace question, so
        ' no existing points are deleted.
        If ss1.Count = 0 Then
            MsgBox("No Point Blocks to Import from Current Drawing", vbInformation, "No Points")
            ThisDrawing.SelectionSets.Item("ss").Delete()

            defpoints.Close()
            ptRec.Close()
            Exit Function

        End If

        ' Yes asks before the DeletePts call. Any other incoming answer is used as is,
        ' so the default Abort goes on without deleting.
        If ans = MsgBoxResult.Yes Then
            PtDelAns = MsgBox("Warning! Do you wish to replace the existing Scanned Points?!", MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, "Alignment Database")
        Else
            PtDelAns = ans
        End If

        ' Deletion happens before any block is read. A scan that stops later therefore leaves the
        ' table holding only the rows it wrote up to that point.
        If PtDelAns = MsgBoxResult.Yes Then
            PtDelAns = DeletePts(alignID, PntType)
        ElseIf PtDelAns = MsgBoxResult.Cancel Then
            ' Cancel from the prompt, or a Cancel passed in as ans after the first check, releases
            ' the set and both recordsets and leaves the database untouched.
            ThisDrawing.SelectionSets.Item("ss").Delete()
            defpoints.Close()
            ptRec.Close()
            Exit Function
        End If

        PntFrm.Show()

        PntFrm.Action.Text = "Selecting Point Blocks"
        PntFrm.txtStatus.Text = "0 Points Imported!"

        ' Refreshes AllXLay, which only the final Else branch reads to decide whether an SC_ code
        ' block is imported.
        readXLayers()
        b_count = 0


        ' Each pass handles one block. The If chain picks the branch by block name, and any name
        ' outside the six fixed ones, meaning the SC_ code blocks, falls to the final Else.
        For Each PntBlock In ss1


            ' Lets the status form repaint and respond while the scan runs, which is what allows
            ' the form to be closed to stop the scan.
            Application.DoEvents()

            ' Increment the progress bar.


            PntFrm.IncreaseProgress(1, ss1.Count)
            ' Reset for every block so that a block missing one of the tags does not inherit the
            ' value read from the previous block.
            PntNumAtt = ""
            PntCodeAtt = ""
            PntZAtt = ""
            ' A glbExit of 1, or a status form that is no longer visible, ends the scan through
            ' SimpleScanned. Rows already written stay in the tables.
            If (glbExit = 1) Or Not PntFrm.Visible Then
                GoTo SimpleScanned
            End If


            ' UCase makes the name match regardless of the case used in the drawing.
            If (UCase(PntBlock.Name) = "POINT") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                ' insertionPoint comes back as an X, Y, Z array. X and Y become the stored
                ' coordinates, and Z is passed to calcsta as the elevation.
                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)
                pnty = PntAtts(1)
                PntElev = PntAtts(2)

                layerLock = PntBlock.layer
                Layer = 0

                ' Layer becomes 1 when the block's layer matches column 0 of any AllIGLay entry,
                ' compared without case. For example, an entry "TEXT" matches a block on "text".
                ' Such a block is still imported, but with stadisplay 0.
                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i
                ' Rotation and X scale are not used for the station; they are copied into the
                ' defpoints row further down.
                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                ' A negative distance from calcdis means the point could not be placed against the
                ' alignment, and the block is logged, counted and gets no rows. Otherwise calcsta
                ' is called, and a returned station of exactly 0 is handled the same way, so a
                ' point that lies at station zero is skipped too.
                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2

                'Is the point near the alignment
                If PntDEL < 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                Else
                    PntStation = calcsta(pntx, pnty, PntElev, PntDEL) ' V1.2
                    If PntStation = 0 Then
                        b_count = b_count + 1
                        Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                    Else
                        'where station = 0 skip the point

                        Atts = PntBlock.GetAttributes


                        j = 0
                        ' Tags are compared exactly. If a tag occurs more than once, the last
                        ' occurrence wins. POINT gives the point number, DESC the description and
                        ' ELEV the elevation text.
                        For x = LBound(Atts) To UBound(Atts)
                            If Atts(x).tagstring = ("POINT") Then


                                PntNumAtt = Atts(x).TextString
                            End If
                            If Atts(x).tagstring = ("DESC") Then
                                PntCodeAtt = Atts(x).TextString

                            End If

                            If Atts(x).tagstring = ("ELEV") Then
                                PntZAtt = Atts(x).TextString


                            End If


                        Next x


                        'assign variables from attributes
                        PntFrm.Action.Text = "Writing X,Y"
                        With ptRec

                            .AddNew()
                            .Fields("x").Value = pntx
                            .Fields("Y").Value = pnty


                            ' Latitude and longitude are only written when a projection is set up.
                            ' Otherwise the lat and long columns are left as the table's defaults.
                            If ProjectionParam <> "" Then
                                PntFrm.Action.Text = "Calulating Lat Long"
                                latlong = calc_LL(pntx, pnty)
                                .Fields("lat").Value = latlong.latitude
                                .Fields("long").Value = latlong.Longitude
                            End If

                            ' Elevation text that is empty or just "." leaves z unset. Numeric
                            ' text is stored, so "12.5" becomes 12.5. Other text such as "N/A"
                            ' stores 0.0 and is logged as "No Z".
                            If PntZAtt <> "" And PntZAtt <> "." Then

                                If IsNumeric(PntZAtt) = True Then

                                    .Fields("z").Value = CDbl(PntZAtt)
                                Else
                                    b_count = b_count + 1
                                    Write_Error_Log("No Z", pntx, pnty)
                                    .Fields("z").Value = 0.0
                                End If

                            End If

                            ' The same text goes into both desc and code. A block without it still
                            ' gets its row, but is counted as an error.
                            If PntCodeAtt <> "" Then

                                .Fields("desc").Value = PntCodeAtt
                                .Fields("code").Value = PntCodeAtt

                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Description", pntx, pnty)
                            End If

                            .Fields("type").Value = PntType
                            .Fields("Event_ID").Value = EventID
                            .Fields("aid").Value = alignID

                            ' The station columns are filled from the shared values ptStation,
                            ' ptSlopeSta and ptOffset, not from the value calcsta returned, which
                            ' is only tested against zero. These shared values must therefore
                            ' describe this point by the time the row is written. UnitSF scales
                            ' each one, so a station of 100 with UnitSF 0.3048 is stored as 30.48.
                            .Fields("station").Value = ptStation * UnitSF
                            ' EqStation equals station unless the alignment is a 3D polyline and
                            ' useSlope is on, in which case the slope station is used. For
                            ' example, ptStation 100 and ptSlopeSta 101.5 on a 3D polyline with
                            ' useSlope 1 store station 100 and EqStation 101.5.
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

                            ' stadisplay is 1 for ordinary layers and 0 for ignored layers, as
                            ' found by the layer loop above.
                            If Layer = 0 Then
                                .Fields("stadisplay").Value = 1
                            Else
                                .Fields("stadisplay").Value = 0
                            End If
                            .Fields("offset").Value = ptOffset
                            ' Update commits the new row, which must happen before the MoveLast
                            ' below reads its PID.
                            .Update()

                            PntFrm.Action.Text = "Writing Record"

                        End With
                        ' The PID read here is taken as the new row's. That holds only while the
                        ' appended row is the last one in the recordset.
                        ptRec.MoveLast()
                        PID = ptRec.Fields("PID").Value

                        ' The XData uses the alignment-specific application name as group code
                        ' 1001, followed by two 1000 strings, the alignment id and the PID. This
                        ' links the drawing block to its point row.
                        Fcodes(0) = 1001
                        XDataVal(0) = "AD_SHT032404" & alignID
                        Fcodes(1) = 1000   'Align id reference
                        XDataVal(1) = alignID
                        Fcodes(2) = 1000   'point reference
                        XDataVal(2) = PID

                        ' SetXData replaces whatever this application's XData the block carried
                        ' before, so a rescan points the block at the newest PID.
                        PntBlock.SetXData(Fcodes, XDataVal)
                        ' The defpoints row holds the block-side details and joins to the point
                        ' row through pid.
                        With defpoints

                            .AddNew()

                            ' A missing point number is stored as "0" and counted as an error.
                            If PntNumAtt <> "" Then

                                .Fields("pnt").Value = (PntNumAtt)

                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Point Number", pntx, pnty)
                                .Fields("pnt").Value = "0"

                            End If


                            .Fields("layer").Value = layerLock

                            .Fields("scale").Value = PntScale
                            .Fields("rotation").Value = PntROT
                            .Fields("pid").Value = PID
                            .Update()
                            PntFrm.Action.Text = "Record saved"
                        End With
                        ' PntCount counts only blocks that got both rows. It feeds the status
                        ' text, the final message and, in some branches, the fallback point
                        ' number.
                        PntCount = PntCount + 1

                    End If
                End If

            ElseIf (UCase(PntBlock.Name) = "SRVPNO1") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                'beter be here before the records or else locations get messed up
                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)
                pnty = PntAtts(1)
                PntElev = PntAtts(2)


                layerLock = PntBlock.layer
                Layer = 0

                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i
                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2
                'Is the point near the alignment
                If PntDEL < 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                Else
                    PntStation = calcsta(pntx, pnty, PntElev, PntDEL) ' V1.2

                    If PntStation = 0 Then
                        b_count = b_count + 1
                        Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                    Else
                        'where station = 0 skip the point

                        Atts = PntBlock.GetAttributes


                        j = 0
                        For x = LBound(Atts) To UBound(Atts)
                            ' Same flow as the POINT branch. Only the tag names differ: PT# for
                            ' the number, DESC2 for the description and ELEV2 for the elevation.
                            If Atts(x).tagstring = ("PT#") Then


                                PntNumAtt = Atts(x).TextString
                            End If
                            If Atts(x).tagstring = ("DESC2") Then
                                PntCodeAtt = Atts(x).TextString

                            End If

                            If Atts(x).tagstring = ("ELEV2") Then
                                PntZAtt = Atts(x).TextString


                            End If


                        Next x

                        'assign variables from attributes
                        With ptRec


                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()
                            .Fields("x").Value = pntx
                            .Fields("Y").Value = pnty


                            If ProjectionParam <> "" Then
                                latlong = calc_LL(pntx, pnty)
                                .Fields("lat").Value = latlong.latitude
                                .Fields("long").Value = latlong.Longitude
                            End If

                            If PntZAtt <> "" And PntZAtt <> "." Then

                                If IsNumeric(PntZAtt) = True Then

                                    .Fields("z").Value = CDbl(PntZAtt)
                                Else
                                    b_count = b_count + 1
                                    ' Here a non-numeric elevation is logged as "Unable to
                                    ' Calculate Z" rather than "No Z", but it is still stored as
                                    ' 0.0 and counted.
                                    Write_Error_Log("Unable to Calculate Z", pntx, pnty)
                                    .Fields("z").Value = 0.0
                                End If

                            End If

                            If PntCodeAtt <> "" Then

                                .Fields("desc").Value = PntCodeAtt
                                .Fields("code").Value = PntCodeAtt
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Description", pntx, pnty)

                            End If

                            .Fields("type").Value = PntType
                            .Fields("Event_ID").Value = EventID
                            .Fields("aid").Value = alignID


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

                            If Layer = 0 Then

                                .Fields("stadisplay").Value = 1
                            Else

                                .Fields("stadisplay").Value = 0
                            End If
                            .Fields("offset").Value = ptOffset

                            .Update()

                            PntFrm.Action.Text = "Record saved"

                        End With
                        ptRec.MoveLast()
                        PID = ptRec.Fields("PID").Value

                        Fcodes(0) = 1001
                        XDataVal(0) = "AD_SHT032404" & alignID
                        Fcodes(1) = 1000   'Align id reference
                        XDataVal(1) = alignID
                        Fcodes(2) = 1000   'point reference
                        XDataVal(2) = PID

                        PntBlock.SetXData(Fcodes, XDataVal)
                        With defpoints

                            .AddNew()

                            If PntNumAtt <> "" Then

                                .Fields("pnt").Value = (PntNumAtt)
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Point Number", pntx, pnty)
                                .Fields("pnt").Value = "0"

                            End If


                            .Fields("layer").Value = layerLock

                            .Fields("scale").Value = PntScale
                            .Fields("rotation").Value = PntROT
                            .Fields("pid").Value = PID
                            .Update()
                            PntFrm.Action.Text = "Record saved"

                        End With
                        PntCount = PntCount + 1
                    End If ' check for station zero
                End If ' check for nearest section of alignment


            ElseIf (UCase(PntBlock.Name) = "FD-PNT01") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)


                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)
                pnty = PntAtts(1)
                PntElev = PntAtts(2)
                layerLock = PntBlock.layer
                Layer = 0

                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i
                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2
                'Is the point near the alignment
                If PntDEL < 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                Else
                    PntStation = calcsta(pntx, pnty, PntElev, PntDEL) ' V1.2

                    If PntStation = 0 Then
                        b_count = b_count + 1
                        Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                    Else
                        'where station = 0 skip the point


                        Atts = PntBlock.GetAttributes


                        ' j marks whether a non-empty STA_BAND attribute was found. It is reset
                        ' for every block, so an override text kept in PntOvrDesc from an earlier
                        ' block is only used when this block sets j again.
                        j = 0
                        For x = LBound(Atts) To UBound(Atts)
                            ' Tags for this block: POINT_NO. for the number, DESCRIPTOR_1 for the
                            ' description and ELEV-Z for the elevation.
                            If Atts(x).tagstring = ("POINT_NO.") Then


                                PntNumAtt = Atts(x).TextString
                            End If
                            If Atts(x).tagstring = ("DESCRIPTOR_1") Then
                                PntCodeAtt = Atts(x).TextString

                            End If

                            If Atts(x).tagstring = ("ELEV-Z") Then
                                PntZAtt = Atts(x).TextString


                            End If

                            ' A non-empty STA_BAND text replaces the description. For example,
                            ' DESCRIPTOR_1 "MH" with STA_BAND "MH-12" stores "MH-12" in both desc
                            ' and code.
                            If Atts(x).tagstring = ("STA_BAND") Then
                                If Atts(x).TextString <> "" Then
                                    PntOvrDesc = Atts(x).TextString
                                    j = 1
                                End If
                            End If


                        Next x

                        If j = 1 Then
                            PntCodeAtt = PntOvrDesc
                        End If

                        'assign variables from attributes
                        With ptRec


                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()
                            .Fields("x").Value = pntx
                            .Fields("Y").Value = pnty


                            If ProjectionParam <> "" Then
                                latlong = calc_LL(pntx, pnty)
                                .Fields("lat").Value = latlong.latitude
                                .Fields("long").Value = latlong.Longitude
                            End If

                            If PntZAtt <> "" And PntZAtt <> "." Then

                                If IsNumeric(PntZAtt) = True Then

                                    .Fields("z").Value = CDbl(PntZAtt)
                                Else

                                    ' In this branch non-numeric elevation text still stores 0.0,
                                    ' but it is not logged or counted as an error.
                                    .Fields("z").Value = 0.0
                                End If

                            End If


                            If PntCodeAtt <> "" Then
                                .Fields("desc").Value = PntCodeAtt
                                .Fields("code").Value = PntCodeAtt
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Description", pntx, pnty)

                            End If

                            .Fields("type").Value = PntType
                            .Fields("Event_ID").Value = EventID
                            .Fields("aid").Value = alignID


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

                            If Layer = 0 Then
                                .Fields("stadisplay").Value = 1
                            Else
                                .Fields("stadisplay").Value = 0
                            End If
                            .Fields("offset").Value = ptOffset

                            .Update()

                            PntFrm.Action.Text = "Record saved"

                        End With

                        ptRec.MoveLast()
                        PID = ptRec.Fields("PID").Value

                        Fcodes(0) = 1001
                        XDataVal(0) = "AD_SHT032404" & alignID
                        Fcodes(1) = 1000   'Align id reference
                        XDataVal(1) = alignID
                        Fcodes(2) = 1000   'point reference
                        XDataVal(2) = PID

                        PntBlock.SetXData(Fcodes, XDataVal)
                        With defpoints

                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()

                            ' A missing POINT_NO. is stored as "0" and counted, as in the POINT
                            ' branch.
                            If PntNumAtt <> "" Then
                                .Fields("pnt").Value = (PntNumAtt)
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Point Number", pntx, pnty)
                                .Fields("pnt").Value = "0"

                            End If


                            .Fields("layer").Value = layerLock

                            .Fields("scale").Value = PntScale
                            .Fields("rotation").Value = PntROT
                            .Fields("pid").Value = PID
                            .Update()
                            PntFrm.Action.Text = "Record saved"

                        End With
                        PntCount = PntCount + 1
                    End If ' check for station zero
                End If ' check for nearest section of alignment


            ElseIf (UCase(PntBlock.Name) = "FD-PNT02") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)

                pnty = PntAtts(1)

                PntElev = PntAtts(2)
                layerLock = PntBlock.layer
                Layer = 0

                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i
                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2
                'Is the point near the alignment
                If PntDEL < 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                Else
                    PntStation = calcsta(pntx, pnty, PntElev, PntDEL) ' V1.2

                    If PntStation = 0 Then
                        b_count = b_count + 1
                        Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                    Else
                        'where station = 0 skip the point


                        Atts = PntBlock.GetAttributes


                        j = 0
                        For x = LBound(Atts) To UBound(Atts)
                            ' LINK_ID supplies the point number here, while DESC and ELEV are read
                            ' as in the POINT branch.
                            If Atts(x).tagstring = ("LINK_ID") Then

                                PntNumAtt = Atts(x).TextString

                            End If
                            If Atts(x).tagstring = ("DESC") Then
                                PntCodeAtt = Atts(x).TextString

                            End If

                            If Atts(x).tagstring = ("ELEV") Then
                                PntZAtt = Atts(x).TextString


                            End If

                            ' A non-empty OVER_RIDE text replaces the DESC value for desc and
                            ' code, following the same j rule as STA_BAND in the FD-PNT01 branch.
                            If Atts(x).tagstring = ("OVER_RIDE") Then
                                If Atts(x).TextString <> "" Then
                                    PntOvrDesc = Atts(x).TextString
                                    j = 1

                                End If

                            End If

                        Next x

                        If j = 1 Then
                            PntCodeAtt = PntOvrDesc
                        End If

                        'assign variables from attributes
                        With ptRec


                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()
                            .Fields("x").Value = pntx
                            .Fields("Y").Value = pnty


                            If ProjectionParam <> "" Then
                                latlong = calc_LL(pntx, pnty)
                                .Fields("lat").Value = latlong.latitude
                                .Fields("long").Value = latlong.Longitude
                            End If

                            If PntZAtt <> "" And PntZAtt <> "." Then

                                If IsNumeric(PntZAtt) = True Then

                                    .Fields("z").Value = CDbl(PntZAtt)
                                Else

                                    ' As in FD-PNT01, non-numeric elevation text becomes 0.0
                                    ' without being logged.
                                    .Fields("z").Value = 0.0
                                End If

                            End If

                            If PntCodeAtt <> "" Then

                                .Fields("desc").Value = PntCodeAtt
                                .Fields("code").Value = PntCodeAtt
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Description", pntx, pnty)

                            End If

                            .Fields("type").Value = PntType
                            .Fields("aid").Value = alignID
                            .Fields("Event_ID").Value = EventID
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

                            If Layer = 0 Then
                                .Fields("stadisplay").Value = 1
                            Else
                                .Fields("stadisplay").Value = 0
                            End If
                            .Fields("offset").Value = ptOffset

                            .Update()

                            PntFrm.Action.Text = "Record saved"

                        End With

                        ptRec.MoveLast()
                        PID = ptRec.Fields("PID").Value

                        Fcodes(0) = 1001
                        XDataVal(0) = "AD_SHT032404" & alignID
                        Fcodes(1) = 1000   'Align id reference
                        XDataVal(1) = alignID
                        Fcodes(2) = 1000   'point reference
                        XDataVal(2) = PID

                        PntBlock.SetXData(Fcodes, XDataVal)
                        With defpoints

                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()

                            ' Without a LINK_ID the running count is used as pnt and no error is
                            ' counted. For example, the third block written in this scan, with
                            ' PntCount 2, gets pnt 2.
                            If PntNumAtt <> "" Then
                                .Fields("pnt").Value = PntNumAtt
                            Else
                                .Fields("pnt").Value = PntCount
                            End If


                            .Fields("layer").Value = layerLock

                            .Fields("scale").Value = PntScale
                            .Fields("rotation").Value = PntROT
                            .Fields("pid").Value = PID
                            .Update()
                            PntFrm.Action.Text = "Record saved"

                        End With
                        PntCount = PntCount + 1
                    End If ' check for station zero
                End If ' check for nearest section of alignment


            ElseIf (UCase(PntBlock.Name) = "OVERRIDE_PT") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)
                pnty = PntAtts(1)

                PntElev = PntAtts(2)

                layerLock = PntBlock.layer
                Layer = 0

                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i
                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2
                'Is the point near the alignment
                If PntDEL < 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                Else
                    PntStation = calcsta(pntx, pnty, PntElev, PntDEL) ' V1.2
                    If PntStation = 0 Then
                        b_count = b_count + 1
                        Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                    Else
                        'where station = 0 skip the point

                        Atts = PntBlock.GetAttributes


                        ' This branch reads the same three tags as FD-PNT01 but has no override
                        ' attribute, so the description always comes from DESCRIPTOR_1.
                        For x = LBound(Atts) To UBound(Atts)
                            If Atts(x).tagstring = ("POINT_NO.") Then

                                PntNumAtt = Atts(x).TextString

                            End If
                            If Atts(x).tagstring = ("DESCRIPTOR_1") Then
                                PntCodeAtt = Atts(x).TextString

                            End If

                            If Atts(x).tagstring = ("ELEV-Z") Then
                                PntZAtt = Atts(x).TextString


                            End If

                        Next x

                        'assign variables from attributes
                        With ptRec

                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()
                            .Fields("x").Value = pntx
                            .Fields("Y").Value = pnty


                            If ProjectionParam <> "" Then
                                latlong = calc_LL(pntx, pnty)
                                .Fields("lat").Value = latlong.latitude
                                .Fields("long").Value = latlong.Longitude
                            End If

                            If PntZAtt <> "" And PntZAtt <> "." Then

                                If IsNumeric(PntZAtt) = True Then

                                    .Fields("z").Value = CDbl(PntZAtt)
                                Else
                                    b_count = b_count + 1
                                    ' Non-numeric elevation here is logged as "No Z" and counted,
                                    ' as in the POINT branch.
                                    Write_Error_Log("No Z", pntx, pnty)
                                    .Fields("z").Value = 0.0
                                End If


                            End If

                            If PntCodeAtt <> "" Then

                                .Fields("desc").Value = PntCodeAtt
                                .Fields("code").Value = PntCodeAtt
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Description", pntx, pnty)

                            End If


                            .Fields("type").Value = PntType
                            .Fields("Event_ID").Value = EventID
                            .Fields("aid").Value = alignID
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

                            If Layer = 0 Then
                                .Fields("stadisplay").Value = 1
                            Else
                                .Fields("stadisplay").Value = 0
                            End If
                            .Fields("offset").Value = ptOffset

                            .Update()

                            PntFrm.Action.Text = "Record saved"

                        End With

                        ptRec.MoveLast()
                        PID = ptRec.Fields("PID").Value

                        Fcodes(0) = 1001
                        XDataVal(0) = "AD_SHT032404" & alignID
                        Fcodes(1) = 1000   'Align id reference
                        XDataVal(1) = alignID
                        Fcodes(2) = 1000   'point reference
                        XDataVal(2) = PID

                        PntBlock.SetXData(Fcodes, XDataVal)
                        With defpoints

                            PntFrm.Action.Text = "Writing Record"
                            .AddNew()

                            If PntNumAtt <> "" Then

                                .Fields("pnt").Value = (PntNumAtt)
                            Else
                                b_count = b_count + 1
                                Write_Error_Log("No Point Number", pntx, pnty)
                                .Fields("pnt").Value = "0"

                            End If


                            .Fields("layer").Value = layerLock

                            .Fields("scale").Value = PntScale
                            .Fields("rotation").Value = PntROT
                            .Fields("pid").Value = PID
                            .Update()
                            PntFrm.Action.Text = "Record saved"
                        End With
                        PntCount = PntCount + 1

                    End If 'end station = 0
                End If 'end pntdel < 0

            ElseIf (UCase(PntBlock.Name) = "SURVEY_SHP_DATA") Then

                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                PntAtts = PntBlock.insertionPoint
                pntx = PntAtts(0)
                pnty = PntAtts(1)
                ' The insertion point's Z is kept in PntElevZ and written directly as z, because
                ' this block type has no elevation attribute.
                PntElevZ = PntAtts(2)
                layerLock = PntBlock.layer
                Layer = 0

                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        If Layer = 1 Then
                            Exit For
                        End If
                    End If
                Next i

                PntROT = PntBlock.rotation
                PntScale = PntBlock.XScaleFactor

                ' This branch skips only when calcdis returns exactly 0. It does not call calcsta,
                ' so the station columns below are written from ptStation, ptSlopeSta and ptOffset
                ' as they stand.
                Dim PntDEL As Object

                '--------------------------------------------------------------------------------
                PntDEL = calcdis(pntx, pnty) ' V1.2
                'Is the point near the alignment
                If PntDEL = 0 Then
                    b_count = b_count + 1
                    Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2
                Else

                    Atts = PntBlock.GetAttributes

                    For x = LBound(Atts) To UBound(Atts)

                        ' The Project attribute supplies desc and code. PntCodeAtt was reset at
                        ' the top of the loop, so a block without this tag is counted as "No
                        ' Description".
                        If Atts(x).tagstring = ("Project") Then
                            PntCodeAtt = Atts(x).TextString
                        End If

                    Next x

                    'assign variables from attributes
                    With ptRec
                        PntFrm.Action.Text = "Writing Record"
                        .AddNew()
                        .Fields("x").Value = pntx
                        .Fields("Y").Value = pnty
                        .Fields("z").Value = PntElevZ

                        If ProjectionParam <> "" Then
                            latlong = calc_LL(pntx, pnty)
                            .Fields("lat").Value = latlong.latitude
                            .Fields("long").Value = latlong.Longitude
                        End If

                        If PntCodeAtt <> "" Then

                            .Fields("desc").Value = PntCodeAtt
                            .Fields("code").Value = PntCodeAtt
                        Else
                            b_count = b_count + 1
                            Write_Error_Log("No Description", pntx, pnty)

                        End If

                        .Fields("type").Value = PntType
                        .Fields("Event_ID").Value = EventID
                        .Fields("aid").Value = alignID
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

                        If Layer = 0 Then
                            .Fields("stadisplay").Value = 1
                        Else
                            .Fields("stadisplay").Value = 0
                        End If
                        .Fields("offset").Value = ptOffset

                        .Update()

                        PntFrm.Action.Text = "Record saved"

                    End With

                    ptRec.MoveLast()
                    PID = ptRec.Fields("PID").Value

                    Fcodes(0) = 1001
                    XDataVal(0) = "AD_SHT032404" & alignID
                    Fcodes(1) = 1000   'Align id reference
                    XDataVal(1) = alignID
                    Fcodes(2) = 1000   'point reference
                    XDataVal(2) = PID

                    PntBlock.SetXData(Fcodes, XDataVal)
                    With defpoints

                        PntFrm.Action.Text = "Writing Record"
                        .AddNew()
                        ' pnt is always the running count for this block type, and it is never
                        ' logged as missing.
                        .Fields("pnt").Value = PntCount
                        .Fields("layer").Value = layerLock

                        .Fields("scale").Value = PntScale
                        .Fields("rotation").Value = PntROT
                        .Fields("pid").Value = PID
                        .Update()
                        PntFrm.Action.Text = "Record saved"

                    End With
                    PntCount = PntCount + 1

                End If

            Else
                ' Any block that reaches this branch, in practice an SC_ code block, is imported
                ' only when its layer is listed in AllXLay. A block on any other layer is passed
                ' over without a log entry or an error count.
                Dim codeattext As String


                PntBlock.GetXData("AD_SHT032404" & alignID, PntXAtts2, PntXType)

                layerLock = PntBlock.layer
                Layer = 0

                ' Same ignored-layer test as the other branches. Here it only decides stadisplay,
                ' and the AllXLay test below decides whether the block is imported.
                For i = 0 To UBound(AllIGLay, 2)
                    If StrComp(layerLock, AllIGLay(0, i), vbTextCompare) = 0 Then
                        Layer = 1
                        Exit For
                    End If
                Next i
                ' The import body runs once for each AllXLay entry that matches the layer,
                ' compared without case.
                For i = 0 To UBound(AllXLay, 2)
                    If StrComp(layerLock, AllXLay(0, i), vbTextCompare) = 0 Then

                        ' The insertion point's Z is the starting elevation. An ELEV attribute
                        ' read below can replace it.
                        PntAtts = PntBlock.insertionPoint
                        pntx = PntAtts(0)
                        pnty = PntAtts(1)
                        PntElevZ = PntAtts(2)


                        PntROT = PntBlock.rotation
                        PntScale = PntBlock.XScaleFactor

                        Dim PntDEL As Object

                        '--------------------------------------------------------------------------------
                        PntDEL = calcdis(pntx, pnty) ' V1.2

                        ' Unlike the named branches, the distance from calcdis is passed to
                        ' calcsta without first checking its sign. Only a zero station skips the
                        ' block.
                        PntStation = calcsta(pntx, pnty, PntElevZ, PntDEL) ' V1.2

                        If PntStation = 0 Then
                            b_count = b_count + 1
                            Write_Error_Log("Unable to Calculate Station", pntx, pnty) ' V1.2

                            ' After a zero station, no further AllXLay entries are checked for
                            ' this block.
                            Exit For


                        Else

                            Atts = PntBlock.GetAttributes

                            For x = LBound(Atts) To UBound(Atts)

                                ' "Code" and "DESC" both feed the description, with the later
                                ' attribute winning. ELEV replaces the insertion point Z. The
                                ' POINT text goes into PntNumAtt and becomes this block's pnt
                                ' below.
                                If Atts(x).tagstring = "Code" Then
                                    PntCodeAtt = Atts(x).TextString

                                ElseIf Atts(x).tagstring = ("DESC") Then
                                    PntCodeAtt = Atts(x).TextString
                                ElseIf Atts(x).tagstring = ("ELEV") Then
                                    ' An ELEV text that is not a number leaves the insertion
                                    ' point's Z.
                                    On Error Resume Next
                                    PntElevZ = Atts(x).TextString
                                    On Error GoTo SimpleScanned
                                ElseIf Atts(x).tagstring = ("POINT") Then
                                    PntNumAtt = Atts(x).TextString

                                End If

                            Next x

                            'assign variables from attributes
                            With ptRec


                                PntFrm.Action.Text = "Writing Record"
                                .AddNew()
                                .Fields("x").Value = pntx
                                .Fields("Y").Value = pnty
                                ' z is always written in this branch, either the insertion Z or
                                ' the ELEV value converted from the attribute text.
                                .Fields("z").Value = PntElevZ


                                If ProjectionParam <> "" Then
                                    latlong = calc_LL(pntx, pnty)
                                    .Fields("lat").Value = latlong.latitude
                                    .Fields("long").Value = latlong.Longitude
                                End If

                                If PntCodeAtt <> "" Then

                                    .Fields("desc").Value = PntCodeAtt
                                    .Fields("code").Value = PntCodeAtt
                                Else
                                    ' When there is no code attribute, the description comes from
                                    ' the block's MELVOVO_LD_052412 XData. In that case only desc is
                                    ' set, not code.
                                    codeattext = BSD_Acad_Utilities.GetXdata_NET_Str_Single("MELVOVO_LD_052412", PntBlock)
                                    If Not IsNothing(codeattext) Then
                                        .Fields("desc").Value = codeattext
                                    Else
                                        b_count = b_count + 1
                                        Write_Error_Log("No Description", pntx, pnty)
                                    End If

                                End If

                                .Fields("type").Value = PntType

                                .Fields("Event_ID").Value = EventID
                                .Fields("aid").Value = alignID

                                ' Only this branch also stores the block's layer on the point row
                                ' itself.
                                .Fields("layer").Value = layerLock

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

                                If Layer = 0 Then

                                    .Fields("stadisplay").Value = 1
                                Else

                                    .Fields("stadisplay").Value = 0
                                End If
                                .Fields("offset").Value = ptOffset

                                .Update()

                                PntFrm.Action.Text = "Record saved"

                            End With

                            ptRec.MoveLast()
                            ' As in the other branches, the PID is taken from the last row after
                            ' Update and then written into the block's XData and the defpoints
                            ' row.
                            PID = ptRec.Fields("PID").Value

                            Fcodes(0) = 1001
                            XDataVal(0) = "AD_SHT032404" & alignID
                            Fcodes(1) = 1000   'Align id reference
                            XDataVal(1) = alignID
                            Fcodes(2) = 1000   'point reference
                            XDataVal(2) = PID

                            PntBlock.SetXData(Fcodes, XDataVal)
                            With defpoints

                                PntFrm.Action.Text = "Writing Record"
                                .AddNew()
                                ' pnt is the POINT attribute value when the block has one,
                                ' otherwise the running count.
                                If PntNumAtt <> "" Then
                                    .Fields("pnt").Value = PntNumAtt
                                Else
                                    .Fields("pnt").Value = PntCount
                                End If
                                .Fields("layer").Value = layerLock

                                .Fields("scale").Value = PntScale
                                .Fields("rotation").Value = PntROT
                                .Fields("pid").Value = PID
                                .Update()
                                PntFrm.Action.Text = "Record saved"

                            End With
                            ' The count is raised once per pass of the AllXLay loop that writes
                            ' rows, so it equals the number of row pairs written.
                            PntCount = PntCount + 1
                        End If ' end p_station = 0
                    End If
                Next i

            End If
            ' The status text is updated after every block, including blocks that were skipped, so
            ' a maintainer can see the scan is still moving.
            PntFrm.Action.Text = "Scanning Point Blocks"
            Application.DoEvents()
            PntFrm.txtStatus.Text = PntCount & " Points Imported!"

Next_loc:
        Next PntBlock
        ' Reached only when the loop finishes without a stop or an error. The recordsets are
        ' closed here because the cleanup label below does not close them.
        ptRec.Close()
        defpoints.Close()
        PntFrm.Hide()
        PntFrm.Action.Text = ""
        ' b_count adds up every logged problem. A single block can add more than one error, for
        ' example both a missing description and a missing number.
        MsgBox("Scan successful! " & vbLf & PntCount & " point blocks imported!" & vbLf & "With " & b_count & " errors." & vbLf & "See Error Log for More Details!", MsgBoxStyle.Information, "Scan Point Blocks")
        ' Holds for one second before closing the form, which by then is hidden.
        Threading.Thread.Sleep(1000)
        PntFrm.Close()

' The normal path falls through to this label. Deleting "ss" here lets the next run's Add create a
' fresh set instead of reusing this one.
Block_Find_Stop:
        XAttType = 0

        PntFrm.Action.Text = ""
        PntFrm.Close()

        ThisDrawing.SelectionSets.Item("ss").Delete()

        Exit Function

' Reached from the stop check in the loop, or on an error once the selection set is made. A closed
' form or an error with the default Abort reports an error, and any other answer reports a cancel.
' glbExit 1 with Abort shows no message. Every path except the first clears glbExit.
SimpleScanned:
        ' The set is deleted before anything else, so a later run starts with a fresh "ss".
        ThisDrawing.SelectionSets.Item("ss").Delete()
        ' ADO raises an error when a recordset is closed with an AddNew still pending. A stop or
        ' error between AddNew and Update is therefore cancelled first, which discards that partly
        ' filled row.
        If ptRec.EditMode <> EditModeEnum.adEditNone Then ptRec.CancelUpdate()
        If defpoints.EditMode <> EditModeEnum.adEditNone Then defpoints.CancelUpdate()
        ptRec.Close()
        defpoints.Close()
        If (glbExit = 0) And ans = MsgBoxResult.Abort Then
            MsgBox("Scan error! " & PntCount & " points imported!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Scan point blocks")
        Else
            If Not ans = MsgBoxResult.Abort Then
                MsgBox("Scan Canceled! " & PntCount & " points imported!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Scan point blocks")
            End If
            glbExit = 0
        End If

        ' The form is closed on every path through this label. The function returns no value in
        ' any case.
        PntFrm.Close()

    End Function

End Class
