Imports ADODB

Partial Public Class glbUtils

    ''' <summary>
    ''' Fills PropStasLst, PropEqStasLst and PropSlopeStasLst with start, end and length for each
    ''' stretch of alignment alignID that overlaps stSta to endsta, fills PropDescLst with its
    ''' label, and returns the number of entries. It returns 0 when nothing overlaps and also on any
    ''' error.
    ''' </summary>
    Public Function readPropLoc_Old(ByRef PropField As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer

        ' Any runtime error jumps to ErrorHandle, so the caller gets 0 and cannot tell a failure
        ' from an empty result.
        On Error GoTo ErrorHandle
        Dim txtStr As String, Sql As String, groupingfld As String, seltxt As String
        Dim conStr As String, staempty As Double
        ' Both ADODB objects are created here and closed on both exit paths below. bsd is used
        ' only to read the two precision settings.
        Dim sqlCon As New ADODB.Connection, sqlRec As New ADODB.Recordset, bsd As BSD_Settings = US
        ' counter is both the index of the next entry to write and the count returned at the end.
        ' i serves only as the loop variable while the format patterns are built.
        Dim i As Integer = -1, counter As Integer = 0, distfld As String, distdecimal As Double
        ' startsinglestaval and endsinglestaval hold the station pair tested against the range for
        ' the current record. staprec and eqstaprec are the Format patterns used for zero labels
        ' and length labels.
        Dim fstsinglesta As Boolean = True, startsinglestaval As Double, endsinglestaval As Double, staprec As String, eqstaprec As String, roddageprec As Short
        distdecimal = bsd.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        ' roddageprec sets two things: the digits station values are rounded to before a length is
        ' computed, and the decimals in eqstaprec.
        roddageprec = bsd.GetSettings("AlignmentDB", "PropertyBand", "RoddagePrec", "2", "<DEFAULT>", "<NA>")
        On Error GoTo ErrorHandle
        ' staprecision sets the zero-label pattern staprec. With staprecision 0 it is "#####0".
        ' With staprecision 2 it becomes "####0.00".
        If staprecision = 0 Then
            ' With staprecision 0 both patterns have six digit positions and no decimal part, so
            ' Format(0, "#####0") yields "0".
            staprec = "#####0"
            eqstaprec = "#####0"
        Else
            ' With a positive precision both patterns start one digit position shorter, and the
            ' decimal part is appended below. A negative staprecision also lands here, and then no
            ' dot or zeros are added to staprec.
            staprec = "####0"
            eqstaprec = "####0"
        End If
        If staprecision > 0 Then staprec = staprec & "."
        ' The loop adds one zero per decimal place and does nothing when staprecision is 0 or
        ' below, so staprec never ends in a bare dot.
        For i = 1 To staprecision
            staprec = staprec & "0"
        Next i
        ' eqstaprec formats the computed length labels. With roddageprec 2 and staprecision above
        ' 0 it becomes "####0.00".
        If roddageprec > 0 Then eqstaprec = eqstaprec & "."
        ' With roddageprec 2 and staprecision 0 this gives "#####0.00". With roddageprec 0 no dot
        ' is added and length labels print as whole numbers.
        For i = 1 To roddageprec
            eqstaprec = eqstaprec & "0"
        Next i
        ' In each array, first index 0 is start, 1 is end and 2 is length. The entry index is the
        ' last dimension because ReDim Preserve can only grow the last one. After this reset,
        ' index 0 exists even when the function returns 0.
        ReDim PropStasLst(2, 0), PropEqStasLst(2, 0), PropSlopeStasLst(2, 0)
        ' Each branch picks the label columns added after the seven fixed columns, so labels
        ' always begin at Fields(7). staempty is the number of extra label columns beyond the
        ' first: 1 means Fields(7) and Fields(8), 2 means Fields(7) through Fields(9).
        If PropField = "ParcelNo" Then
            ' The leading comma lets groupingfld be appended straight after the seven fixed
            ' columns of the select list. The bracketed name is PropField itself, which at this
            ' point equals the literal just tested.
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "OwnerName" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "LinkedDoc" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "LinkField" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Area" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "ExtraDesc" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "County" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "State" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "City" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Section" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Township" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Range" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "City,State" Then
            ' Two label columns come back, City as Fields(7) and State as Fields(8), and the label
            ' step below joins them into one text such as "Dallas,TX".
            groupingfld = ", [Property].[" & "City" & "], " & "[Property].[" & "State" & "]"
            staempty = 1
        ElseIf PropField = "Section,Township,Range" Then
            ' Three label columns come back, Section, Township and Range, as Fields(7) to
            ' Fields(9), which is why staempty is 2 here.
            groupingfld = ", [Property].[" & "Section" & "], " & "[Property].[" & "Township" & "], " & "[Property].[" & "Range" & "]"
            staempty = 2
        ElseIf PropField = "County,State" Then
            groupingfld = ", [Property].[" & "County" & "], " & "[Property].[" & "State" & "]"
            staempty = 1
        ElseIf PropField = "Volume,Page" Then
            ' Volume,Page and Survey,Abstract use the same two-column join as City,State, with the
            ' first column as Fields(7) and the second as Fields(8).
            groupingfld = ", [Property].[" & "Volume" & "], " & "[Property].[" & "Page" & "]"
            staempty = 1
        ElseIf PropField = "Survey,Abstract" Then
            groupingfld = ", [Property].[" & "Survey" & "], " & "[Property].[" & "Abstract" & "]"
            staempty = 1
        ElseIf PropField = "State" Then
            groupingfld = ", [Property].[" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Roddage" Then
            ' The four length options read DisplayRoddage only to test it for null. The label they
            ' print is computed from the stretch length.
            groupingfld = ", [PropLocation].[Display" & PropField & "]"
            staempty = 0
        ElseIf PropField = "Slope Roddage" Then
            ' Slope Roddage and the two distance options select the same DisplayRoddage column as
            ' Roddage. They differ only in which length array the label reads and whether that
            ' length is scaled.
            groupingfld = ", [PropLocation].[DisplayRoddage]"
            staempty = 0
        ElseIf PropField = "Linear Distance" Then
            groupingfld = ", [PropLocation].[DisplayRoddage]"
            staempty = 0
        ElseIf PropField = "Slope Distance" Then
            groupingfld = ", [PropLocation].[DisplayRoddage]"
            staempty = 0
        Else
            ' An unrecognised PropField adds no column. The label step then reads Fields(7), which
            ' raises an error as soon as a record overlaps the range, and the function returns 0.
            groupingfld = ""
            staempty = 0
        End If
        ' PropDescLst holds one label per entry in its last dimension, matching the entry index of
        ' the three station arrays, so all four are grown together below.
        ReDim PropDescLst(0, 0)
        ' The code below reads fields by index, so this column order must be kept. The WHERE tests
        ' on Property.ShowPlanView also drop PropLocation rows that have no matching Property,
        ' because NULL <> 2 is never true. Rows come sorted by EQStation1, and the gap check
        ' depends on that order.
        Sql = "select [PropLocation].[Station1], [PropLocation].[Station2], [PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[displayRoddage], [PropLocation].[SlopeStation1], [PropLocation].[SlopeStation2]" & groupingfld &
                " from [PropLocation] LEFT Join [Property] ON [Property].[PARCEL_ID] = [PropLocation].[PARCEL_ID] where [PropLocation].[AID] =" & alignID &
              " and ([Property].[ShowPlanView] <> 2) and ([Property].[ShowPlanView] <> 3)" &
              " order by [PropLocation].[EQStation1]"
        ' DwgDB supplies the connection string. The connection was just created, so it is opened
        ' here for this one query and closed before the method returns.
        If sqlCon.State = ObjectStateEnum.adStateClosed Then sqlCon.Open(DwgDB)
        ' A keyset cursor supports the MovePrevious used to revisit a record, and it reports a
        ' real RecordCount.
        sqlRec.Open(Sql, sqlCon, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' When the query returns no rows, EOF is already true, the loop body never runs, and the
        ' function returns 0 with the arrays as reset above.
        If sqlRec.RecordCount > 0 Then sqlRec.MoveFirst()
        ' Each pass handles one record, or the same record a second time after a gap filler.
        ' counter grows by one for every entry written, filler or not.
        While sqlRec.EOF = False
            ' GroupStaType only chooses which station pair is tested against the range: 0 for
            ' plain stations, 1 for equation stations. The stored values come from fixed columns
            ' either way.
            If GroupStaType = 0 Then
                ' Fields(0) and Fields(1) are Station1 and Station2, in the order fixed by the
                ' select list.
                startsinglestaval = sqlRec.Fields(0).Value
                endsinglestaval = sqlRec.Fields(1).Value
            ElseIf GroupStaType = 1 Then
                ' Any GroupStaType other than 0 or 1 leaves the pair unchanged from the previous
                ' record, or at 0 on the first record, because both variables are declared outside
                ' the loop.
                startsinglestaval = sqlRec.Fields(2).Value
                endsinglestaval = sqlRec.Fields(3).Value
            End If
            ' Set when this pass writes a gap filler and rewinds. For single-column labels the
            ' filler then gets a blank label.
            Dim prevrecinc As Boolean = False
            ' These two tests skip records lying wholly after endsta or wholly before stSta. A
            ' record starting exactly at endsta and ending past it is skipped. So is one ending
            ' exactly at stSta.
            If startsinglestaval >= endsta And endsinglestaval > endsta Then
            ElseIf startsinglestaval < stSta And endsinglestaval <= stSta Then
            Else
                ' The record lies fully inside the range, so its stations are copied without
                ' clipping.
                If startsinglestaval >= stSta And endsta >= endsinglestaval Then
                    ' ReDim Preserve grows all four arrays to counter + 1 entries and keeps what
                    ' earlier passes wrote. On the first entry counter is 0, so the size stays as
                    ' reset.
                    ReDim Preserve PropStasLst(2, counter), PropEqStasLst(2, counter), PropSlopeStasLst(2, counter), PropDescLst(0, counter)
                    ' The first entry has nothing before it, so no gap check is made and the
                    ' record is copied directly in the Else branch further down.
                    If counter > 0 Then
                        ' This is the gap check against the previous entry's end. Math.Round with
                        ' no digits rounds to whole units, so a filler is written only when the
                        ' rounded values differ. For example, an end of 100.4 and a start of 100.6
                        ' round to 100 and 101 and produce a filler. An end of 100.6 and a start
                        ' of 101.4 both round to 101 and produce none.
                        If startsinglestaval > PropStasLst(1, counter - 1) And Math.Round(sqlRec.Fields(0).Value) - Math.Round(PropStasLst(1, counter - 1)) > 0.001 Then
                            ' The filler runs from the previous entry's end to this record's
                            ' start, for all three station kinds.
                            PropStasLst(0, counter) = PropStasLst(1, counter - 1)
                            ' The filler's end is this record's Station1 even when GroupStaType is
                            ' 1, so the filler closes exactly where the record's own entry will
                            ' start on the next pass.
                            PropStasLst(1, counter) = sqlRec.Fields(0).Value
                            ' The filler length is rounded like any other. A previous end of 100.4
                            ' and a start of 100.6 at roddageprec 2 give 100.60 - 100.40 = 0.2.
                            PropStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(0).Value, roddageprec) - Math.Round(PropStasLst(1, counter - 1), roddageprec))
                            PropEqStasLst(0, counter) = PropEqStasLst(1, counter - 1)
                            PropEqStasLst(1, counter) = sqlRec.Fields(2).Value
                            PropEqStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(2).Value, roddageprec) - Math.Round(PropEqStasLst(1, counter - 1), roddageprec))
                            PropSlopeStasLst(0, counter) = PropSlopeStasLst(1, counter - 1)
                            PropSlopeStasLst(1, counter) = sqlRec.Fields(5).Value
                            PropSlopeStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(5).Value, roddageprec) - Math.Round(PropSlopeStasLst(1, counter - 1), roddageprec))
                            ' This marks the entry as a filler. When the same record is revisited,
                            ' its Station1 equals the filler's end, so the rounded difference is
                            ' 0. No second filler is then made, and the loop cannot rewind on the
                            ' same record forever.
                            prevrecinc = True
                            ' Rewinding makes the MoveNext at the bottom land on this same record
                            ' again. That record then gets its own entry on the next pass, after
                            ' the filler.
                            sqlRec.MovePrevious()
                        Else
                            ' In the no-gap case the record gets its own entry. Its stations are
                            ' copied unclipped, and each length is rounded as in the example
                            ' below.
                            PropStasLst(0, counter) = sqlRec.Fields(0).Value
                            PropStasLst(1, counter) = sqlRec.Fields(1).Value
                            ' Both ends are rounded to roddageprec before subtracting. With
                            ' roddageprec 2, 1234.567 and 1000.001 give 1234.57 - 1000.00 =
                            ' 234.57.
                            PropStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(1).Value, roddageprec) - Math.Round(sqlRec.Fields(0).Value, roddageprec))
                            ' Fields(2) and Fields(3) are EQStation1 and EQStation2, giving the
                            ' equation-station start and end, rounded the same way before
                            ' subtracting.
                            PropEqStasLst(0, counter) = sqlRec.Fields(2).Value
                            PropEqStasLst(1, counter) = sqlRec.Fields(3).Value
                            PropEqStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(3).Value, roddageprec) - Math.Round(sqlRec.Fields(2).Value, roddageprec))
                            ' Fields(5) and Fields(6) are SlopeStation1 and SlopeStation2, and
                            ' they fill the slope array the Slope Roddage and Slope Distance
                            ' labels read.
                            PropSlopeStasLst(0, counter) = sqlRec.Fields(5).Value
                            PropSlopeStasLst(1, counter) = sqlRec.Fields(6).Value
                            PropSlopeStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(6).Value, roddageprec) - Math.Round(sqlRec.Fields(5).Value, roddageprec))
                        End If
                    Else
                        ' For the first entry, at counter 0, the record is copied exactly like a
                        ' gapless one, because no filler is possible yet.
                        PropStasLst(0, counter) = sqlRec.Fields(0).Value
                        PropStasLst(1, counter) = sqlRec.Fields(1).Value
                        PropStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(1).Value, roddageprec) - Math.Round(sqlRec.Fields(0).Value, roddageprec))
                        PropEqStasLst(0, counter) = sqlRec.Fields(2).Value
                        PropEqStasLst(1, counter) = sqlRec.Fields(3).Value
                        PropEqStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(3).Value, roddageprec) - Math.Round(sqlRec.Fields(2).Value, roddageprec))
                        PropSlopeStasLst(0, counter) = sqlRec.Fields(5).Value
                        PropSlopeStasLst(1, counter) = sqlRec.Fields(6).Value
                        PropSlopeStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(6).Value, roddageprec) - Math.Round(sqlRec.Fields(5).Value, roddageprec))
                    End If
                    ' Multi-column labels join the non-null parts with commas and skip nulls. For
                    ' example "12", null and "4W" give "12,4W", and all nulls give "".
                    If staempty = 1 Then
                        ' These branches do not look at prevrecinc, so a gap filler receives the
                        ' same joined label as the record that follows it.
                        If IsDBNull(sqlRec.Fields(7).Value) Then
                            PropDescLst(0, counter) = ""
                        Else
                            PropDescLst(0, counter) = sqlRec.Fields(7).Value
                        End If
                        ' The second column is appended after a comma only when the label so far
                        ' is not empty. This keeps a null first column from leaving a leading
                        ' comma.
                        If Not IsDBNull(sqlRec.Fields(8).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(8).Value
                            End If
                        End If
                    ElseIf staempty = 2 Then
                        ' The same joining runs over three columns. With Section null, Township
                        ' "5N" and Range "3E", the label is "5N,3E".
                        If IsDBNull(sqlRec.Fields(7).Value) Then
                            PropDescLst(0, counter) = ""
                        Else
                            PropDescLst(0, counter) = sqlRec.Fields(7).Value
                        End If
                        If Not IsDBNull(sqlRec.Fields(8).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(8).Value
                            End If
                        End If
                        If Not IsDBNull(sqlRec.Fields(9).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(9).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(9).Value
                            End If
                        End If
                    Else
                        ' Only single-column labels reach here. A filler gets "" whatever
                        ' PropField is, and that includes the four length options.
                        If prevrecinc = True Then
                            PropDescLst(0, counter) = ""
                        ElseIf PropField = "Roddage" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                ' A null DisplayRoddage yields the zero label from staprec instead
                                ' of a computed length. That label is "0" with staprecision 0 and
                                ' "0.00" with staprecision 2.
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                ' The label is the stored length, already rounded to roddageprec,
                                ' times a fixed factor, formatted with eqstaprec. A length of 100
                                ' gives 6.0606..., which prints as "6.06" with roddageprec 2.
                                PropDescLst(0, counter) = Format(PropStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                            End If
                        ElseIf PropField = "Slope Roddage" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                ' This works like Roddage but scales the slope-station length from
                                ' PropSlopeStasLst rather than the plain-station length.
                                PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                            End If
                        ElseIf PropField = "Linear Distance" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                ' The length itself is printed unscaled. With roddageprec 2, a
                                ' length of 234.57 prints as "234.57".
                                PropDescLst(0, counter) = Format(PropStasLst(2, counter), eqstaprec)
                            End If
                        ElseIf PropField = "Slope Distance" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter), eqstaprec)
                            End If
                        Else
                            ' Plain single-column label, where null becomes "".
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                        End If
                    End If
                    ' This runs for both a real entry and a filler, so counter always equals the
                    ' number of entries written so far.
                    counter = counter + 1
                ElseIf startsinglestaval >= stSta And endsta < endsinglestaval Then
                    ' Here the record begins at or after stSta and runs past endsta, so it crosses
                    ' the end of the range and is kept.
                    If startsinglestaval <= endsta Then
                        ReDim Preserve PropStasLst(2, counter), PropEqStasLst(2, counter), PropSlopeStasLst(2, counter), PropDescLst(0, counter)
                        If counter > 0 Then
                            ' This is the same gap filler and rewind as in the fully-inside case.
                            If startsinglestaval > PropStasLst(1, counter - 1) And Math.Round(sqlRec.Fields(0).Value) - Math.Round(PropStasLst(1, counter - 1)) > 0.001 Then
                                PropStasLst(0, counter) = PropStasLst(1, counter - 1)
                                PropStasLst(1, counter) = sqlRec.Fields(0).Value
                                PropStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(0).Value, roddageprec) - Math.Round(PropStasLst(1, counter - 1), roddageprec))
                                PropEqStasLst(0, counter) = PropEqStasLst(1, counter - 1)
                                PropEqStasLst(1, counter) = sqlRec.Fields(2).Value
                                PropEqStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(2).Value, roddageprec) - Math.Round(PropEqStasLst(1, counter - 1), roddageprec))
                                PropSlopeStasLst(0, counter) = PropSlopeStasLst(1, counter - 1)
                                PropSlopeStasLst(1, counter) = sqlRec.Fields(5).Value
                                PropSlopeStasLst(2, counter) = Math.Abs(Math.Round(sqlRec.Fields(5).Value, roddageprec) - Math.Round(PropSlopeStasLst(1, counter - 1), roddageprec))
                                prevrecinc = True
                                sqlRec.MovePrevious()
                            Else
                                PropStasLst(0, counter) = sqlRec.Fields(0).Value
                                ' The plain end is clipped to endsta. A record from 1234.567 to
                                ' 1600 with endsta 1500 gets an entry from 1234.567 to 1500.
                                PropStasLst(1, counter) = endsta
                                ' Only the record start is rounded here, and the clipped end is
                                ' used as passed. With endsta 1500 and a start of 1234.567 at
                                ' roddageprec 2, the length is 1500 - 1234.57 = 265.43.
                                PropStasLst(2, counter) = Math.Abs(endsta - Math.Round(sqlRec.Fields(0).Value, roddageprec))
                                PropEqStasLst(0, counter) = sqlRec.Fields(2).Value
                                ' The equation end is clipped to endeqsta, the caller's equation
                                ' station for the range end, rather than being read from the
                                ' record.
                                PropEqStasLst(1, counter) = endeqsta
                                PropEqStasLst(2, counter) = Math.Abs(endeqsta - Math.Round(sqlRec.Fields(2).Value, roddageprec))
                                PropSlopeStasLst(0, counter) = sqlRec.Fields(5).Value
                                ' The slope end is also set to endeqsta, because no separate slope
                                ' bound is passed in. Its length is measured from the rounded
                                ' SlopeStation1.
                                PropSlopeStasLst(1, counter) = endeqsta
                                PropSlopeStasLst(2, counter) = Math.Abs(endeqsta - Math.Round(sqlRec.Fields(5).Value, roddageprec))
                            End If
                        Else
                            ' The first entry in this case is clipped the same way as in the
                            ' no-gap branch above, because no earlier entry exists to compare
                            ' against.
                            PropStasLst(0, counter) = sqlRec.Fields(0).Value
                            PropStasLst(1, counter) = endsta
                            PropStasLst(2, counter) = Math.Abs(endsta - Math.Round(sqlRec.Fields(0).Value, roddageprec))
                            PropEqStasLst(0, counter) = sqlRec.Fields(2).Value
                            PropEqStasLst(1, counter) = endeqsta
                            PropEqStasLst(2, counter) = Math.Abs(endeqsta - Math.Round(sqlRec.Fields(2).Value, roddageprec))
                            PropSlopeStasLst(0, counter) = sqlRec.Fields(5).Value
                            PropSlopeStasLst(1, counter) = endeqsta
                            PropSlopeStasLst(2, counter) = Math.Abs(endeqsta - Math.Round(sqlRec.Fields(5).Value, roddageprec))
                        End If
                        ' Label building repeats the fully-inside case and reads the same
                        ' Fields(7) to Fields(9) of this record.
                        If staempty = 1 Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                            If Not IsDBNull(sqlRec.Fields(8).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(8).Value
                                End If
                            End If
                        ElseIf staempty = 2 Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                            If Not IsDBNull(sqlRec.Fields(8).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(8).Value
                                End If
                            End If
                            If Not IsDBNull(sqlRec.Fields(9).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(9).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(9).Value
                                End If
                            End If
                        Else
                            ' A filler written in this pass gets a blank single-column label, as
                            ' in the fully-inside case.
                            If prevrecinc = True Then
                                PropDescLst(0, counter) = ""
                            ElseIf PropField = "Roddage" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                                End If
                            ElseIf PropField = "Slope Roddage" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                                End If
                            ElseIf PropField = "Linear Distance" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropStasLst(2, counter), eqstaprec)
                                End If
                            ElseIf PropField = "Slope Distance" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter), eqstaprec)
                                End If
                            Else
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = ""
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(7).Value
                                End If
                            End If
                        End If
                        counter = counter + 1
                    End If
                ElseIf startsinglestaval < stSta And endsta >= endsinglestaval Then
                    If stSta <= endsinglestaval Then
                        ReDim Preserve PropStasLst(2, counter), PropEqStasLst(2, counter), PropSlopeStasLst(2, counter), PropDescLst(0, counter)
                        ' The start is clipped to stSta, and the lengths in this case are not
                        ' rounded. With stSta 1000 and Station2 1234.567, the length is 234.567.
                        PropStasLst(0, counter) = stSta
                        PropStasLst(1, counter) = sqlRec.Fields(1).Value
                        PropStasLst(2, counter) = Math.Abs(sqlRec.Fields(1).Value - stSta)
                        ' The equation start is the caller's StEqSta, matching the clipped plain
                        ' start.
                        PropEqStasLst(0, counter) = StEqSta
                        PropEqStasLst(1, counter) = sqlRec.Fields(3).Value
                        PropEqStasLst(2, counter) = Math.Abs(sqlRec.Fields(3).Value - StEqSta)
                        ' The slope start also uses StEqSta, and the slope length is SlopeStation2
                        ' minus it.
                        PropSlopeStasLst(0, counter) = StEqSta
                        PropSlopeStasLst(1, counter) = sqlRec.Fields(6).Value
                        PropSlopeStasLst(2, counter) = Math.Abs(sqlRec.Fields(6).Value - StEqSta)
                        ' Labels follow the same rules as the other cases and are taken from this
                        ' record's fields. A length label uses the unrounded clipped length
                        ' computed just above.
                        If staempty = 1 Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                            If Not IsDBNull(sqlRec.Fields(8).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(8).Value
                                End If
                            End If
                        ElseIf staempty = 2 Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                            If Not IsDBNull(sqlRec.Fields(8).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(8).Value
                                End If
                            End If
                            If Not IsDBNull(sqlRec.Fields(9).Value) Then
                                If PropDescLst(0, counter) <> "" Then
                                    PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(9).Value
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(9).Value
                                End If
                            End If
                        Else
                            ' This case never writes a gap filler, so prevrecinc is not consulted.
                            If PropField = "Roddage" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                                End If
                            ElseIf PropField = "Slope Roddage" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                                End If
                            ElseIf PropField = "Linear Distance" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropStasLst(2, counter), eqstaprec)
                                End If
                            ElseIf PropField = "Slope Distance" Then
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = Format(0#, staprec)
                                Else
                                    PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter), eqstaprec)
                                End If
                            Else
                                If IsDBNull(sqlRec.Fields(7).Value) Then
                                    PropDescLst(0, counter) = ""
                                Else
                                    PropDescLst(0, counter) = sqlRec.Fields(7).Value
                                End If
                            End If
                        End If
                        counter = counter + 1
                    End If
                ElseIf startsinglestaval < stSta And endsta <= endsinglestaval Then
                    ReDim Preserve PropStasLst(2, counter), PropEqStasLst(2, counter), PropSlopeStasLst(2, counter), PropDescLst(0, counter)
                    PropStasLst(0, counter) = stSta
                    PropStasLst(1, counter) = endsta
                    ' The length depends only on the range, not on the record's own stations, and
                    ' no rounding is applied. With stSta 1000 and endsta 1500, it is 500.
                    PropStasLst(2, counter) = Math.Abs(endsta - stSta)
                    PropEqStasLst(0, counter) = StEqSta
                    PropEqStasLst(1, counter) = endeqsta
                    ' Equation and slope lengths both come from the caller's StEqSta and endeqsta,
                    ' so PropEqStasLst and PropSlopeStasLst hold the same values for this entry.
                    PropEqStasLst(2, counter) = Math.Abs(endeqsta - StEqSta)
                    PropSlopeStasLst(0, counter) = StEqSta
                    PropSlopeStasLst(1, counter) = endeqsta
                    PropSlopeStasLst(2, counter) = Math.Abs(endeqsta - StEqSta)
                    ' A length label here is computed from the clipped range length. For Roddage,
                    ' 500 times the factor gives about 30.303, which prints as "30.30" with
                    ' roddageprec 2.
                    If staempty = 1 Then
                        If IsDBNull(sqlRec.Fields(7).Value) Then
                            PropDescLst(0, counter) = ""
                        Else
                            PropDescLst(0, counter) = sqlRec.Fields(7).Value
                        End If
                        If Not IsDBNull(sqlRec.Fields(8).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(8).Value
                            End If
                        End If
                    ElseIf staempty = 2 Then
                        If IsDBNull(sqlRec.Fields(7).Value) Then
                            PropDescLst(0, counter) = ""
                        Else
                            PropDescLst(0, counter) = sqlRec.Fields(7).Value
                        End If
                        If Not IsDBNull(sqlRec.Fields(8).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(8).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(8).Value
                            End If
                        End If
                        If Not IsDBNull(sqlRec.Fields(9).Value) Then
                            If PropDescLst(0, counter) <> "" Then
                                PropDescLst(0, counter) = PropDescLst(0, counter) & "," & sqlRec.Fields(9).Value
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(9).Value
                            End If
                        End If
                    Else
                        If PropField = "Roddage" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                PropDescLst(0, counter) = Format(PropStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                            End If
                        ElseIf PropField = "Slope Roddage" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter) * 0.0606060606060606, eqstaprec)
                            End If
                        ElseIf PropField = "Linear Distance" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                PropDescLst(0, counter) = Format(PropStasLst(2, counter), eqstaprec)
                            End If
                        ElseIf PropField = "Slope Distance" Then
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = Format(0#, staprec)
                            Else
                                PropDescLst(0, counter) = Format(PropSlopeStasLst(2, counter), eqstaprec)
                            End If
                        Else
                            If IsDBNull(sqlRec.Fields(7).Value) Then
                                PropDescLst(0, counter) = ""
                            Else
                                PropDescLst(0, counter) = sqlRec.Fields(7).Value
                            End If
                        End If
                    End If
                    ' This entry is counted like the others. As in the start-clipped case, no gap
                    ' check runs before it.
                    counter = counter + 1
                End If
            End If
            ' After a rewind, this returns to the same record instead of the next one.
            sqlRec.MoveNext()
        End While
        ' On a normal exit both ADODB objects are closed before the count is returned.
        sqlRec.Close()
        sqlCon.Close()
        ' Equals the number of filled entries, so valid entry indexes run from 0 to counter - 1.
        Return counter
' This label is reached only through On Error, because the normal path returns before it.
ErrorHandle:
        ' Resume Next stops a Close on an object that never opened, or is already closed, from
        ' raising again inside the handler.
        On Error Resume Next
        sqlRec.Close()
        sqlCon.Close()
        ' Entries written before the error stay in the arrays, but the count returned is 0.
        Return 0
    End Function

End Class
