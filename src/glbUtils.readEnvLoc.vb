Option Strict Off
Option Explicit On

Imports ADODB, Autodesk.AutoCAD.ApplicationServices, BSE.Windows.Forms, Skyline.DataMgr.DataTools, DevExpress.DataProcessing.InMemoryDataProcessor, DevExpress.XtraEditors.Filtering.Templates, DevExpress.XtraPrinting, Skyline.DataManagement, System.Xml, GeneralTools

Partial Public Class glbUtils

#Region "Read Data"

    ''' <summary>
    ''' Loads the wetland crossings of the current alignment that overlap stSta..endsta, clipped to
    ''' that range. It fills EnvStasLst, EnvEqStasLst and EnvDescLst column by column, one column
    ''' per crossing. Returns the count kept, or 0 on any error.
    ''' </summary>
    Public Function readEnvLoc(ByRef PropField As String, ByRef stSta As Double, ByRef endsta As Double, ByRef EqStSta As Double, ByRef EqEndSta As Double) As Integer
        ' Any runtime error from here on jumps to errHandler, which returns 0 however many columns
        ' were already filled. That includes a failed open, the MoveFirst on an empty result, or a
        ' NULL station met in the comparisons below.
        On Error GoTo errHandler
        Dim PropFields As String
        ' This method opens its own connection from DwgDB instead of using the shared globalDbs
        ' that the other readers use. It closes that connection before returning, so the shared
        ' connection's state is left as the caller had it.
        Dim adoCN As New ADODB.Connection
        Dim rs As New ADODB.Recordset
        On Error GoTo errHandler
        'initialize the wetland locations array and resize while loading it
        Dim cnt As Integer
        Dim sqlRead As String
        ' Every PropField branch below sets DataFlg to 0, so with these choices each crossing's
        ' description is built by the final Else branch of each overlap case.
        Dim DataFlg As Integer
        ' Two decimals with at least one integer digit, so zero prints as 0.00.
        Dim strFormat As String = "#####0.00" 'default decimal place

        ' Clears the station list so entries from an earlier call do not carry over.
        ReDim EnvStasLst(2, 0)
        ' PropField picks one extra column, read as rs(4). Roddage and Footage select the same
        ' column because their labels are computed from length.
        If PropField = "Wetland_ID" Then
            PropFields = ", [Wetlands].[Wetland_ID]"
            DataFlg = 0
        ElseIf PropField = "Name" Then
            PropFields = ", [Wetlands].[Name]"
            DataFlg = 0
        ElseIf PropField = "Crossing Type" Then
            ' The label must be exactly "Crossing Type", with a space, and it reads the
            ' Crossing_Method column. Any other spelling falls through to the Else branch and
            ' gives an empty description.
            PropFields = ", [Wetlands].[Crossing_Method]"
            DataFlg = 0
        ElseIf PropField = "Crossing_Area" Then
            PropFields = ", [Wetlands].[Crossing_Area]"
            DataFlg = 0
        ElseIf PropField = "Wet_TypeID" Then
            ' The Wet_TypeID choice returns the type's text from the joined Wet_Type row, not the
            ' id stored on Wetlands.
            PropFields = ", [Wet_Type].[Description]"
            DataFlg = 0
        ElseIf PropField = "Description" Then
            PropFields = ", [Wetlands].[Description]"
            DataFlg = 0
        ElseIf PropField = "Roddage" Then
            PropFields = ", [WetLocation].[Roddage]"
            DataFlg = 0
        ElseIf PropField = "Footage" Then
            PropFields = ", [WetLocation].[Roddage]"
            DataFlg = 0
        Else
            ' An unrecognised PropField adds no column, so the query returns only the four station
            ' columns.
            PropFields = ""
            DataFlg = 0
        End If
        ' Only EnvStasLst and EnvDescLst are reset before the read. EnvEqStasLst is resized only
        ' when a crossing is kept, so callers should read just the returned count of columns from
        ' every list.
        ReDim EnvDescLst(0, 0)

        ' Group station type 0 uses Station1/Station2; any other value uses the slope stations in
        ' their place. Equation stations come from EQStation1/EQStation2 either way.
        If Skyline_Globals.GroupStaType = 0 Then
            ' Rows are ordered by start station, so the lists come out in station order along the
            ' route.
            sqlRead = "select [WetLocation].[Station1], [WetLocation].[Station2], [WetLocation].[EQStation1], [WetLocation].[EQStation2]" & PropFields & " from [WetLocation], [Wetlands], [Wet_Type] " & _
            "where [WetLocation].[WETLANDID] = [Wetlands].[WETLANDID] and [Wet_Type].[WET_TypeID] = [Wetlands].[WET_TypeID] and [WetLocation].[AID] =" & alignID & " order by [WetLocation].[Station1]"
        Else
            ' In both queries the join is written as a comma list with WHERE conditions. A
            ' crossing whose Wetlands row or Wet_Type row has no match is therefore left out of
            ' the result.
            sqlRead = "select [WetLocation].[SlopeStation1], [WetLocation].[SlopeStation2], [WetLocation].[EQStation1], [WetLocation].[EQStation2]" & PropFields & " from [WetLocation], [Wetlands], [Wet_Type] " & _
                      "where [WetLocation].[WETLANDID] = [Wetlands].[WETLANDID] and [Wet_Type].[WET_TypeID] = [Wetlands].[WET_TypeID] and [WetLocation].[AID] =" & alignID & " order by [WetLocation].[SlopeStation1]"
        End If

        ' adoCN was created just above, so it is always closed at this point and is opened here
        ' with DwgDB.
        If adoCN.State = ObjectStateEnum.adStateClosed Then
            adoCN.Open(DwgDB)
        End If
        ' Fields are read by position below: 0 and 1 are the chosen start and end stations, 2 and
        ' 3 the equation stations, and 4 the optional PropField column when one was added.
        rs.Open(sqlRead, adoCN, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' An empty result has no first row, so MoveFirst raises an error here and the error
        ' handler returns 0.
        rs.MoveFirst()

        ' cnt is both the next column to write and, at the end, the number of crossings kept, so
        ' the highest filled index is cnt - 1.
        cnt = 0
        ' Worked cases for a range of 100 to 500: crossings at 520..600 and 50..80 are skipped,
        ' 150..300 is kept whole, 450..650 becomes 450..500, 80..200 becomes 100..200, and 50..700
        ' becomes 100..500.
        While Not rs.EOF
            ' Branch order matters: the two skip tests run first, so every later branch sees a
            ' crossing that overlaps stSta..endsta. This one drops crossings that start at or
            ' after the range end and run past it.
            If rs(0).Value >= endsta And rs(1).Value > endsta Then

            ElseIf rs(0).Value < stSta And rs(1).Value <= stSta Then

            ElseIf rs(0).Value >= stSta And rs(1).Value <= endsta Then
                ' ReDim Preserve can only grow the last dimension, which is why the crossing index
                ' is the second subscript. Each kept crossing grows every list to cnt + 1 columns
                ' so they stay the same length.
                ReDim Preserve EnvStasLst(2, cnt)
                ReDim Preserve EnvEqStasLst(2, cnt)
                ReDim Preserve EnvSlopeStasLst(2, cnt)
                ReDim Preserve EnvDescLst(0, cnt)
                ' A crossing lying wholly inside the range keeps its stored stations, so 150..300
                ' gives a column of 150, 300 and 150.
                EnvStasLst(0, cnt) = rs(0).Value
                EnvStasLst(1, cnt) = rs(1).Value
                ' Row 2 holds the absolute length, so a crossing stored with its stations reversed
                ' still gets a positive length.
                EnvStasLst(2, cnt) = Math.Abs(rs(1).Value - rs(0).Value)

                ' Its equation stations come straight from EQStation1 and EQStation2, with row 2
                ' again holding their absolute difference.
                EnvEqStasLst(0, cnt) = rs(2).Value
                EnvEqStasLst(1, cnt) = rs(3).Value
                EnvEqStasLst(2, cnt) = Math.Abs(rs(3).Value - rs(2).Value)

                ' In the DataFlg 1 form the description joins rs(4) and rs(5) with a comma and
                ' drops NULL parts. So "A" and "B" give "A,B", while NULL and "B" give "B".
                If DataFlg = 1 Then
                    If IsDBNull(rs(4).Value) Then
                        EnvDescLst(0, cnt) = ""
                    Else
                        EnvDescLst(0, cnt) = rs(4).Value
                    End If
                    If Not IsDBNull(rs(5).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                        Else
                            EnvDescLst(0, cnt) = rs(5).Value
                        End If
                    End If
                ElseIf DataFlg = 2 Then
                    If IsDBNull(rs(4).Value) Then
                        EnvDescLst(0, cnt) = ""
                    Else
                        EnvDescLst(0, cnt) = rs(4).Value
                    End If
                    If Not IsDBNull(rs(5).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                        Else
                            EnvDescLst(0, cnt) = rs(5).Value
                        End If
                    End If
                    If Not IsDBNull(rs(6).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(6).Value
                        Else
                            EnvDescLst(0, cnt) = rs(6).Value
                        End If
                    End If
                Else
                    If PropField = "Roddage" Then
                        If IsDBNull(rs(4).Value) Then
                            ' A NULL Roddage column gives the formatted zero "0.00" instead of a
                            ' value based on length.
                            EnvDescLst(0, cnt) = Format(0.0, strFormat)
                        Else
                            ' Rod count is the clipped length times 1/16.5, so a length of 33.00
                            ' gives 2.00. It is derived from the length, not read from the column,
                            ' which only decides between this and 0.00 when NULL.
                            EnvDescLst(0, cnt) = Format((EnvStasLst(2, cnt) * 0.0606060606060606), strFormat)
                        End If
                    Else
                        If PropField = "Footage" Then
                            ' Footage is the clipped length itself; the Roddage column selected
                            ' for it is never read.
                            EnvDescLst(0, cnt) = Format(EnvStasLst(2, cnt), strFormat)
                        Else
                            ' OrElse stops before rs(4) is touched when no extra column was
                            ' selected, since the four-column query has no field at index 4.
                            If PropFields = "" OrElse IsDBNull(rs(4).Value) Then
                                EnvDescLst(0, cnt) = ""
                            Else
                                EnvDescLst(0, cnt) = rs(4).Value
                            End If
                        End If
                    End If
                End If
                cnt = cnt + 1
            ElseIf rs(0).Value >= stSta And rs(1).Value > endsta Then
                ' The first skip test already removed rows that start at or after endsta and end
                ' past it. A row here therefore always starts below endsta, and this check passes.
                If rs(0).Value <= endsta Then
                    ReDim Preserve EnvStasLst(2, cnt)
                    ReDim Preserve EnvEqStasLst(2, cnt)
                    ReDim Preserve EnvSlopeStasLst(2, cnt)
                    ReDim Preserve EnvDescLst(0, cnt)
                    EnvStasLst(0, cnt) = rs(0).Value
                    EnvStasLst(1, cnt) = endsta
                    ' For a range of 100..500 and a crossing at 450..650, the column becomes 450,
                    ' 500 and 50.
                    EnvStasLst(2, cnt) = Math.Abs(endsta - rs(0).Value)
                    EnvEqStasLst(0, cnt) = rs(2).Value
                    ' The caller's equation station for the range end stands in for the cut end,
                    ' so its length is EqEndSta minus the stored EQStation1.
                    EnvEqStasLst(1, cnt) = EqEndSta
                    EnvEqStasLst(2, cnt) = Math.Abs(EqEndSta - rs(2).Value)

                    If DataFlg = 1 Then
                        If IsDBNull(rs(4).Value) Then
                            EnvDescLst(0, cnt) = ""
                        Else
                            EnvDescLst(0, cnt) = rs(4).Value
                        End If
                        If Not IsDBNull(rs(5).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                            Else
                                EnvDescLst(0, cnt) = rs(5).Value
                            End If
                        End If
                    ElseIf DataFlg = 2 Then
                        If IsDBNull(rs(4).Value) Then
                            EnvDescLst(0, cnt) = ""
                        Else
                            EnvDescLst(0, cnt) = rs(4).Value
                        End If
                        If Not IsDBNull(rs(5).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                            Else
                                EnvDescLst(0, cnt) = rs(5).Value
                            End If
                        End If
                        If Not IsDBNull(rs(6).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(6).Value
                            Else
                                EnvDescLst(0, cnt) = rs(6).Value
                            End If
                        End If
                    Else
                        If PropField = "Roddage" Then
                            If IsDBNull(rs(4).Value) Then
                                EnvDescLst(0, cnt) = Format(0.0, strFormat)
                            Else
                                EnvDescLst(0, cnt) = Format((EnvStasLst(2, cnt) * 0.0606060606060606), strFormat)
                            End If
                        Else
                            If PropField = "Footage" Then
                                EnvDescLst(0, cnt) = Format(EnvStasLst(2, cnt), strFormat)
                            Else
                                If PropFields = "" OrElse IsDBNull(rs(4).Value) Then
                                    EnvDescLst(0, cnt) = ""
                                Else
                                    EnvDescLst(0, cnt) = rs(4).Value
                                End If
                            End If
                        End If
                    End If
                    cnt = cnt + 1
                End If
            ElseIf rs(0).Value < stSta And rs(1).Value <= endsta Then
                ' The second skip test already removed rows that end at or before stSta. A row
                ' here therefore ends after stSta, and this check passes.
                If stSta <= rs(1).Value Then
                    ReDim Preserve EnvStasLst(2, cnt)
                    ReDim Preserve EnvEqStasLst(2, cnt)
                    ReDim Preserve EnvSlopeStasLst(2, cnt)
                    ReDim Preserve EnvDescLst(0, cnt)
                    EnvStasLst(0, cnt) = stSta
                    EnvStasLst(1, cnt) = rs(1).Value
                    ' For a range of 100..500 and a crossing at 80..200, the column becomes 100,
                    ' 200 and 100.
                    EnvStasLst(2, cnt) = Math.Abs(rs(1).Value - stSta)

                    ' The caller's EqStSta stands in for the cut start, so the equation length is
                    ' the absolute difference between EQStation2 and EqStSta.
                    EnvEqStasLst(0, cnt) = EqStSta
                    EnvEqStasLst(1, cnt) = rs(3).Value
                    EnvEqStasLst(2, cnt) = Math.Abs(rs(3).Value - EqStSta)

                    If DataFlg = 1 Then
                        If IsDBNull(rs(4).Value) Then
                            EnvDescLst(0, cnt) = ""
                        Else
                            EnvDescLst(0, cnt) = rs(4).Value
                        End If
                        If Not IsDBNull(rs(5).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                            Else
                                EnvDescLst(0, cnt) = rs(5).Value
                            End If
                        End If
                    ElseIf DataFlg = 2 Then
                        If IsDBNull(rs(4).Value) Then
                            EnvDescLst(0, cnt) = ""
                        Else
                            EnvDescLst(0, cnt) = rs(4).Value
                        End If
                        If Not IsDBNull(rs(5).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                            Else
                                EnvDescLst(0, cnt) = rs(5).Value
                            End If
                        End If
                        If Not IsDBNull(rs(6).Value) Then
                            If EnvDescLst(0, cnt) <> "" Then
                                EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(6).Value
                            Else
                                EnvDescLst(0, cnt) = rs(6).Value
                            End If
                        End If
                    Else
                        If PropField = "Roddage" Then
                            If IsDBNull(rs(4).Value) Then
                                EnvDescLst(0, cnt) = Format(0.0, strFormat)
                            Else
                                EnvDescLst(0, cnt) = Format((EnvStasLst(2, cnt) * 0.0606060606060606), strFormat)
                            End If
                        Else
                            If PropField = "Footage" Then
                                EnvDescLst(0, cnt) = Format(EnvStasLst(2, cnt), strFormat)
                            Else
                                If PropFields = "" OrElse IsDBNull(rs(4).Value) Then
                                    EnvDescLst(0, cnt) = ""
                                Else
                                    EnvDescLst(0, cnt) = rs(4).Value
                                End If
                            End If
                        End If
                    End If
                    cnt = cnt + 1
                End If
            ElseIf rs(0).Value < stSta And rs(1).Value >= endsta Then
                ReDim Preserve EnvStasLst(2, cnt)
                ReDim Preserve EnvEqStasLst(2, cnt)
                ReDim Preserve EnvSlopeStasLst(2, cnt)
                ReDim Preserve EnvDescLst(0, cnt)
                EnvStasLst(0, cnt) = stSta
                EnvStasLst(1, cnt) = endsta
                ' For a range of 100..500 and a crossing at 50..700, the column becomes 100, 500
                ' and 400. The equation rows use EqStSta and EqEndSta for both ends.
                EnvStasLst(2, cnt) = Math.Abs(endsta - stSta)

                EnvEqStasLst(0, cnt) = EqStSta
                EnvEqStasLst(1, cnt) = EqEndSta
                EnvEqStasLst(2, cnt) = Math.Abs(EqEndSta - EqStSta)

                If DataFlg = 1 Then
                    If IsDBNull(rs(4).Value) Then
                        EnvDescLst(0, cnt) = ""
                    Else
                        EnvDescLst(0, cnt) = rs(4).Value
                    End If
                    If Not IsDBNull(rs(5).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                        Else
                            EnvDescLst(0, cnt) = rs(5).Value
                        End If
                    End If
                ElseIf DataFlg = 2 Then
                    If IsDBNull(rs(4).Value) Then
                        EnvDescLst(0, cnt) = ""
                    Else
                        EnvDescLst(0, cnt) = rs(4).Value
                    End If
                    If Not IsDBNull(rs(5).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(5).Value
                        Else
                            EnvDescLst(0, cnt) = rs(5).Value
                        End If
                    End If
                    If Not IsDBNull(rs(6).Value) Then
                        If EnvDescLst(0, cnt) <> "" Then
                            EnvDescLst(0, cnt) = EnvDescLst(0, cnt) & "," & rs(6).Value
                        Else
                            EnvDescLst(0, cnt) = rs(6).Value
                        End If
                    End If
                Else
                    If PropField = "Roddage" Then
                        If IsDBNull(rs(4).Value) Then
                            EnvDescLst(0, cnt) = Format(0.0, strFormat)
                        Else
                            EnvDescLst(0, cnt) = Format((EnvStasLst(2, cnt) * 0.0606060606060606), strFormat)
                        End If
                    Else
                        If PropField = "Footage" Then
                            EnvDescLst(0, cnt) = Format(EnvStasLst(2, cnt), strFormat)
                        Else
                            If PropFields = "" OrElse IsDBNull(rs(4).Value) Then
                                EnvDescLst(0, cnt) = ""
                            Else
                                EnvDescLst(0, cnt) = rs(4).Value
                            End If
                        End If
                    End If
                End If
                cnt = cnt + 1
            End If
            ' Each row is either skipped or stored in one column before the cursor advances, so a
            ' row never adds more than one crossing.
            rs.MoveNext()
        End While

        ' The connection is closed on the normal path too, since this call owns it.
        rs.Close()
        If adoCN.State = ObjectStateEnum.adStateOpen Then
            adoCN.Close()
        End If

        ' Clearing the references releases both ADODB objects before the count is returned.
        rs = Nothing
        adoCN = Nothing
        ' When rows exist but none overlap the range, this returns 0. EnvStasLst and EnvDescLst
        ' are then left as the single empty column set up at the start.
        Return cnt
errHandler:
        ' Resume Next keeps the cleanup from raising again when the recordset or connection never
        ' opened.
        On Error Resume Next

        rs.Close()
        If adoCN.State = ObjectStateEnum.adStateOpen Then
            adoCN.Close()
        End If
        ' The 0 is returned even when columns were written before the error, so callers must loop
        ' by the returned count, not by the array bounds.
        Return 0
    End Function

#End Region
End Class
