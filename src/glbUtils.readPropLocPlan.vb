Imports ADODB

Imports bsd_database_updates.dimensionType
Imports BSELicenseManagement
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils

    ''' <summary>
    ''' Fills PropStasLst and PropEqStasLst (start, end, length per row) and PropDescLst (one label
    ''' per row) for the parcels of alignID that fall within stSta..endsta. Returns the number of
    ''' rows stored. Any error returns 0.
    ''' </summary>
    Public Function readPropLocPlan(ByRef PropField As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer
        ' Any runtime error after this point jumps to Err_Renamed. That handler closes whatever is
        ' still open and returns 0. The same directive is set again a few lines below, which does
        ' not change this behaviour.
        On Error GoTo Err_Renamed
        Dim sSQL As String
        Dim sSelPropField As String
        ' Both ADODB objects are created fresh here and start closed. The state check before
        ' opening therefore finds the connection closed on entry.
        Dim conn As New ADODB.Connection
        Dim rs As New ADODB.Recordset
        On Error GoTo Err_Renamed
        Dim i As Integer
        Dim k As Integer
        ' This two-decimal format is used only for the Roddage labels. For example, 20 becomes
        ' "20.00" and 12.1212 becomes "12.12". Zero gives "0.00" because the last integer
        ' placeholder is a 0.
        Dim sAreaFormat2 As String = "#####0.00"
        ' The lists are reset on every call, but they keep one slot even when nothing matches.
        ' Callers must use the returned count, not the array bounds.
        ReDim PropStasLst(2, 0)
        ReDim PropEqStasLst(2, 0)

        ' k counts the extra selected columns after the first. Columns 0-4 are always the two
        ' stations, the two equation stations and roddage, so the chosen field(s) start at index
        ' 5.
        If PropField = "ParcelNo" Then
            ' The field name goes inside brackets in the SQL text. Each single-field choice adds
            ' exactly one column at index 5 and keeps k = 0. The two- and three-field choices add
            ' columns 5-6 or 5-7 and set k to 1 or 2 to match.
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "OwnerName" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "LinkedDoc" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "LinkField" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "Area" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "ExtraDesc" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "County" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "State" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "City" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "Section" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "Township" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "Range" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "City,State" Then
            sSelPropField = ", [Property].[City], [Property].[State]"
            k = 1
        ElseIf PropField = "Section,Township,Range" Then
            sSelPropField = ", [Property].[Section], [Property].[Township], [Property].[Range]"
            k = 2
        ElseIf PropField = "County,State" Then
            sSelPropField = ", [Property].[County], [Property].[State]"
            k = 1
        ElseIf PropField = "Volume,Page" Then
            sSelPropField = ", [Property].[Volume], [Property].[Page]"
            k = 1
        ElseIf PropField = "Survey,Abstract" Then
            sSelPropField = ", [Property].[Survey], [Property].[Abstract]"
            k = 1
        ElseIf PropField = "State" Then
            sSelPropField = ", [Property].[" & PropField & "]"
            k = 0
        ElseIf PropField = "Roddage" Then
            ' Roddage is taken from PropLocation, not Property, and this plan column is selected
            ' even when the slope query is chosen. Its value only decides between a computed label
            ' and "0.00".
            sSelPropField = ", [PropLocation].[" & PropField & "]"
            k = 0
        Else
            ' Any other PropField adds no column, so the query returns only columns 0-4.
            sSelPropField = ""
            k = 0
        End If
        ' PropDescLst has one column and grows by row, like the station lists, so description i
        ' belongs to station row i.
        ReDim PropDescLst(0, 0)
        ' GroupStaType 0 reads plan stations and roddage. Any other value reads the slope stations
        ' and slope roddage into the same column positions. Both queries sort by the first
        ' station, so rows come out in ascending start order.
        If GroupStaType = 0 Then
            ' Only parcels whose ShowPlanView is 1 or 3 are listed for plan view.
            sSQL = "select [PropLocation].[Station1], [PropLocation].[Station2], [PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[Roddage]" & sSelPropField & " from [Property] INNER JOIN [PropLocation] ON [Property].[PARCEL_ID] = [PropLocation].[PARCEL_ID] where [PropLocation].[AID] =" & alignID & " and (([Property].[ShowPlanView] = 1) or ([Property].[ShowPlanView] = 3)) order by [PropLocation].[Station1]"
        Else
            ' The slope query joins through the WHERE clause instead of INNER JOIN. Both forms
            ' match rows on PARCEL_ID and apply the same AID and ShowPlanView filters.
            sSQL = "select [PropLocation].[SlopeStation1], [PropLocation].[SlopeStation2], [PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[SlopeRoddage]" & sSelPropField & " from [PropLocation], [Property] where [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] and [PropLocation].[AID] =" & alignID & " and (([Property].[ShowPlanView] = 1) or ([Property].[ShowPlanView] = 3)) order by [PropLocation].[SlopeStation1]"
        End If

        ' State 0 is adStateClosed, and DwgDB is used as the connection string.
        If conn.State = 0 Then conn.Open(DwgDB)
        ' Fields are read by position below, so the column order in both SELECT lists must stay
        ' fixed. Columns 0-1 are the stations, 2-3 the equation stations, 4 the roddage, and 5
        ' onward the selected description fields.
        rs.Open(sSQL, conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' On an empty result, MoveFirst raises an error. Control then goes to the handler, and the
        ' function returns 0.
        rs.MoveFirst()
        ' i is both the index of the next row to store and, at the end, the count that is
        ' returned.
        i = 0
        ' Each row falls into at most one branch of the chain below. The first two branches are
        ' empty and only drop the row; a row matching none of the branches is also left out.
        Do While rs.EOF = False
            ' Each parcel is compared with the range stSta..endsta. Parcels that start at or after
            ' endsta and end past it are dropped. Parcels that end at or before stSta are dropped.
            ' The remaining branches copy or clip the parcel's stations to the range.
            If (rs(0).Value >= endsta) And (rs(1).Value > endsta) Then
            ElseIf (rs(0).Value < stSta) And (rs(1).Value <= stSta) Then
            ElseIf (rs(0).Value >= stSta) And (endsta >= rs(1).Value) Then
                ' ReDim Preserve can only grow the last dimension. That is why each list is
                ' indexed as (column, row).
                ReDim Preserve PropStasLst(2, i)
                ' All three lists are grown together at the same index, so they always keep the
                ' same number of rows.
                ReDim Preserve PropEqStasLst(2, i)
                ReDim Preserve PropDescLst(0, i)
                ' The parcel lies wholly inside the range, so its own stations are stored
                ' unchanged. For example, 1200..1530 in range 1000..2000 gives 1200, 1530 and 330.
                PropStasLst(0, i) = rs(0).Value
                PropStasLst(1, i) = rs(1).Value
                PropStasLst(2, i) = Math.Abs(rs(1).Value - rs(0).Value)

                ' The equation columns get their own length, EQStation2 minus EQStation1,
                ' independent of the plain station length above.
                PropEqStasLst(0, i) = rs(2).Value
                PropEqStasLst(1, i) = rs(3).Value
                PropEqStasLst(2, i) = Math.Abs(rs(3).Value - rs(2).Value)

                ' k is the number of extra description columns beyond the first. Non-null values
                ' from rs(5) onward are joined with commas, skipping nulls with no doubled comma.
                ' For example, Section 12, a null Township and Range 4 give "12,4".
                If k = 1 Then
                    ' With k = 1 only rs(5) and rs(6) are joined. A null first value with "B"
                    ' second gives "B" with no leading comma. Both null give an empty string.
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If

                    If IsDBNull(rs(6).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                        Else
                            PropDescLst(0, i) = rs(6).Value
                        End If
                    End If
                ElseIf k = 2 Then
                    ' With k = 2 the third column rs(7) is appended by the same rule, so three
                    ' non-null values a, b and c give "a,b,c".
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If

                    If IsDBNull(rs(6).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                        Else
                            PropDescLst(0, i) = rs(6).Value
                        End If
                    End If

                    If IsDBNull(rs(7).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(7).Value
                        Else
                            PropDescLst(0, i) = rs(7).Value
                        End If
                    End If

                ElseIf PropField = "Roddage" Then
                    If IsDBNull(rs(5).Value) Then
                        ' A null roddage column gives "0.00" instead of a computed length.
                        PropDescLst(0, i) = Format(0.0, sAreaFormat2)
                    Else
                        ' The factor is 1/16.5, so the clipped station length in feet becomes rods
                        ' (one rod is 16.5 feet). For example, 330 ft × 0.0606 gives "20.00". The
                        ' stored Roddage value only chooses between this and 0.00.
                        PropDescLst(0, i) = Format(PropStasLst(2, i) * 0.0606060606060606, sAreaFormat2)
                    End If
                Else
                    ' A single field is copied exactly as read. Area and other numbers are not
                    ' formatted here, and only a null becomes an empty string.
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If
                End If
                ' i counts only the rows actually stored. Skipped parcels leave no gap in the
                ' lists.
                i = i + 1
            ElseIf (rs(0).Value >= stSta) And (endsta < rs(1).Value) Then
                ' The parcel starts inside the range and runs past endsta, so its end is clipped.
                ' For example, 1800..2400 in range 1000..2000 is stored as 1800, 2000 and 200.
                If rs(0).Value <= endsta Then
                    ReDim Preserve PropStasLst(2, i)
                    ReDim Preserve PropEqStasLst(2, i)
                    ReDim Preserve PropDescLst(0, i)
                    PropStasLst(0, i) = rs(0).Value
                    ' readPropLocBySht keeps the parcel's own end station in column 1. This list
                    ' stores the clipped end instead, so callers see only the part inside the
                    ' range.
                    PropStasLst(1, i) = endsta
                    PropStasLst(2, i) = Math.Abs(endsta - rs(0).Value)

                    PropEqStasLst(0, i) = rs(2).Value
                    ' The caller's endeqsta takes the place of the equation end, and the equation
                    ' length is measured from EQStation1 to it.
                    PropEqStasLst(1, i) = endeqsta
                    PropEqStasLst(2, i) = Math.Abs(endeqsta - rs(2).Value)
                    If k = 1 Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If

                        If IsDBNull(rs(6).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                            Else
                                PropDescLst(0, i) = rs(6).Value
                            End If
                        End If
                    ElseIf k = 2 Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If

                        If IsDBNull(rs(6).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                            Else
                                PropDescLst(0, i) = rs(6).Value
                            End If
                        End If

                        If IsDBNull(rs(7).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(7).Value
                            Else
                                PropDescLst(0, i) = rs(7).Value
                            End If
                        End If

                    ElseIf PropField = "Roddage" Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = Format(0.0, sAreaFormat2)
                        Else
                            ' Roddage here uses the clipped length, so the 200-foot example above
                            ' gives "12.12".
                            PropDescLst(0, i) = Format(PropStasLst(2, i) * 0.0606060606060606, sAreaFormat2)
                        End If
                    Else
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If
                    End If
                    i = i + 1
                End If
            ElseIf (rs(0).Value < stSta) And (endsta >= rs(1).Value) Then
                ' The parcel begins before stSta and ends inside the range, so the start is
                ' clipped. For example, 500..1500 in range 1000..2000 is stored as 1000, 1500 and
                ' 500. A parcel ending exactly at or before stSta was already dropped by the
                ' second branch.
                If stSta <= rs(1).Value Then
                    ReDim Preserve PropStasLst(2, i)
                    ReDim Preserve PropEqStasLst(2, i)
                    ReDim Preserve PropDescLst(0, i)
                    PropStasLst(0, i) = stSta
                    PropStasLst(1, i) = rs(1).Value
                    PropStasLst(2, i) = Math.Abs(rs(1).Value - stSta)

                    ' StEqSta takes the place of the equation start in the same way, and the
                    ' equation length runs from it to EQStation2.
                    PropEqStasLst(0, i) = StEqSta
                    PropEqStasLst(1, i) = rs(3).Value
                    PropEqStasLst(2, i) = Math.Abs(rs(3).Value - StEqSta)

                    If k = 1 Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If

                        If IsDBNull(rs(6).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                            Else
                                PropDescLst(0, i) = rs(6).Value
                            End If
                        End If
                    ElseIf k = 2 Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If

                        If IsDBNull(rs(6).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                            Else
                                PropDescLst(0, i) = rs(6).Value
                            End If
                        End If

                        If IsDBNull(rs(7).Value) = False Then
                            If PropDescLst(0, i) <> "" Then
                                PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(7).Value
                            Else
                                PropDescLst(0, i) = rs(7).Value
                            End If
                        End If
                    ElseIf PropField = "Roddage" Then
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = Format(0.0, sAreaFormat2)
                        Else
                            PropDescLst(0, i) = Format(PropStasLst(2, i) * 0.0606060606060606, sAreaFormat2)
                        End If
                    Else
                        If IsDBNull(rs(5).Value) Then
                            PropDescLst(0, i) = ""
                        Else
                            PropDescLst(0, i) = rs(5).Value
                        End If
                    End If
                    i = i + 1
                End If
            ElseIf (rs(0).Value < stSta) And (endsta <= rs(1).Value) Then
                ' The parcel covers the whole range, so both ends are clipped. For example,
                ' 500..2500 in range 1000..2000 is stored as 1000, 2000 and 1000, and a Roddage
                ' label would read "60.61".
                ReDim Preserve PropStasLst(2, i)
                ReDim Preserve PropEqStasLst(2, i)
                ReDim Preserve PropDescLst(0, i)
                PropStasLst(0, i) = stSta
                PropStasLst(1, i) = endsta
                PropStasLst(2, i) = Math.Abs(endsta - stSta)

                PropEqStasLst(0, i) = StEqSta
                PropEqStasLst(1, i) = endeqsta
                ' This equation length is computed from stSta and endsta, not from StEqSta and
                ' endeqsta. It therefore equals the station length in PropStasLst(2, i).
                PropEqStasLst(2, i) = Math.Abs(endsta - stSta)

                If k = 1 Then
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If

                    If IsDBNull(rs(6).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                        Else
                            PropDescLst(0, i) = rs(6).Value
                        End If
                    End If
                ElseIf k = 2 Then
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If

                    If IsDBNull(rs(6).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(6).Value
                        Else
                            PropDescLst(0, i) = rs(6).Value
                        End If
                    End If

                    If IsDBNull(rs(7).Value) = False Then
                        If PropDescLst(0, i) <> "" Then
                            PropDescLst(0, i) = PropDescLst(0, i) & "," & rs(7).Value
                        Else
                            PropDescLst(0, i) = rs(7).Value
                        End If
                    End If
                ElseIf PropField = "Roddage" Then
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = Format(0.0, sAreaFormat2)
                    Else
                        PropDescLst(0, i) = Format(PropStasLst(2, i) * 0.0606060606060606, sAreaFormat2)
                    End If
                Else
                    If IsDBNull(rs(5).Value) Then
                        PropDescLst(0, i) = ""
                    Else
                        PropDescLst(0, i) = rs(5).Value
                    End If
                End If
                i = i + 1
            End If

            ' MoveNext runs for every row, whether it was stored or dropped, so the loop visits
            ' each queried parcel once.
            rs.MoveNext()
        Loop
        ' The recordset is closed before the connection, and i is returned as the number of rows
        ' stored. For example, three matching parcels return 3, with rows 0 through 2 filled.
        rs.Close()
        conn.Close()
        readPropLocPlan = i
        Exit Function
' Every failure returns 0, the same as finding no parcels. Lists may be left partly filled up to
' the failing row.
Err_Renamed:
        ' Resume Next keeps a failing Close from re-entering this handler, so cleanup always
        ' reaches the return of 0.
        On Error Resume Next
        If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
        readPropLocPlan = 0
        Exit Function
    End Function

End Class
