' Walks every line, polyline, arc and spline on the crossing layers listed in AllXLay and rewrites
' the matching crossing row in the Point table. Each entity is matched by its handle and the
' current alignment ID through the Event_Crossing join. Field values come from the entity's
' MELVOVO_LD_052412 XData if present, otherwise from the layer defaults in AllXLay. An entity with
' neither gets its code and description from MELVOVO_LD_072804 XData. A status form shows
' progress, and a message box reports the count of rows written.
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils

    ' One time procedure to scan through crossings and fill every crossing field
    ' in the database from the entity XData and the layer defaults
    Public Sub NewScanXUpdate()

        ' Shown at the start and closed after the loop so the user can watch progress during the
        ' scan.
        Dim StatusForm As New frmStatus
        Dim GAsset As Object = Nothing

        Dim Selection As Object
        Dim SelectionX As Autodesk.AutoCAD.Interop.AcadSelectionSet
        Dim i As Integer
        Dim Asset As String
        Dim GrpCode2412 As Object = Nothing
        Dim XIS2412() As String
        Dim BaseWidth As Double
        Dim BackClear As Double
        Dim AheadClear As Double
        Dim ElevationClear As Double
        Dim EnterGrade As Double
        Dim ExitGrade As Double
        Dim UseGrade As Boolean

        ' Set in each branch of the XData choice below, so no value carries over from a previous
        ' entity.
        Dim NewX As Boolean = False
        Dim CodeIs0052412 As Boolean
        Dim CurrentCode As String
        Dim Code0052412 As String
        Dim UpdateCount As Integer

        Dim sSetFilter(0 To 1) As Short
        Dim ValueSet(0 To 1) As Object
        Dim sStr As String
        Dim sSep As String
        Dim j As Integer

        Dim CrossingRS As New ADODB.Recordset

        '------------ Open dbs Connection if it isn't Open ----------------------------------------------
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        StatusForm.Show()
        StatusForm.txtStatus.Text = "0 Entities Updated!"


        '110213 Limit to lines, polylines, arcs and splines on the crossing layers
        sStr = ""
        ' Builds a comma-separated layer list from the non-empty names in row 0 of AllXLay, for
        ' example "X1,X2", to use as the layer filter value.
        sSep = ""
        For j = 0 To UBound(AllXLay, 2)
            If AllXLay(0, j) <> "" Then
                sStr = sStr & sSep & AllXLay(0, j)
                sSep = ","
            End If
        Next j

        ' DXF group 100 filters on object subclass and group 8 filters on layer name, so only the
        ' listed entity kinds on crossing layers are selected.
        sSetFilter(0) = 100
        sSetFilter(1) = 8
        ValueSet(0) = "AcDbLine,AcDbPolyline,AcDb2dPolyline,AcDb3dPolyline,AcDbArc,AcDbSpline"
        ValueSet(1) = sStr

        On Error Resume Next
        ' Add raises an error when a set named ssXings already exists; in that case the existing
        ' set is reused and emptied before selecting.
        SelectionX = ThisDrawing.SelectionSets.Add("ssXings")
        If Err.Number <> 0 Then
            SelectionX = ThisDrawing.SelectionSets.Item("ssXings")
            SelectionX.Clear()
        End If
        On Error GoTo 0

        ' acSelectionSetAll selects across the whole drawing without user picking, limited only by
        ' the two filters.
        SelectionX.Select(AcSelect.acSelectionSetAll, , , sSetFilter, ValueSet)

        For Each Selection In SelectionX
            ' DoEvents lets the status form repaint during a long scan.
            Application.DoEvents()
            StatusForm.IncreaseProgress(1, SelectionX.Count)
            Application.DoEvents()
            CodeIs0052412 = False
            ' The layer name is the key into AllXLay. The loop does not exit on a match, so if a
            ' name appears twice the last matching column supplies the defaults.
            CurrentCode = Selection.layer
            For i = 0 To UBound(AllXLay, 2)
                If StrComp(CurrentCode, AllXLay(0, i), vbTextCompare) = 0 Then
                    ' A single space in row 2 means the layer has no default code, and the layer
                    ' name itself is used as the code later.
                    If AllXLay(2, i) <> " " Then
                        Code0052412 = AllXLay(2, i)
                        CodeIs0052412 = True
                    Else
                        CodeIs0052412 = False
                    End If
                    Asset = AllXLay(1, i)
                    BaseWidth = AllXLay(3, i)
                    BackClear = AllXLay(4, i)
                    AheadClear = AllXLay(5, i)
                    ElevationClear = AllXLay(6, i)
                    EnterGrade = AllXLay(7, i)
                    ExitGrade = AllXLay(8, i)
                    UseGrade = AllXLay(9, i)
                End If
            Next i

            'Filter Recordset by selection event ID = Handle
            Dim CrossingqryText = "Select [Point].[PID], [Point].[Selected], [Point].[Code], [Point].[desc], [Point].[XingType], " & _
                   "[Point].[BaseWidth], [Point].[BackClearance], [Point].[AheadClearance], " & _
                   "[Point].[ElevationClearance], [Point].[EnterGrade], [Point].[ExitGrade], " & _
                   "[Point].[UseGrade] from [Point] INNER JOIN [Event_Crossing] ON [Point].[PID] = [Event_Crossing].[RefTable_ID] " & _
                   "Where ([Point].[AID] = ? and [Event_Crossing].[Handle] = ?)"

            ' A new parameterised command is built for each entity so that the handle and
            ' alignment ID are passed as values, not spliced into the SQL.
            Dim CrossingCmd As New ADODB.Command
            CrossingCmd.ActiveConnection = globalDbs
            CrossingCmd.CommandText = CrossingqryText
            CrossingCmd.Parameters.Append(CrossingCmd.CreateParameter("AID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(alignID)))
            CrossingCmd.Parameters.Append(CrossingCmd.CreateParameter("Handle", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Selection.Handle.ToString))

            ' Cursor type 1 (keyset) gives a usable RecordCount, and lock type 3 (optimistic)
            ' allows the in-place Update below.
            CrossingRS.Open(CrossingCmd, , 1, 3)

            ' Only a single matching row is written; entities with no row or with several rows are
            ' skipped but still count toward progress.
            If CrossingRS.RecordCount = 1 Then
                ''''''Determine which XData to work with

                ''''''''Grp code 1001,Event:
                ''''''''Grp code 1000,"MELVOVO_LD_052412,1,T,""130130"""
                ''''''''Grp code 1001,Event:
                ''''''''Grp code 1000,"MELVOVO_LD_072804"
                With CrossingRS
                    .Fields("Selected").Value = 0


                    ' Cleared first so that an entity without this XData leaves it Nothing instead
                    ' of holding the previous entity's array.
                    GrpCode2412 = Nothing
                    Selection.GetXData("MELVOVO_LD_052412", GAsset, GrpCode2412)
                    ' For example, the string "Gas,2,1,1,3" splits into desc "Gas", BaseWidth 2,
                    ' BackClearance 1, AheadClearance 1 and ElevationClearance 3. Grades still
                    ' come from the layer defaults.
                    sStr = TORRAVIO_Acad_Utilities.GetXdata_NET_Str_Single("MELVOVO_LD_052412", Selection)
                    ' Stays in force until the On Error GoTo 0 further down. An index past the end
                    ' of either array therefore skips that one assignment instead of stopping the
                    ' scan.
                    On Error Resume Next
                    If IsNothing(sStr) = False Then
                        XIS2412 = sStr.Split(",")

                        ' Index 1 of the data array is the first string after the application
                        ' name, which is used as both code and crossing type.
                        .Fields("code").Value = GrpCode2412(1)
                        .Fields("desc").Value = XIS2412(0).ToString()

                        .Fields("BaseWidth").Value = XIS2412(1).ToString()
                        .Fields("BackClearance").Value = XIS2412(2).ToString()
                        .Fields("AheadClearance").Value = XIS2412(3).ToString()
                        .Fields("ElevationClearance").Value = XIS2412(4).ToString()
                        .Fields("EnterGrade").Value = EnterGrade
                        .Fields("ExitGrade").Value = ExitGrade
                        .Fields("UseGrade").Value = UseGrade

                        .Fields("XingType").Value = GrpCode2412(1)
                        NewX = False
                    Else
                        If IsNothing(GrpCode2412) = False Then
                            .Fields("code").Value = GrpCode2412(1)
                            .Fields("desc").Value = GrpCode2412(2)

                            .Fields("BaseWidth").Value = BaseWidth
                            .Fields("BackClearance").Value = BackClear
                            .Fields("AheadClearance").Value = AheadClear
                            .Fields("ElevationClearance").Value = ElevationClear
                            .Fields("EnterGrade").Value = EnterGrade
                            .Fields("ExitGrade").Value = ExitGrade
                            .Fields("UseGrade").Value = UseGrade

                            .Fields("XingType").Value = GrpCode2412(1)
                            NewX = False

                        Else
                            .Fields("desc").Value = Asset
                            If CodeIs0052412 = True Then
                                .Fields("code").Value = Code0052412
                                .Fields("XingType").Value = Code0052412
                            Else
                                .Fields("code").Value = CurrentCode
                                .Fields("XingType").Value = CurrentCode
                            End If

                            .Fields("BaseWidth").Value = BaseWidth
                            .Fields("BackClearance").Value = BackClear
                            .Fields("AheadClearance").Value = AheadClear
                            .Fields("ElevationClearance").Value = ElevationClear
                            .Fields("EnterGrade").Value = EnterGrade
                            .Fields("ExitGrade").Value = ExitGrade
                            .Fields("UseGrade").Value = UseGrade

                            NewX = True

                        End If
                    End If

                    ' Reached only when no 052412 XData was found, so GrpCode2412 is still Nothing
                    ' before this call.
                    If NewX = True Then
                        ''''''''New Crossing so take the Code and Description from 072804
                        Selection.GetXData("MELVOVO_LD_072804", GAsset, GrpCode2412)
                        On Error Resume Next
                        If IsNothing(GrpCode2412) = False Then
                            .Fields("code").Value = GrpCode2412(1)
                            .Fields("desc").Value = GrpCode2412(2)
                            .Fields("XingType").Value = GrpCode2412(1)
                        Else
                            .Fields("desc").Value = Asset
                            If CodeIs0052412 = True Then
                                .Fields("code").Value = Code0052412
                                .Fields("XingType").Value = Code0052412
                            Else
                                .Fields("code").Value = CurrentCode
                                .Fields("XingType").Value = CurrentCode
                            End If
                        End If
                    End If

                    On Error GoTo 0
                    ' Writes the row through the optimistic cursor. Errors are no longer
                    ' suppressed here, so a failed update stops the procedure.
                    .Update()

                End With
                UpdateCount = UpdateCount + 1
                StatusForm.txtStatus.Text = UpdateCount & " Entities Updated"
                Application.DoEvents()

            End If

            ' Closed on every pass so the same recordset object can be reopened for the next
            ' entity.
            CrossingRS.Close()
        Next

        StatusForm.Close()
        MsgBox("Update successful " & vbLf & UpdateCount & " crossings updated", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "Scan Xings")

    End Sub

End Class
