' Reads the property parcels along the current alignment from the drawing's database, keeps those
' that overlap a start-to-end station window, and fills four shared global arrays with one column
' per segment. Three of the arrays hold plain, equation and slope stations, with row 0 as the
' start, row 1 as the end and row 2 as the length; the fourth holds a text label per segment. The
' caller's list of label items both extends the SQL column list and drives how each label is
' assembled, so the flags built in the first loop must stay in step with the query's column order.
' Records are clipped to the window, and a gap before a record produces a filler segment, after
' which that record is read again. The function returns the number of segments written, or 0 after
' any error.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class glbUtils

    ''' <summary>
    ''' PropField lists the label items in display order. Each item is one of the compound names
    ''' handled below, one of the four distance keywords, or a plain [Property] column name. stSta
    ''' and endsta bound the window in whichever station kind GroupStaType selects, and StEqSta and
    ''' endeqsta supply the clipped start and end values written into the equation and slope arrays.
    ''' </summary>
    Function readPropLoc(ByRef PropField As List(Of String), ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer
        ' Any runtime error jumps to errHandler, which closes the recordset and connection and
        ' returns zero. This includes ADO failures and a DBNull station value being assigned to a
        ' Double.
        On Error GoTo errHandler
        ' Holds one flag per PropField entry. A flag is set when the entry expands to two query
        ' columns: City/State, County/State, Volume/Page or Survey/Abstract.
        Dim LbldChecked() As Boolean
        ' Set when the entry expands to three query columns (Section, Township, Range). An entry
        ' with neither flag set occupies a single column.
        Dim SlbldChecked() As Boolean
        Dim cnADO As New ADODB.Connection
        Dim rsProp As New ADODB.Recordset
        Dim srch As Integer
        Dim SQLStr As String, SQLStr2 As String, parcel As String, tempstr As String
        Dim staPrec As Double
        Dim roddPrec As Short
        Dim displayROdd As Short
        Dim staTemp As Double
        Dim staEqTemp As Double
        Dim sideTemp As Double
        Dim estTemp As Double
        Dim slopestaTemp As Double
        Dim slopestaEqTemp As Double
        Dim intCol As Short
        Dim fieldName As String
        Dim tblName As String
        Dim fldType As String
        Dim fldTypeID As Integer
        Dim strFormat As String, orgstrFormat As String
        Dim ix As Short
        Dim MHdiffType As String
        Dim MHRodddiffType As String

        staPrec = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        ' Sets the number of decimals used both to round segment lengths and to build the label
        ' format. It is read from the PropertyBand settings, with "2" passed as the default.
        displayROdd = CInt(Skyline_Globals.US.GetSettings("AlignmentDB", "PropertyBand", "RoddagePrec", "2", "<DEFAULT>", "<NA>"))

        On Error GoTo errHandler
        ' strFormat gets one more leading digit placeholder when station precision is zero, then a
        ' decimal point and one zero per decimal place. orgstrFormat starts from the same integer
        ' part.
        If Skyline_Globals.staprecision = 0 Then
            strFormat = "#####0"
            orgstrFormat = "#####0"
        Else
            strFormat = "####0"
            orgstrFormat = "####0"
        End If
        If Skyline_Globals.staprecision > 0 Then strFormat = strFormat & "."

        For ix = 1 To Skyline_Globals.staprecision
            strFormat = strFormat & "0"
        Next

        ' orgstrFormat is used for every distance and roddage label. With staprecision 2 and
        ' displayROdd 2 it becomes "####0.00", so 12.5 prints as "12.50". With both at zero it
        ' stays "#####0", so 12.4 prints as "12".
        If displayROdd > 0 Then orgstrFormat = orgstrFormat & "."

        For ix = 1 To displayROdd
            orgstrFormat = orgstrFormat & "0"
        Next


        ' Resetting the shared arrays means a new call never carries over segments from the
        ' previous one. Only the second dimension grows later, because ReDim Preserve can resize
        ' only the last dimension.
        ReDim Skyline_Globals.PropStasLst(2, 0)
        ReDim Skyline_Globals.PropEqStasLst(2, 0)
        ReDim Skyline_Globals.PropSlopeStasLst(2, 0)
        ' With no selections the query keeps only its seven fixed columns and the label loops
        ' below do not run, so the descriptions stay unset.
        If PropField.Count = 0 Then
            tempstr = ""
        End If
        ' Builds the list of extra columns that follow the seven fixed ones, and records how many
        ' columns each entry consumes. The label loops later walk the same columns in the same
        ' order, guided by these flags.
        For fldIx As Integer = 0 To PropField.Count - 1
            ReDim Preserve LbldChecked(PropField.Count - 1)
            ReDim Preserve SlbldChecked(PropField.Count - 1)
            ' Two-column entries set LbldChecked, so the label code later joins both values with a
            ' space.
            If PropField.Item(fldIx) = "City,State" Then
                tempstr = tempstr & ", [Property].[City], [Property].[State]"
                LbldChecked(fldIx) = True
                SlbldChecked(fldIx) = False
            ElseIf PropField.Item(fldIx) = "Section,Township,Range" Then
                tempstr = tempstr & ", [Property].[Section], [Property].[Township], [Property].[Range]"
                LbldChecked(fldIx) = False
                SlbldChecked(fldIx) = True
            ElseIf PropField.Item(fldIx) = "County,State" Then
                tempstr = tempstr & ", [Property].[County], [Property].[State]"
                LbldChecked(fldIx) = True
                SlbldChecked(fldIx) = False
            ElseIf PropField.Item(fldIx) = "Volume,Page" Then
                tempstr = tempstr & ", [Property].[Volume], [Property].[Page]"
                LbldChecked(fldIx) = True
                SlbldChecked(fldIx) = False
            ElseIf PropField.Item(fldIx) = "Survey,Abstract" Then
                tempstr = tempstr & ", [Property].[Survey], [Property].[Abstract]"
                LbldChecked(fldIx) = True
                SlbldChecked(fldIx) = False
            Else
                ' The four distance keywords still add a single PropLocation column. Its value is
                ' only tested for null later, and the printed text is computed from the segment
                ' lengths instead.
                Select Case PropField.Item(fldIx)
                    Case "Roddage"
                        tblName = "PropLocation"
                        fieldName = PropField.Item(fldIx)

                    Case "Slope Roddage"
                        tblName = "PropLocation"
                        fieldName = "DisplayRoddage"

                    Case "Linear Distance"
                        tblName = "PropLocation"
                        fieldName = "DisplayRoddage"

                    Case "Slope Distance"
                        tblName = "PropLocation"
                        fieldName = "DisplayRoddage"
                    Case Else
                        tblName = "Property"
                        fieldName = PropField.Item(fldIx)
                End Select
                ' Any other name becomes a single [Property] column, bracketed exactly as given.
                tempstr = tempstr & ", [" & tblName & "].[" & fieldName & "]"
                LbldChecked(fldIx) = False
                SlbldChecked(fldIx) = False
            End If
        Next

        ' Resets the label array as well; each label is a single string per segment column.
        ReDim Skyline_Globals.PropDescLst(0, 0)

        ' Columns 0 to 6 are fixed: Station1, Station2, EQStation1, EQStation2, displayRoddage,
        ' SlopeStation1 and SlopeStation2. Label columns start at index 7, which is why the label
        ' code reads Fields(7 + LblCol). Parcels whose ShowPlanView is 2 or 3 are left out.
        ' Because that filter is on a [Property] column, a location with no matching property row
        ' has a null there and is excluded too. Sorting by EQStation1 lets the gap test compare
        ' each record with the segment added just before it.
        SQLStr2 = "select [PropLocation].[Station1], [PropLocation].[Station2], " & _
                  "[PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[displayRoddage], " & _
                  "[PropLocation].[SlopeStation1], [PropLocation].[SlopeStation2]" & _
                  tempstr & _
                  " from [PropLocation] " & _
                  "LEFT Join [Property] ON [Property].[PARCEL_ID] = [PropLocation].[PARCEL_ID] " & _
                  "where [PropLocation].[AID] =" & Skyline_Globals.alignID & " and ([Property].[ShowPlanView] <> 2)" & _
                  " and ([Property].[ShowPlanView] <> 3) order by [PropLocation].[EQStation1]"


        ' The connection is created new in this call, so it is opened here from the DwgDB
        ' connection string.
        If cnADO.State = ObjectStateEnum.adStateClosed Then cnADO.Open(Skyline_Globals.DwgDB)
        ' A keyset cursor is needed because it reports a usable RecordCount and supports the
        ' MovePrevious that revisits a record after a filler segment.
        rsProp.Open(SQLStr2, cnADO, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' On an empty result EOF is already true, so the loop is skipped and 0 is returned.
        If rsProp.RecordCount > 0 Then rsProp.MoveFirst()
        ' These bounds are used only to classify the record against the window; the values stored
        ' in the arrays come from the individual columns.
        Dim begSta As Double, recEndSta As Double
        intCol = 0
        Do Until rsProp.EOF
            ' GroupStaType 0 compares the window against plain stations, and 1 compares it against
            ' equation stations.
            If Skyline_Globals.GroupStaType = 0 Then
                begSta = rsProp.Fields(0).Value
                recEndSta = rsProp.Fields(1).Value
            ElseIf Skyline_Globals.GroupStaType = 1 Then 'Equation
                begSta = rsProp.Fields(2).Value
                recEndSta = rsProp.Fields(3).Value
            End If
            ' Marks that this pass produced a gap filler instead of the record's own segment. It
            ' is declared inside the loop, so it resets to False for every record.
            Dim nxtRecPrev As Boolean = False
            ' Records are classified against the window [stSta, endsta]. Those entirely after or
            ' entirely before it are skipped. The remaining branches handle a record fully inside,
            ' one starting inside but running past endsta, one starting before stSta and ending
            ' inside, and one covering the whole window. For a window of 100 to 200: 50–100 and
            ' 200–250 are skipped, 120–180 is kept as is, 150–260 is cut to 150–200, 80–150
            ' becomes 100–150, and 80–260 becomes 100–200.
            If begSta >= endsta And recEndSta > endsta Then 'outside limit
                'No Action
            ElseIf begSta < stSta And recEndSta <= stSta Then
                'No Action
            ElseIf begSta >= stSta And endsta >= recEndSta Then 'inside limit
                ' The record lies fully inside the window. Each array gains one column at index
                ' intCol before any value is written to it.
                ReDim Preserve Skyline_Globals.PropStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropEqStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropSlopeStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropDescLst(0, intCol)


                ' After the first segment, a record that starts beyond the end of the previous
                ' segment first gets a filler segment covering the gap.
                If intCol > 0 Then
                    ' Station1 and the previous end are each rounded to whole units before
                    ' comparing, so the 0.001 threshold in effect means the rounded values differ.
                    ' For example, 100.4 and 102.3 round to 100 and 102, which is a gap. 100.2 and
                    ' 100.4 both round to 100, which is no gap. 100.5 and 100.9 round to 100 and
                    ' 101 (halves round to even), which counts as a gap although they are only 0.4
                    ' apart. The test always uses plain stations, whatever GroupStaType is.
                    If rsProp.Fields(0).Value > Skyline_Globals.PropStasLst(1, intCol - 1) And Math.Round(rsProp.Fields(0).Value) - Math.Round(Skyline_Globals.PropStasLst(1, intCol - 1)) > 0.001 Then
                        ' The filler segment runs from where the previous segment ended to this
                        ' record's start, in all three arrays. Its lengths are rounded to
                        ' displayROdd decimals before subtracting.
                        Skyline_Globals.PropStasLst(0, intCol) = Skyline_Globals.PropStasLst(1, intCol - 1)
                        Skyline_Globals.PropStasLst(1, intCol) = rsProp.Fields(0).Value
                        Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(0).Value, displayROdd) - Math.Round(Skyline_Globals.PropStasLst(1, intCol - 1), displayROdd))

                        Skyline_Globals.PropEqStasLst(0, intCol) = Skyline_Globals.PropEqStasLst(1, intCol - 1)
                        Skyline_Globals.PropEqStasLst(1, intCol) = rsProp.Fields(2).Value
                        Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(2).Value, displayROdd) - Math.Round(Skyline_Globals.PropEqStasLst(1, intCol - 1), displayROdd))

                        Skyline_Globals.PropSlopeStasLst(0, intCol) = Skyline_Globals.PropSlopeStasLst(1, intCol - 1)
                        Skyline_Globals.PropSlopeStasLst(1, intCol) = rsProp.Fields(5).Value
                        Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(5).Value, displayROdd) - Math.Round(Skyline_Globals.PropSlopeStasLst(1, intCol - 1), displayROdd))
                        ' Stepping back here, then forward again at the loop's MoveNext, makes the
                        ' next iteration read this same record. Its Station1 now equals the
                        ' previous end, so the gap test fails and the record's own segment is
                        ' added.
                        nxtRecPrev = True
                        rsProp.MovePrevious()
                    Else
                        ' With no gap, the segment is the record's own start and end. The length
                        ' is the absolute difference of the two values after each is rounded to
                        ' displayROdd decimals. For example, 100.004 to 250.128 with 2 decimals
                        ' gives 250.13 minus 100.00, which is 150.13.
                        Skyline_Globals.PropStasLst(0, intCol) = rsProp.Fields(0).Value
                        Skyline_Globals.PropStasLst(1, intCol) = rsProp.Fields(1).Value
                        Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(1).Value, displayROdd) - Math.Round(rsProp.Fields(0).Value, displayROdd))

                        Skyline_Globals.PropEqStasLst(0, intCol) = rsProp.Fields(2).Value
                        Skyline_Globals.PropEqStasLst(1, intCol) = rsProp.Fields(3).Value
                        Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(3).Value, displayROdd) - Math.Round(rsProp.Fields(2).Value, displayROdd))

                        Skyline_Globals.PropSlopeStasLst(0, intCol) = rsProp.Fields(5).Value
                        Skyline_Globals.PropSlopeStasLst(1, intCol) = rsProp.Fields(6).Value
                        Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(6).Value, displayROdd) - Math.Round(rsProp.Fields(5).Value, displayROdd))

                    End If
                Else 'If intCol > 0 Then
                    ' For the first segment in the window there is no previous end to compare
                    ' with, so no gap filler is inserted.
                    Skyline_Globals.PropStasLst(0, intCol) = rsProp.Fields(0).Value
                    Skyline_Globals.PropStasLst(1, intCol) = rsProp.Fields(1).Value
                    Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(1).Value, displayROdd) - Math.Round(rsProp.Fields(0).Value, displayROdd))

                    Skyline_Globals.PropEqStasLst(0, intCol) = rsProp.Fields(2).Value
                    Skyline_Globals.PropEqStasLst(1, intCol) = rsProp.Fields(3).Value
                    Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(3).Value, displayROdd) - Math.Round(rsProp.Fields(2).Value, displayROdd))

                    Skyline_Globals.PropSlopeStasLst(0, intCol) = rsProp.Fields(5).Value
                    Skyline_Globals.PropSlopeStasLst(1, intCol) = rsProp.Fields(6).Value
                    Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(6).Value, displayROdd) - Math.Round(rsProp.Fields(5).Value, displayROdd))

                End If 'If intCol > 0 Then

                ' Builds this segment's label from the columns after index 6, one piece per
                ' PropField entry, with the pieces joined by backslashes.
                tempstr = ""
                ' LblCol is the offset from column 7 of the current entry's first column. Every
                ' path advances it past all the columns that entry consumed (one, two or three),
                ' which keeps later entries aligned with their columns.
                Dim LblCol As Integer = 0
                For fldIx As Integer = 0 To PropField.Count - 1
                    ' When an entry's first column is null, the piece falls back to its remaining
                    ' columns. A two-column entry shows only its second value. A three-column
                    ' entry shows the second and third values separated by a space, or empty text
                    ' if the third is null. A single-column entry, including the distance
                    ' keywords, yields an empty piece.
                    If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                        tempstr = ""
                        If LbldChecked(fldIx) = True Then
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value
                            End If
                        End If

                        If SlbldChecked(fldIx) = True Then
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value
                            End If
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                            End If
                        End If
                        ' Steps past the last column read for this entry.
                        LblCol = LblCol + 1
                    Else
                        ' On a filler pass, an entry with a non-null column blanks the label and
                        ' skips the rest of the entry, including the LblCol advance.
                        If nxtRecPrev = True Then
                            Skyline_Globals.PropDescLst(0, intCol) = ""
                            Continue For
                        End If
                        ' Distance keywords print the computed segment length rather than the
                        ' column value. Roddage scales the plain length by 0.0606060606060606, and
                        ' Slope Roddage scales the slope length the same way. For example, a plain
                        ' length of 165 gives 10, which prints as "10.00" with format "####0.00".
                        ' Linear Distance and Slope Distance print their lengths unscaled.
                        If PropField.Item(fldIx) = "Roddage" Then
                            tempstr = Format(Skyline_Globals.PropStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Slope Roddage" Then
                            tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Linear Distance" Then
                            tempstr = Format(Skyline_Globals.PropStasLst(2, intCol), orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Slope Distance" Then
                            tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol), orgstrFormat)
                        Else
                            ' Other entries print their first column. For compound entries, each
                            ' following column is appended after a space when it is not null, so a
                            ' City of "A" and a State of "B" give "A B".
                            tempstr = rsProp.Fields(7 + LblCol).Value

                            If LbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                            End If

                            If SlbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value

                            End If
                        End If

                        LblCol = LblCol + 1
                    End If

                    ' The first entry starts the label and each later one is appended after a
                    ' backslash. Empty pieces still get their separator, so a blank middle entry
                    ' gives "A\\C".
                    If fldIx = 0 Then
                        Skyline_Globals.PropDescLst(0, intCol) = tempstr
                    Else
                        Skyline_Globals.PropDescLst(0, intCol) = Skyline_Globals.PropDescLst(0, intCol) & "\" & tempstr
                    End If
                Next
                ' intCol advances only when a segment was written, so at the end it equals the
                ' segment count returned to the caller.
                intCol = intCol + 1
            ElseIf begSta >= stSta And endsta < recEndSta Then 'first limit
                ' The record starts inside the window but ends beyond endsta. The same gap
                ' handling applies before the segment is cut at the window end.
                If begSta <= endsta Then
                    ReDim Preserve Skyline_Globals.PropStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropEqStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropSlopeStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropDescLst(0, intCol)

                    If intCol > 0 Then
                        ' This is the same gap test and filler construction as for records fully
                        ' inside the window.
                        If rsProp.Fields(0).Value > Skyline_Globals.PropStasLst(1, intCol - 1) And Math.Round(rsProp.Fields(0).Value) - Math.Round(Skyline_Globals.PropStasLst(1, intCol - 1)) > 0.001 Then
                            Skyline_Globals.PropStasLst(0, intCol) = Skyline_Globals.PropStasLst(1, intCol - 1)
                            Skyline_Globals.PropStasLst(1, intCol) = rsProp.Fields(0).Value
                            Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(0).Value, displayROdd) - Math.Round(Skyline_Globals.PropStasLst(1, intCol - 1), displayROdd))

                            Skyline_Globals.PropEqStasLst(0, intCol) = Skyline_Globals.PropEqStasLst(1, intCol - 1)
                            Skyline_Globals.PropEqStasLst(1, intCol) = rsProp.Fields(2).Value
                            Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(2).Value, displayROdd) - Math.Round(Skyline_Globals.PropEqStasLst(1, intCol - 1), displayROdd))

                            Skyline_Globals.PropSlopeStasLst(0, intCol) = Skyline_Globals.PropSlopeStasLst(1, intCol - 1)
                            Skyline_Globals.PropSlopeStasLst(1, intCol) = rsProp.Fields(5).Value
                            Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(Math.Round(rsProp.Fields(5).Value, displayROdd) - Math.Round(Skyline_Globals.PropSlopeStasLst(1, intCol - 1), displayROdd))

                            nxtRecPrev = True
                            rsProp.MovePrevious()
                        Else
                            Skyline_Globals.PropStasLst(0, intCol) = rsProp.Fields(0).Value

                            ' The segment is cut at the window end: the plain end becomes endsta,
                            ' while both the equation and slope ends use endeqsta. The length is
                            ' endsta minus the start rounded to displayROdd decimals. For example,
                            ' a start of 150.456 and an endsta of 200 with 2 decimals give 200
                            ' minus 150.46, which is 49.54.
                            Skyline_Globals.PropStasLst(1, intCol) = endsta
                            Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(endsta - Math.Round(rsProp.Fields(0).Value, displayROdd))


                            Skyline_Globals.PropEqStasLst(0, intCol) = rsProp.Fields(2).Value

                            Skyline_Globals.PropEqStasLst(1, intCol) = endeqsta
                            Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(endeqsta - Math.Round(rsProp.Fields(2).Value, displayROdd))

                            Skyline_Globals.PropSlopeStasLst(0, intCol) = rsProp.Fields(5).Value

                            Skyline_Globals.PropSlopeStasLst(1, intCol) = endeqsta
                            Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(endeqsta - Math.Round(rsProp.Fields(5).Value, displayROdd))


                        End If
                    Else 'If intCol > 0 Then
                        ' The first segment in the window is cut at endsta in the same way, with
                        ' the same end values.
                        Skyline_Globals.PropStasLst(0, intCol) = rsProp.Fields(0).Value

                        Skyline_Globals.PropStasLst(1, intCol) = endsta
                        Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(endsta - Math.Round(rsProp.Fields(0).Value, displayROdd))


                        Skyline_Globals.PropEqStasLst(0, intCol) = rsProp.Fields(2).Value

                        Skyline_Globals.PropEqStasLst(1, intCol) = endeqsta
                        Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(endeqsta - Math.Round(rsProp.Fields(2).Value, displayROdd))

                        Skyline_Globals.PropSlopeStasLst(0, intCol) = rsProp.Fields(5).Value

                        Skyline_Globals.PropSlopeStasLst(1, intCol) = endeqsta
                        Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(endeqsta - Math.Round(rsProp.Fields(5).Value, displayROdd))

                    End If ' If intCol > 0 Then
                    ' The label is built exactly as for records fully inside the window, from this
                    ' record's columns. Distance keywords print the clipped length.
                    tempstr = ""
                    Dim LblCol As Integer = 0
                    For fldIx As Integer = 0 To PropField.Count - 1
                        If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                            tempstr = ""
                            If LbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = rsProp.Fields(7 + LblCol).Value
                                End If
                            End If

                            If SlbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = rsProp.Fields(7 + LblCol).Value
                                End If
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If
                            End If
                            LblCol = LblCol + 1
                        Else
                            ' This filler check only affects passes where the gap branch above
                            ' ran.
                            If nxtRecPrev = True Then
                                Skyline_Globals.PropDescLst(0, intCol) = ""
                                Continue For
                            End If

                            If PropField.Item(fldIx) = "Roddage" Then
                                tempstr = Format(Skyline_Globals.PropStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Slope Roddage" Then
                                tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Linear Distance" Then
                                tempstr = Format(Skyline_Globals.PropStasLst(2, intCol), orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Slope Distance" Then
                                tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol), orgstrFormat)
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value

                                If LbldChecked(fldIx) = True Then
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If

                                If SlbldChecked(fldIx) = True Then
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If
                            End If

                            LblCol = LblCol + 1
                        End If

                        If fldIx = 0 Then
                            Skyline_Globals.PropDescLst(0, intCol) = tempstr
                        Else
                            Skyline_Globals.PropDescLst(0, intCol) = Skyline_Globals.PropDescLst(0, intCol) & "\" & tempstr
                        End If
                    Next
                    intCol = intCol + 1
                End If
            ElseIf begSta < stSta And endsta >= recEndSta Then 'Last limit
                ' The record starts before stSta and ends inside the window, so the segment starts
                ' at the window start. No gap check is made on this branch. The lengths subtract
                ' unrounded values, so a window start of 100 and a Station2 of 150.456 give
                ' 50.456.
                If stSta <= recEndSta Then  'stSta <= recEndSta i.e. station is overlaping
                    ReDim Preserve Skyline_Globals.PropStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropEqStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropSlopeStasLst(2, intCol)
                    ReDim Preserve Skyline_Globals.PropDescLst(0, intCol)

                    Skyline_Globals.PropStasLst(0, intCol) = stSta
                    Skyline_Globals.PropStasLst(1, intCol) = rsProp.Fields(1).Value
                    Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(rsProp.Fields(1).Value - stSta)

                    Skyline_Globals.PropEqStasLst(0, intCol) = StEqSta
                    Skyline_Globals.PropEqStasLst(1, intCol) = rsProp.Fields(3).Value
                    Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(rsProp.Fields(3).Value - StEqSta)

                    ' The slope start uses StEqSta, the same value as the equation start.
                    Skyline_Globals.PropSlopeStasLst(0, intCol) = StEqSta
                    Skyline_Globals.PropSlopeStasLst(1, intCol) = rsProp.Fields(6).Value
                    Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(rsProp.Fields(6).Value - StEqSta)

                    ' The label is built as above. There is no filler check here, because
                    ' nxtRecPrev stays False on this branch.
                    tempstr = ""
                    Dim LblCol As Integer = 0
                    For fldIx As Integer = 0 To PropField.Count - 1
                        If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                            tempstr = ""
                            If LbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = rsProp.Fields(7 + LblCol).Value
                                End If
                            End If

                            If SlbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = rsProp.Fields(7 + LblCol).Value
                                End If
                                LblCol = LblCol + 1
                                If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                    tempstr = ""
                                Else
                                    tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If
                            End If
                            LblCol = LblCol + 1
                        Else
                            If PropField.Item(fldIx) = "Roddage" Then
                                tempstr = Format(Skyline_Globals.PropStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Slope Roddage" Then
                                tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Linear Distance" Then
                                tempstr = Format(Skyline_Globals.PropStasLst(2, intCol), orgstrFormat)
                            ElseIf PropField.Item(fldIx) = "Slope Distance" Then
                                tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol), orgstrFormat)
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value

                                If LbldChecked(fldIx) = True Then
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If

                                If SlbldChecked(fldIx) = True Then
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                    LblCol = LblCol + 1
                                    If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                End If
                            End If

                            LblCol = LblCol + 1
                        End If

                        If fldIx = 0 Then
                            Skyline_Globals.PropDescLst(0, intCol) = tempstr
                        Else
                            Skyline_Globals.PropDescLst(0, intCol) = Skyline_Globals.PropDescLst(0, intCol) & "\" & tempstr
                        End If
                    Next
                    ' Counts the segment so the next record writes to a fresh column.
                    intCol = intCol + 1
                End If
            ElseIf begSta < stSta And endsta <= recEndSta Then
                ' The record spans the whole window, so one segment runs from stSta to endsta.
                ' Both the equation and slope arrays run from StEqSta to endeqsta. A window of 100
                ' to 200 therefore gives a length of 100, regardless of the record's own stations.
                ReDim Preserve Skyline_Globals.PropStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropEqStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropSlopeStasLst(2, intCol)
                ReDim Preserve Skyline_Globals.PropDescLst(0, intCol)

                Skyline_Globals.PropStasLst(0, intCol) = stSta
                Skyline_Globals.PropStasLst(1, intCol) = endsta
                Skyline_Globals.PropStasLst(2, intCol) = Math.Abs(endsta - stSta)

                Skyline_Globals.PropEqStasLst(0, intCol) = StEqSta
                Skyline_Globals.PropEqStasLst(1, intCol) = endeqsta
                Skyline_Globals.PropEqStasLst(2, intCol) = Math.Abs(endeqsta - StEqSta)

                Skyline_Globals.PropSlopeStasLst(0, intCol) = StEqSta
                Skyline_Globals.PropSlopeStasLst(1, intCol) = endeqsta
                Skyline_Globals.PropSlopeStasLst(2, intCol) = Math.Abs(endeqsta - StEqSta)

                ' The label is built the same way; distance keywords print the window's length,
                ' not the record's.
                tempstr = ""
                Dim LblCol As Integer = 0
                For fldIx As Integer = 0 To PropField.Count - 1
                    If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                        tempstr = ""
                        If LbldChecked(fldIx) = True Then
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value
                            End If
                        End If

                        If SlbldChecked(fldIx) = True Then
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = rsProp.Fields(7 + LblCol).Value
                            End If
                            LblCol = LblCol + 1
                            If IsDBNull(rsProp.Fields(7 + LblCol).Value) Then
                                tempstr = ""
                            Else
                                tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                            End If
                        End If
                        LblCol = LblCol + 1
                    Else
                        If PropField.Item(fldIx) = "Roddage" Then
                            tempstr = Format(Skyline_Globals.PropStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Slope Roddage" Then
                            tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol) * 0.0606060606060606, orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Linear Distance" Then
                            tempstr = Format(Skyline_Globals.PropStasLst(2, intCol), orgstrFormat)
                        ElseIf PropField.Item(fldIx) = "Slope Distance" Then
                            tempstr = Format(Skyline_Globals.PropSlopeStasLst(2, intCol), orgstrFormat)
                        Else
                            tempstr = rsProp.Fields(7 + LblCol).Value

                            If LbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                            End If

                            If SlbldChecked(fldIx) = True Then
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                                LblCol = LblCol + 1
                                If Not IsDBNull(rsProp.Fields(7 + LblCol).Value) Then tempstr = tempstr + " " + rsProp.Fields(7 + LblCol).Value
                            End If
                        End If

                        LblCol = LblCol + 1
                    End If

                    If fldIx = 0 Then
                        Skyline_Globals.PropDescLst(0, intCol) = tempstr
                    Else
                        Skyline_Globals.PropDescLst(0, intCol) = Skyline_Globals.PropDescLst(0, intCol) & "\" & tempstr
                    End If
                Next
                intCol = intCol + 1
            End If
            ' Moves to the next record, or back to the same record when a filler segment stepped
            ' back.
            rsProp.MoveNext()
        Loop
        ' On the success path the recordset and connection are closed before the count is
        ' returned.
        rsProp.Close()
        cnADO.Close()
        ' The normal exit returns before the handler label, so errHandler runs only after an
        ' error.
        Return intCol

errHandler:
        ' Closing is attempted even if the recordset or connection never opened; Resume Next
        ' ignores the errors this raises.
        On Error Resume Next
        rsProp.Close()
        cnADO.Close()
        ' Any failure reports zero segments, but the global arrays keep whatever columns were
        ' written before the error.
        Return 0

    End Function

End Class
