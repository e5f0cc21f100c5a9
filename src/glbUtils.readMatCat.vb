' Loads the material records of one category on the current alignment from the drawing's database
' and clips each record to a station window that the caller supplies. For type 0 the window is
' tested against plain stations, and for any other type against slope stations. Each record that
' overlaps the window gets one column in six shared arrays: plain, equation and slope station
' triples (start, end, length), description triples, symbol IDs and record IDs. The arrays are
' reset on every call, so a caller must read them after this function returns and before it is
' called again. The returned count, not the array bounds, tells how many columns hold data.
Imports System.Data.OleDb
Imports System.Math
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports ADODB


Partial Public Class glbUtils

    ''' <summary>
    ''' Returns the number of records stored, or 0 when none overlap or any step throws. stSta and
    ''' endsta bound the window being tested, and StStaEQ and EndStaEQ are the equation stations
    ''' written in when a record is clipped. The ByRef arguments are only read here, never assigned.
    ''' </summary>
    Function readMatCat(ByRef MatCat As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StStaEQ As Double, ByRef EndStaEQ As Double, ByRef ShtID As Integer, Optional ByVal type As Integer = 0) As Integer

        readMatCat = 0
        Dim rsTemp As ADODB.Recordset
        rsTemp = New ADODB.Recordset
        Try
            ' The shared connection is opened with DwgDB only when it is closed, and it is left
            ' open afterwards for later calls.
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)                                       'Make sure the datbase is open
            End If

            Dim sqlString As String


            ' Both queries join Material to MatDesc on MatKey and filter by category and alignID;
            ' they differ only in sort order. Single quotes in MatCat are doubled so the category
            ' stays one SQL string literal. The column order fixes the Fields indexes read below:
            ' 0/1 plain stations, 2 description, 3 MatNum, 4/5 equation stations, 6 SymID, 7 MID,
            ' 8 BOMOrder, 9/10 slope stations.
            If type = 0 Then
                sqlString = "select [Material].[BegSta], [Material].[EndSta], [MatDesc].[MatDesc], [MatDesc].[MatNum], [Material].[BegEquationSta], [Material].[EndEquationSta] ," &
                " [MatDesc].[SymID] , [Material].[MID], [MatDesc].[BOMOrder], [Material].[BegSlopeSta], [Material].[EndSlopeSta]" &
                " from [Material], [MatDesc] where [Material].[MatKey] = [MatDesc].[Matkey] and [MatDesc].[MatCategory] = '" & Replace(MatCat, "'", "''") & "' and [Material].[AID] = " & alignID & " order by [Material].[BegSta]"
            Else
                sqlString = "select [Material].[BegSta], [Material].[EndSta], [MatDesc].[MatDesc], [MatDesc].[MatNum], [Material].[BegEquationSta], [Material].[EndEquationSta] ," &
                " [MatDesc].[SymID] , [Material].[MID], [MatDesc].[BOMOrder], [Material].[BegSlopeSta], [Material].[EndSlopeSta]" &
                " from [Material], [MatDesc] where [Material].[MatKey] = [MatDesc].[Matkey] and [MatDesc].[MatCategory] = '" & Replace(MatCat, "'", "''") & "' and [Material].[AID] = " & alignID & " order by [Material].[BegEquationSta]"
            End If

            ' Each array is cut back to one column, so column 0 still exists with default values
            ' when no rows match; that is why the count must come from the return value.
            ReDim MatStasLst(2, 0)
            ReDim MatEqStasLst(2, 0)
            ReDim MatSlopeStasLst(2, 0)
            ReDim MatDescLst(2, 0)
            ReDim MatSymID(0)
            ReDim MatMID(0)

            ' The recordset uses a keyset cursor with optimistic locking, but the loop only reads
            ' forward with MoveNext and never writes.
            rsTemp.Open(sqlString, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Dim i As Integer = 0
            While (Not rsTemp.EOF = True)
                Dim matDescShapeCodeText As String
                Dim tStSta, tEndSta As Double

                ' for Material Staiton Ranages 
                If type = 0 Then
                    ' These two values only decide which branch a record takes; what gets stored
                    ' comes from the fields each branch reads.
                    tStSta = rsTemp.Fields(0).Value      'tests min/max
                    tEndSta = rsTemp.Fields(1).Value
                Else   'for Linear Features staiton ranges
                    tStSta = rsTemp.Fields(9).Value      'tests min/max
                    tEndSta = rsTemp.Fields(10).Value
                End If

                ' Example with window 100 to 200: a record 200–250 is skipped here, and one 50–100
                ' is skipped by the next test. A record 120–180 is stored whole, 150–260 is cut to
                ' 150–200, 40–160 to 100–160, and 50–300 to 100–200. A record 200–200 passes this
                ' first test because its end is not beyond 200, so it is stored as a zero-length
                ' column. The tests run in order, so a record that starts before stSta and ends
                ' exactly at endsta takes the start-clipped branch, not the spanning one.
                If (tStSta >= endsta And tEndSta > endsta) Then
                    'do nothing
                ElseIf (tStSta < stSta And tEndSta <= stSta) Then
                    'do nothing
                ElseIf (tStSta >= stSta And endsta >= tEndSta) Then
                    'feature is completely bound with perspective station range
                    ReDim Preserve MatStasLst(2, i)
                    ' Preserve keeps the earlier columns, and only the last dimension may grow,
                    ' which is why each array is indexed (row, i) with i as the column.
                    ReDim Preserve MatEqStasLst(2, i)
                    ReDim Preserve MatSlopeStasLst(2, i)
                    ReDim Preserve MatDescLst(2, i)
                    ReDim Preserve MatSymID(i)
                    ReDim Preserve MatMID(i)

                    MatMID(i) = rsTemp.Fields(7).Value

                    MatStasLst(0, i) = rsTemp.Fields(0).Value        'min
                    MatStasLst(1, i) = rsTemp.Fields(1).Value        'max
                    ' Abs keeps the length non-negative even when a record's end station is less
                    ' than its start.
                    MatStasLst(2, i) = Abs(rsTemp.Fields(1).Value - rsTemp.Fields(0).Value) 'length

                    MatEqStasLst(0, i) = rsTemp.Fields(4).Value      'min
                    MatEqStasLst(1, i) = rsTemp.Fields(5).Value        'max
                    MatEqStasLst(2, i) = Abs(rsTemp.Fields(5).Value - rsTemp.Fields(4).Value)  'length

                    MatSlopeStasLst(0, i) = rsTemp.Fields(9).Value        'min
                    MatSlopeStasLst(1, i) = rsTemp.Fields(10).Value        'max
                    MatSlopeStasLst(2, i) = Abs(rsTemp.Fields(10).Value - rsTemp.Fields(9).Value)  'length

                    MatDescLst(0, i) = rsTemp.Fields(2).Value
                    ' A null MatNum becomes "0", a null SymID becomes 0, and a null or zero
                    ' BOMOrder becomes "9999"; every storing branch repeats the same defaults.
                    If IsDBNull(rsTemp.Fields(3).Value) Then
                        MatDescLst(1, i) = "0"
                        matDescShapeCodeText = ""
                    Else
                        MatDescLst(1, i) = rsTemp.Fields(3).Value

                        matDescShapeCodeText = rsTemp.Fields(3).Value
                    End If
                    If IsDBNull(rsTemp.Fields(6).Value) Then
                        MatSymID(i) = 0
                    Else
                        MatSymID(i) = rsTemp.Fields(6).Value
                    End If
                    If IsDBNull(rsTemp.Fields(8).Value) Then
                        MatDescLst(2, i) = "9999"
                    Else
                        If rsTemp.Fields(8).Value = 0 Then
                            MatDescLst(2, i) = "9999"
                        Else
                            MatDescLst(2, i) = rsTemp.Fields(8).Value
                        End If
                    End If

                    ' i advances only after a column has been written, so it always equals the
                    ' number of filled columns.
                    i = i + 1
                ElseIf (tStSta >= stSta And endsta < tEndSta) Then
                    'feature starts within but extends outside the perspective station range
                    If tStSta <= endsta Then
                        ReDim Preserve MatStasLst(2, i)
                        ReDim Preserve MatEqStasLst(2, i)
                        ReDim Preserve MatSlopeStasLst(2, i)
                        ReDim Preserve MatDescLst(2, i)
                        ReDim Preserve MatSymID(i)
                        ReDim Preserve MatMID(i)

                        MatMID(i) = rsTemp.Fields(7).Value

                        ' The end is clipped: the plain end becomes endsta, while the equation and
                        ' slope ends both take EndStaEQ. Each length is measured from the record's
                        ' own start to that clipped end, e.g. 150–260 in window 100–200 gives 50.
                        MatStasLst(0, i) = rsTemp.Fields(0).Value        'min
                        MatStasLst(1, i) = endsta        'max station of alignment
                        MatStasLst(2, i) = Abs(endsta - rsTemp.Fields(0).Value) 'length

                        MatEqStasLst(0, i) = rsTemp.Fields(4).Value      'min
                        MatEqStasLst(1, i) = EndStaEQ        'max station of alignment
                        MatEqStasLst(2, i) = Abs(EndStaEQ - rsTemp.Fields(4).Value)  'length

                        MatSlopeStasLst(0, i) = rsTemp.Fields(9).Value        'min
                        MatSlopeStasLst(1, i) = EndStaEQ        'max station of alignment
                        MatSlopeStasLst(2, i) = Abs(EndStaEQ - rsTemp.Fields(9).Value)  'length

                        MatDescLst(0, i) = rsTemp.Fields(2).Value
                        If IsDBNull(rsTemp.Fields(3).Value) Then
                            MatDescLst(1, i) = "0"
                        Else
                            MatDescLst(1, i) = rsTemp.Fields(3).Value
                        End If
                        If IsDBNull(rsTemp.Fields(6).Value) Then
                            MatSymID(i) = 0
                        Else
                            MatSymID(i) = rsTemp.Fields(6).Value
                        End If
                        If IsDBNull(rsTemp.Fields(8).Value) Then
                            MatDescLst(2, i) = "9999"
                        Else
                            If rsTemp.Fields(8).Value = 0 Then
                                MatDescLst(2, i) = "9999"
                            Else
                                MatDescLst(2, i) = rsTemp.Fields(8).Value
                            End If
                        End If

                        i = i + 1
                    Else
                    End If
                ElseIf (tStSta < stSta And endsta >= tEndSta) Then
                    'feature starts outside but extends within the perspective station range
                    If stSta <= tEndSta Then
                        ReDim Preserve MatStasLst(2, i)
                        ReDim Preserve MatEqStasLst(2, i)
                        ReDim Preserve MatSlopeStasLst(2, i)
                        ReDim Preserve MatDescLst(2, i)
                        ReDim Preserve MatSymID(i)
                        ReDim Preserve MatMID(i)

                        MatMID(i) = rsTemp.Fields(7).Value

                        ' The start is clipped: the plain start becomes stSta, and the equation
                        ' and slope starts both take StStaEQ, while the ends stay the record's
                        ' own. For example, 40–160 in window 100–200 gives a plain length of 60.
                        MatStasLst(0, i) = stSta        'min station of alignment
                        MatStasLst(1, i) = rsTemp.Fields(1).Value        'max
                        MatStasLst(2, i) = Abs(rsTemp.Fields(1).Value - stSta) 'length    

                        MatEqStasLst(0, i) = StStaEQ        'min station of alignment
                        MatEqStasLst(1, i) = rsTemp.Fields(5).Value        'max
                        MatEqStasLst(2, i) = Abs(rsTemp.Fields(5).Value - StStaEQ)  'length

                        MatSlopeStasLst(0, i) = StStaEQ        'min station of alignment
                        MatSlopeStasLst(1, i) = rsTemp.Fields(10).Value        'max
                        MatSlopeStasLst(2, i) = Abs(rsTemp.Fields(10).Value - StStaEQ)  'length

                        MatDescLst(0, i) = rsTemp.Fields(2).Value
                        If IsDBNull(rsTemp.Fields(3).Value) Then
                            MatDescLst(1, i) = "0"
                        Else
                            MatDescLst(1, i) = rsTemp.Fields(3).Value
                        End If
                        If IsDBNull(rsTemp.Fields(6).Value) Then
                            MatSymID(i) = 0
                        Else
                            MatSymID(i) = rsTemp.Fields(6).Value
                        End If
                        If IsDBNull(rsTemp.Fields(8).Value) Then
                            MatDescLst(2, i) = "9999"
                        Else
                            If rsTemp.Fields(8).Value = 0 Then
                                MatDescLst(2, i) = "9999"
                            Else
                                MatDescLst(2, i) = rsTemp.Fields(8).Value
                            End If
                        End If

                        i = i + 1
                    Else
                    End If

                ElseIf (tStSta < stSta And endsta <= tEndSta) Then
                    'feature starts before the start of the perspective station range and ends within the perspective station range
                    ReDim Preserve MatStasLst(2, i)
                    ReDim Preserve MatEqStasLst(2, i)
                    ReDim Preserve MatSlopeStasLst(2, i)
                    ReDim Preserve MatDescLst(2, i)
                    ReDim Preserve MatSymID(i)
                    ReDim Preserve MatMID(i)

                    MatMID(i) = rsTemp.Fields(7).Value

                    ' The record covers the whole window, so all three triples are set to the
                    ' window bounds and keep none of the record's own stations; only the
                    ' description, symbol and ID fields come from the record.
                    MatStasLst(0, i) = stSta        'min station of alignment
                    MatStasLst(1, i) = endsta        'max station of alignment
                    MatStasLst(2, i) = Abs(endsta - stSta)  'length    

                    MatEqStasLst(0, i) = StStaEQ        'min station of alignment
                    MatEqStasLst(1, i) = EndStaEQ        'max station of alignment
                    MatEqStasLst(2, i) = Abs(EndStaEQ - StStaEQ)  'length

                    MatSlopeStasLst(0, i) = StStaEQ        'min station of alignment
                    MatSlopeStasLst(1, i) = EndStaEQ        'max station of alignment
                    MatSlopeStasLst(2, i) = Abs(EndStaEQ - StStaEQ)  'length

                    MatDescLst(0, i) = rsTemp.Fields(2).Value

                    If IsDBNull(rsTemp.Fields(3).Value) Then
                        MatDescLst(1, i) = "0"
                    Else
                        MatDescLst(1, i) = rsTemp.Fields(3).Value
                    End If
                    If IsDBNull(rsTemp.Fields(6).Value) Then
                        MatSymID(i) = 0
                    Else
                        MatSymID(i) = rsTemp.Fields(6).Value
                    End If
                    If IsDBNull(rsTemp.Fields(8).Value) Then
                        MatDescLst(2, i) = "9999"
                    Else
                        If rsTemp.Fields(8).Value = 0 Then
                            MatDescLst(2, i) = "9999"
                        Else
                            MatDescLst(2, i) = rsTemp.Fields(8).Value
                        End If
                    End If

                    i = i + 1
                End If
                rsTemp.MoveNext()
            End While
            ' This is reached only when every row was read without error, and the count i is then
            ' returned.
            rsTemp.Close()
            rsTemp = Nothing
            readMatCat = i

        Catch ex As Exception
            ' On failure the recordset is closed if it is still open, and 0 is returned even
            ' though the arrays may already hold columns written before the error.
            If rsTemp IsNot Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then
                rsTemp.Close()
            End If
            readMatCat = 0
        End Try

    End Function

End Class
