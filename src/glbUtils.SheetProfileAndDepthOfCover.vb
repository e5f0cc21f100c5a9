' Profile and depth-of-cover routines work on surfaces stored as station/elevation rows in the
' SurfDef table of the drawing's ADODB database, and on profile arrays shared across the glbUtils
' class. calc_shtProf clips the shared ProfStas/ProfElev profile to one sheet's station window and
' interpolates points at the window ends. It leaves the result in shtProfPts, with the elevation
' range in shtMinEl and shtMaxEl. calcDOC interpolates the NGSID surface at each station of the
' TOPSID surface through calc_slope and writes the elevation difference into the DOC column.
' readCurrentDOCData reads stored DOC values for a sheet's station range into ProfCurrentShtSta
' and ProfCurrentShtDOC.
Imports System.IO
Imports System.Globalization

Imports System.Windows.Forms

Imports ADODB

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports Microsoft.Win32

Imports System.Math

Imports bsd
Imports bsd.UUtilities

Partial Public Class glbUtils
    ''' <summary>
    ''' Returns 1 when ProfStas is empty or unallocated, and 0 after clipping. The neighbour tests
    ''' below treat ProfStas as ascending and ProfElev as the matching elevations.
    ''' </summary>
    Public Function calc_shtProf(ByRef stSta As Double, ByRef endsta As Double, Optional ByRef AvgLast As Object = True, Optional ByRef ExactValue As Boolean = False) As Integer

        Dim i As Integer
        Dim ProfJ As Integer

        Dim LpTxt As Object
        Dim LpTxt_ As Object
        Dim P1(2) As Double
        Dim P2(2) As Double
        Dim Ang As Double
        Dim sngRise As Object

        Try
            ' If no drawing is active, the function shows a message and returns before the shared
            ' profile state is touched.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument
        Catch
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbInformation, "Information")
            Exit Function
        End Try
        ' These sentinels are replaced by the first real elevation; if no point reaches shtProfPts
        ' they stay at plus and minus one million.
        shtMinEl = 1000000.0#
        shtMaxEl = -1000000.0#

        ' Resets the output to a single column, which stays zero-filled if no point is added
        ' below.
        ReDim shtProfPts(1, 0)

        i = 0

        Try
            ' UBound throws on an unallocated array, so an unset ProfStas also ends up as -1 and
            ' leads to a return of 1.
            ProfJ = UBound(ProfStas)
        Catch
            ProfJ = -1
        End Try

        If ProfJ < 0 Then
            calc_shtProf = 1
        Else

            For LpTxt = 0 To ProfJ
                ' Points inside the window, with both ends inclusive, are copied unchanged.
                If (stSta <= ProfStas(LpTxt)) And (ProfStas(LpTxt) <= endsta) Then
                    ReDim Preserve shtProfPts(1, i)
                    shtProfPts(0, i) = ProfStas(LpTxt)
                    shtProfPts(1, i) = ProfElev(LpTxt)

                    If LpTxt = 0 Then
                        If ProfElev(0) < shtMinEl Then shtMinEl = ProfElev(LpTxt)
                    Else
                        If ProfElev(LpTxt) < shtMinEl Then shtMinEl = ProfElev(LpTxt)
                    End If

                    If ProfElev(LpTxt) > shtMaxEl Then shtMaxEl = ProfElev(LpTxt)

                    i = i + 1

                ElseIf ((ProfStas(LpTxt) < stSta) And (LpTxt < ProfJ)) Then

                    ' Only the last point before stSta has a successor beyond stSta, so at most
                    ' one start point is inserted. If the successor equals stSta exactly, nothing
                    ' is inserted here because that point is copied on the next pass.
                    If (ProfStas(LpTxt + 1) > stSta) Then

                        ' With ExactValue the rise stays 0, so the start point takes the elevation
                        ' of the last point before the window.
                        If Not (ExactValue) Then
                            LpTxt_ = (stSta - ProfStas(LpTxt))
                            P1(0) = ProfStas(LpTxt)
                            P1(1) = ProfElev(LpTxt)
                            P1(2) = 0.0#

                            P2(0) = ProfStas(LpTxt + 1)
                            P2(1) = ProfElev(LpTxt + 1)
                            P2(2) = 0.0#

                            ' The rise is the offset times the tangent of the segment angle, which
                            ' is the segment slope. For example, points (100, 50) and (200, 60)
                            ' with stSta 150 give an offset of 50, a tangent of 0.1, a rise of 5
                            ' and an elevation of 55.
                            Ang = BSD_Acad_Utilities.AngleFromXAxis(P1, P2)

                            If (Ang < BSD_Cmath.D2R(90)) Or (Ang > BSD_Cmath.D2R(270)) Then
                                sngRise = LpTxt_ * Tan(Ang)
                            Else
                                ' For angles between the D2R(90) and D2R(270) bounds, the full
                                ' elevation difference to the next point is used instead of the
                                ' tangent.
                                sngRise = ProfElev(LpTxt + 1) - ProfElev(LpTxt)
                            End If
                        Else
                            sngRise = 0
                        End If

                        ReDim Preserve shtProfPts(1, i)
                        shtProfPts(0, i) = stSta
                        shtProfPts(1, i) = ProfElev(LpTxt) + sngRise

                        If (ProfElev(LpTxt) + sngRise) < shtMinEl Then shtMinEl = ProfElev(LpTxt) + sngRise
                        If (ProfElev(LpTxt) + sngRise) > shtMaxEl Then shtMaxEl = ProfElev(LpTxt) + sngRise

                        i = i + 1

                    End If

                ElseIf ((ProfStas(LpTxt) > endsta) And (AvgLast = True)) Then
                    If (LpTxt > 0) Then
                        If ProfStas(LpTxt - 1) < endsta Then
                            LpTxt_ = (endsta - ProfStas(LpTxt - 1))

                            P1(0) = ProfStas(LpTxt - 1)
                            P1(1) = ProfElev(LpTxt - 1)
                            P1(2) = 0.0#

                            P2(0) = ProfStas(LpTxt)
                            P2(1) = ProfElev(LpTxt)
                            P2(2) = 0.0#

                            Ang = BSD_Acad_Utilities.AngleFromXAxis(P1, P2)

                            If (Ang < BSD_Cmath.D2R(90)) Or (Ang > BSD_Cmath.D2R(270)) Then
                                sngRise = LpTxt_ * Tan(Ang)
                            Else
                                sngRise = ProfElev(LpTxt) - ProfElev(LpTxt - 1)
                            End If

                            ReDim Preserve shtProfPts(1, i)
                            shtProfPts(0, i) = endsta
                            shtProfPts(1, i) = ProfElev(LpTxt - 1) + sngRise

                            If (ProfElev(LpTxt - 1) + sngRise) < shtMinEl Then shtMinEl = ProfElev(LpTxt - 1) + sngRise
                            If (ProfElev(LpTxt - 1) + sngRise) > shtMaxEl Then shtMaxEl = ProfElev(LpTxt - 1) + sngRise

                            i = i + 1

                        End If
                    End If

                ElseIf ((ProfStas(LpTxt) > endsta) And (AvgLast = False) And (ExactValue)) Then
                    If (LpTxt > 0) Then
                        If ProfStas(LpTxt - 1) < endsta Then
                            LpTxt_ = (endsta - ProfStas(LpTxt - 1))

                            P1(0) = ProfStas(LpTxt - 1)
                            P1(1) = ProfElev(LpTxt - 1)
                            P1(2) = 0.0#

                            P2(0) = ProfStas(LpTxt)
                            P2(1) = ProfElev(LpTxt)
                            P2(2) = 0.0#

                            ReDim Preserve shtProfPts(1, i)
                            shtProfPts(0, i) = endsta
                            shtProfPts(1, i) = ProfElev(LpTxt - 1)

                            If ProfElev(LpTxt - 1) < shtMinEl Then shtMinEl = ProfElev(LpTxt - 1)
                            If ProfElev(LpTxt - 1) > shtMaxEl Then shtMaxEl = ProfElev(LpTxt - 1)

                            i = i + 1

                        End If
                    End If
                End If

            Next LpTxt

            calc_shtProf = 0
        End If

    End Function
    ''' <summary>
    ''' The sheet row must supply Beg_sta and End_sta, and the station range test is inclusive at
    ''' both ends.
    ''' </summary>
    Public Sub readCurrentDOCData(ByVal SurfID As Long, ByRef sht As DataRow)
        'Usage: used to read in data from .dwg and insert into ProfCurrentShtSta and ProfCurrentShtDOC Arrays
        On Error GoTo Err_

        Dim shtSurf As ADODB.Recordset = New ADODB.Recordset
        Dim SQL As String

        Dim qValue As Object

        ' Ordering by Station keeps the filled arrays ascending.
        SQL = "select * from [SurfDef] WHERE [SID] = " & SurfID & " order by [Station]"

        ' The shared connection is opened on demand and left open for later callers.
        If (globalDbs.State = ADODB.ObjectStateEnum.adStateClosed) Then
            globalDbs.Open(DwgDB)
        End If

        shtSurf.Open(SQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        qValue = 0

        ' If no row falls in range, both arrays keep their previous contents. Otherwise, the first
        ' match's ReDim Preserve to index 0 discards them.
        If shtSurf.RecordCount > 0 Then
            shtSurf.MoveFirst()

            While Not shtSurf.EOF
                If (shtSurf.Fields("Station").Value >= CDbl(sht("Beg_sta"))) And (shtSurf.Fields("Station").Value <= CDbl(sht("End_sta"))) Then
                    ReDim Preserve ProfCurrentShtDOC(qValue)
                    ReDim Preserve ProfCurrentShtSta(qValue)

                    ' Lets the form process messages during long reads.
                    System.Windows.Forms.Application.DoEvents()

                    ProfCurrentShtSta(qValue) = shtSurf.Fields("Station").Value
                    ProfCurrentShtDOC(qValue) = shtSurf.Fields("DOC").Value

                    qValue = qValue + 1

                End If
                shtSurf.MoveNext()
            End While
        End If
        shtSurf.Close()
        shtSurf = Nothing

        Exit Sub

' Any failure reports the error and closes the recordset, leaving the arrays partly filled.
Err_:
        MsgBox(Err.Description)
        If Not shtSurf Is Nothing Then
            If shtSurf.State <> ADODB.ObjectStateEnum.adStateClosed Then shtSurf.Close()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes depth of cover for every TOPSID row as the NGSID elevation interpolated at that
    ''' station minus the TOPSID elevation. Errors while reading NGSID end the sub before anything
    ''' is written.
    ''' </summary>
    Public Sub calcDOC(ByVal TOPSID As Long, ByVal NGSID As Long)
        Dim rsNGS As ADODB.Recordset = New ADODB.Recordset
        Dim rsTOP As ADODB.Recordset = New ADODB.Recordset

        Dim ctrcount As Integer
        Dim NGSCount As Integer

        Dim ctr As Integer

        Dim NGSsta() As Double = {}
        Dim NGSELEV() As Double = {}

        Dim SQL1 As String = "select [Station], [Elevation] from [SurfDef] where SID = " & TOPSID & " order by [Station]"
        Dim SQL2 As String = "select [Station], [Elevation] from [SurfDef] where SID = " & NGSID & " order by [Station]"
        Dim SQL3 As String = "select * from [SurfDef]"

        Dim rs As ADODB.Recordset = New ADODB.Recordset

        Dim RecordHasValue As Boolean = False

        'open ngs Table
        Try
            If (globalDbs.State = ADODB.ObjectStateEnum.adStateClosed) Then globalDbs.Open(DwgDB)

            rsNGS.Open(SQL2, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            'Re-Dim the arrays
            NGSCount = rsNGS.RecordCount

            ' An upper bound of NGSCount gives NGSCount+1 slots, and the searches below only use
            ' indexes 0 to NGSCount-1.
            ReDim NGSsta(NGSCount)
            ReDim NGSELEV(NGSCount)

            ctr = 0
            rsNGS.MoveFirst()
            Do While Not rsNGS.EOF
                'Set the elements
                NGSsta(ctr) = rsNGS.Fields("Station").Value
                NGSELEV(ctr) = rsNGS.Fields("Elevation").Value
                'increment
                ctr = ctr + 1
                'move to the next record
                rsNGS.MoveNext()
            Loop

            rsNGS.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            If rsNGS.State <> ADODB.ObjectStateEnum.adStateClosed Then rsNGS.Close()
            Exit Sub
        End Try

        ' This open is outside any Try, so its errors reach the caller.
        rsTOP.Open(SQL1, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ctrcount = rsTOP.RecordCount

        If Not rsTOP.EOF Then rsTOP.MoveFirst()

        ctr = 0

        Cursor.Current = Cursors.WaitCursor

        Dim PrevSTA_ As Double
        Dim PrevELEV_ As Double

        Dim NextSTA_ As Double
        Dim NextELEV_ As Double

        Dim Start_Elev As Double
        Dim End_Sta As Double

        Dim slope As Double

        Dim ThisSta As Double
        Dim ThisElev As Double

        Dim Index_ As Integer

        Dim Index1 As Integer
        Dim Index2 As Integer

        Dim tmpInverted As Boolean
        Dim prevInverted As Boolean

        While Not rsTOP.EOF
            ThisSta = rsTOP.Fields("Station").Value
            ThisElev = rsTOP.Fields("Elevation").Value

            ' Index2 becomes the first NGSID station at or after ThisSta. prevInverted ends True
            ' only when no such station exists, meaning ThisSta lies beyond the last one.
            For Index_ = 0 To NGSCount - 1
                If NGSsta(Index_) >= ThisSta Then
                    Index2 = Index_
                    prevInverted = False
                    Exit For
                Else
                    prevInverted = True
                End If
            Next

            ' Index1 becomes the last NGSID station at or before ThisSta. tmpInverted ends True
            ' only when ThisSta precedes the first one. An index that is not found keeps its value
            ' from the previous row.
            For Index_ = NGSCount - 1 To 0 Step -1
                If NGSsta(Index_) <= ThisSta Then
                    Index1 = Index_
                    tmpInverted = False
                    Exit For
                Else
                    tmpInverted = True
                End If
            Next

            ' Before the NGSID start, Index2 is 0, so the first segment is extended backwards.
            If tmpInverted Then
                PrevSTA_ = NGSsta(Index2)
                PrevELEV_ = NGSELEV(Index2)
                NextSTA_ = NGSsta(Index2 + 1)
                NextELEV_ = NGSELEV(Index2 + 1)
            Else
                ' Beyond the NGSID end, the last segment is extended forward.
                If prevInverted AndAlso Index1 > 0 Then
                    prevSta_ = ngsSta(index1 - 1)
                    prevELEV_ = ngsELEV(index1 - 1)
                    nextSta_ = ngsSta(index1)
                    nextELEV_ = ngsELEV(index1)
                Else
                    ' This is the bracketing pair. When ThisSta matches an NGSID station, both
                    ' indexes point to it and calc_slope returns 0, so that elevation is used
                    ' directly.
                    prevSta_ = ngsSta(index1)
                    prevELEV_ = ngsELEV(index1)
                    nextSta_ = ngsSta(index2)
                    nextELEV_ = ngsELEV(index2)
                End If
            End If

            'calculate slope between previous and next station"
            slope = calc_slope(PrevSTA_, PrevELEV_, NextSTA_, NextELEV_)

            'get Elevation of NGS at this station
            Start_Elev = PrevELEV_ + (ThisSta - PrevSTA_) * slope

            'determine doc
            End_Sta = Start_Elev - ThisElev

            'write out the depth of cover to dwg file
            Dim SQL As String

            ' The row is matched on station within 0.000001 and on exact elevation. The round-trip
            ' "R" format with invariant culture writes every digit with a dot decimal, so the
            ' elevation compares equal to the stored value.
            SQL = "Update SurfDef SET DOC=" & End_Sta.ToString("R", CultureInfo.InvariantCulture) & " WHERE (SID=" & TOPSID & " AND ABS(Station - " & ThisSta.ToString("R", CultureInfo.InvariantCulture) & ") < 0.000001 AND Elevation=" & ThisElev.ToString("R", CultureInfo.InvariantCulture) & ")"

            Try
                globalDbs.Execute(SQL)
                ctr = ctr + 1
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            rsTOP.MoveNext()
        End While

        rsTOP.Close()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rise over run between two points, used by calcDOC to interpolate the NGSID elevation.
    ''' </summary>
    Public Function calc_slope(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double

        Dim slope As Double

        ' Equal stations return a slope of 0 instead of dividing by zero, so the interpolated
        ' elevation is y1.
        If x2 = x1 Then
            slope = 0
        Else
            slope = (y2 - y1) / (x2 - x1)
        End If

        calc_slope = slope

    End Function
End Class
