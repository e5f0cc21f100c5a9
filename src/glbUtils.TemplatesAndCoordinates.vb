' Works on the active AutoCAD drawing and on shared alignment state. Two deletion routines collect
' everything on one layer into a temporary selection set named "SS1" and erase entities according
' to their extended data under an application name. Two projection routines convert between plan
' coordinates and latitude/longitude through a COM projection object set up from the shared
' ProjectionParam string, and AngleToString formats radians as degrees, minutes and seconds.
' GetAlignments refreshes the shared Alignments data set for the current project. calc_XYFromHSta
' then turns a station into a point using the shared arrays alignSTAs, alignPTs and alignBulg, and
' writes the result to ptCalcX, ptCalcY and ptCalcAng.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports TORRAVIO_DataTypes
Imports TORRAVIO_Acad_Utilities
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class glbUtils

    Public Function DeleteTemplates(ByRef appnm As String, Optional ByRef LayerName As String = "TEMPLATE") As Integer
        Dim lay, ext
        Dim acadSelSet As AcadSelectionSet
        Dim GpCd(0) As Short
        Dim DtVal(0) As Object

        Try
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try


        ' The set is added before the Try, so Finally deletes it only once it exists; "SS1" must
        ' be absent when this runs, because both deletion routines use that name.
        acadSelSet = ThisDrawing.SelectionSets.Add("SS1")
        ' Group code 8 filters by layer name, so only entities on LayerName are selected.
        GpCd(0) = 8
        DtVal(0) = LayerName
        ' Passing the arrays through Object variables lets interop hand them to the COM filter
        ' arguments as variants.
        Dim sysGpCd As Object = GpCd
        Dim stDtVal As Object = DtVal
        Try
        acadSelSet.Select(AcSelect.acSelectionSetAll, Missing.Value, Missing.Value, sysGpCd, stDtVal)

        ' Only objects on the layer that carry extended data under appnm are erased; lay stays
        ' Nothing when they carry none.
        For Each acadObj In acadSelSet
            acadObj.GetXData(appnm, lay, ext)
            If lay IsNot Nothing Then
                acadObj.Erase()
            End If
        Next acadObj
        Finally
        ' Removing the set frees the name "SS1" for the next call of either deletion routine, even
        ' when an erase fails.
        ThisDrawing.SelectionSets.Item("SS1").Delete()
        End Try

    End Function
    Public Function DeleteTemplate(ByRef appnm As String, layername As String, sxdata As Object) As Integer
        Dim lay, ext
        Dim acadSelSet As AcadSelectionSet
        Dim GpCd(0) As Short
        Dim DtVal(0) As Object

        Try
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try


        acadSelSet = ThisDrawing.SelectionSets.Add("SS1")
        GpCd(0) = 8
        DtVal(0) = layername
        Dim sysGpCd As Object = GpCd
        Dim stDtVal As Object = DtVal
        Try
        acadSelSet.Select(AcSelect.acSelectionSetAll, Missing.Value, Missing.Value, sysGpCd, stDtVal)

        ' ext receives the values of the entity's extended data for appnm and stays Nothing when
        ' the entity has none. Those entities are skipped.
        For Each acadObj In acadSelSet
            acadObj.GetXData(appnm, lay, ext)
            If Not IsNothing(ext) Then
                ' Only items 2 and 3 are compared. For example, sxdata(2)="A" and sxdata(3)=5
                ' erase every entity on the layer whose data holds "A" and 5 at those positions.
                ' VB's And evaluates both comparisons.
                If sxdata(2) = ext(2) And ext(3) = sxdata(3) Then
                    acadObj.Erase()
                End If
            End If

        Next acadObj
        Finally
        ThisDrawing.SelectionSets.Item("SS1").Delete()
        End Try

    End Function
    Public Function calc_LL(ByVal X As Double, ByVal Y As Double, Optional ByVal lat As Double = -1, Optional ByVal lng As Double = -1) As Torravio_Point

        Dim Output As Torravio_Point = New Torravio_Point
        ' uses the melvovo projection demo for Lat/Long
        Try
            Dim objProj As New MELVOVOProjectionLib.Projection
            objProj.Initialize(BuildInitArray(ProjectionParam))
            ' Inverse writes the result by reference into Output, longitude first and latitude
            ' second.
            objProj.Inverse(X, Y, False, Output.Longitude, Output.latitude)
            objProj.Terminate()
            objProj = Nothing
            Return Output
        Catch ex As COMException
            ' On a COM failure both coordinates become 0, and Output is returned below.
            Output.latitude = New Double
            Output.Longitude = New Double
        End Try
        Return Output
    End Function
    Public Function calc_XY(ByVal L1 As Double, ByVal L2 As Double, Optional ByVal X As Double = -1, Optional ByVal Y As Double = -1) As TORRAVIO_Point2d

        Dim Output As TORRAVIO_Point2d = New TORRAVIO_Point2d
        ' uses the melvovo projection demo for Lat/Long
        Try
            Dim objProj As New MELVOVOProjectionLib.Projection
            objProj.Initialize(BuildInitArray(ProjectionParam))
            objProj.Forward(L1, L2, False, Output.X, Output.y)
            objProj.Terminate()
            objProj = Nothing
            Return Output
        Catch ex As COMException
            ' A COM failure yields the point (0,0), which cannot be told apart from a real origin
            ' result.
            Output.X = New Double
            Output.y = New Double
        End Try
        Return Output
    End Function
    Public Function BuildInitArray(ByVal initString As String)

        ' Each single space splits, so two spaces in a row produce an empty element.
        Return Split(initString, " ")

    End Function
    Public Function AngleToString(ByVal Angle As Double, ByVal Unts As Autodesk.AutoCAD.Interop.Common.AcAngleUnits, ByVal Prec As Long) As String


        ' The angle is taken as radians. Int floors, so -0.5 rad gives -29 degrees and 21' 08",
        ' not -28.
        Dim dbl As Double = Angle * 180 / pi
        Dim degs As Integer = Int(dbl)
        Dim Min As Integer
        Dim mind As Double = (dbl - degs) * 60
        Dim Sec As Integer
        Min = Int(mind)
        ' Assigning the Double to an Integer rounds. For example, 0.5 rad is 28.6479°, which gives
        ' 28d, minutes 38.873 and seconds 52.40, rounded to 52.
        Sec = (mind - Min) * 60


        If Format(Min, "0#") > 59 Then
            degs += 1
            Min = 0
        End If
        ' Rounding can make seconds 60. They then carry into the minutes, and the check below
        ' carries any resulting 60 minutes into degrees.
        If Format(Sec, "0#") > 59 Then
            Min += 1
            Sec = 0
        End If
        If Format(Min, "0#") > 59 Then
            degs += 1
            Min = 0
        End If
        Return CStr(degs) & "d" & Format(Min, "0#") & "'" & Format(Sec, "0#") & """"


    End Function


    Public Sub GetAlignments()

        Dim Conn As New ADODB.Connection
        Dim Rcd As New ADODB.Recordset
        Dim SqlStr As String

        ' Blocks the calling thread for half a second before the query runs.
        Thread.Sleep(500)

        SqlStr = "SELECT Alignment.AID, Alignment.Name, Alignment.Description, alignment.Beg_Station, " &
            "alignment.Beg_MP,Alignment.Date_Created ,alignment.Handle,alignment.EType,alignment.MatKey," & "alignment.Length,alignment.SlopeLength,alignment.MastDWG,alignment.GroupID " &
            "FROM alignment WHERE ((Alignment.ProjID)= " & ProjectID & " And (Active is null OR Active = True))"
        If ConnectionType = ConnectionType.SQLServer Then
            ' Every occurrence of "True" is replaced, and only the Active test contains it. SQL
            ' Server takes the bit value 1 there.
            SqlStr = SqlStr.Replace("True", "1")
        End If
        Try
            If Conn.State = ADODB.ObjectStateEnum.adStateClosed Then
                Conn.Open(DwgDB)
            End If
            Rcd.Open(SqlStr, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Try
                Alignments.Clear()

            Catch ex As Exception

            End Try
            ' The ADO recordset is loaded into the table "Alignment" of Alignments, and the shared
            ' binding source is rebuilt over that table.
            MyDa.Fill(Alignments, Rcd, "Alignment")
            Skyline_Globals.Al = New BindingSource(Alignments, "Alignment")
            If Conn.State = ADODB.ObjectStateEnum.adStateOpen Then
                Conn.Close()

            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try


    End Sub
    Public Function calc_XYFromHSta(ByRef stSta As Double, Optional ByRef staprec As Double = 10) As Torravio_Point
        ' Stores the calculated X and Y coordinate in variables ptCalcX and ptCalcY.


        Dim maxstaloop, i
        Dim calval, tempA(2), tempBS(2), lineAng As Double
        Dim tempval
        Dim az, chda, chdt As Double
        Dim pta(2) As Double
        Dim cip As Double
        Dim lawya, ang
        Dim cbsx, lawxa As Double
        Dim tpx As New Torravio_Point


        ' With fewer than two stations the loop is skipped, and a default point comes back without
        ' touching ptCalcX or ptCalcY.
        maxstaloop = UBound(alignSTAs)


        ' Complicated since we must look for the correct chunk.
        If maxstaloop > 0 Then
            For i = 0 To maxstaloop
                ' Because staprec is ByRef and recomputed here from stSta on every pass, the
                ' caller's value is overwritten and the passed value is never used.
                staprec = Len(stSta) - InStr(1, stSta, ".", vbTextCompare) + 1
                ' The first vertex whose station is at or past stSta is returned with angle 0.
                ' Stations before the first vertex therefore snap to vertex 0.
                If stSta <= alignSTAs(i) Or stSta <= Math.Round(alignSTAs(i), CInt(staprec)) Then
                    ptCalcX = alignPTs(0, i)

                    ptCalcY = alignPTs(1, i)
                    ptCalcAng = 0
                    tpx.x = ptCalcX
                    tpx.y = ptCalcY

                    Return tpx
                End If


                If alignSTAs(i) < stSta And i < maxstaloop Then
                    If alignSTAs(i + 1) > stSta Or alignSTAs(i + 1) = stSta Then
                        ' load data
                        If alignBulg(i) = 0 Then
                            ' Stations divided by UnitSF give drawing units. With UnitSF 1,
                            ' station 1050 on a segment starting at 1000 lies 50 units along it,
                            ' toward the next vertex.
                            calval = (stSta - alignSTAs(i)) / UnitSF
                            tempA(0) = alignPTs(0, i)
                            tempA(1) = alignPTs(1, i)
                            tempA(2) = 0
                            tempBS(0) = alignPTs(0, i + 1)
                            tempBS(1) = alignPTs(1, i + 1)
                            tempBS(2) = 0
                            lineAng = BSD_Acad_Utilities.AngleFromXAxis(tempA, tempBS)
                            ptCalcAng = lineAng
                            tempval = BSD_Acad_Utilities.PolarPoint(tempA, lineAng, calval)
                            ptCalcX = tempval(0)
                            ptCalcY = tempval(1)
                            tpx.x = ptCalcX
                            tpx.y = ptCalcY
                            Return tpx
                        Else
                            ' cip is the chord between the arc's end vertices in drawing units,
                            ' and ang is its included angle, 4·atan|bulge|.
                            cip = Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i + 1), alignPTs(1, i + 1))
                            tempA(0) = alignPTs(0, i)
                            tempA(1) = alignPTs(1, i)
                            tempA(2) = 0
                            pta(0) = alignPTs(0, i + 1)
                            pta(1) = alignPTs(1, i + 1)
                            pta(2) = 0
                            lawya = BSD_Acad_Utilities.AngleFromXAxis(tempA, pta)

                            ang = 4 * Math.Atan(Math.Abs(alignBulg(i)))

                            ' Radius is half the chord over the sine of half the included angle.
                            ' For bulge 1 this is half the chord. UnitSF brings it to station units.
                            lawxa = cip * UnitSF * 0.5 / Math.Sin(2 * Math.Atan(Math.Abs(alignBulg(i))))

                            ' The point is placed backward from the end vertex. chda is the arc
                            ' length still left to the end, and chdt is the central angle it
                            ' spans.
                            chda = alignSTAs(i + 1) - stSta

                            chdt = chda / lawxa

                            ' This is the chord of the remaining arc in drawing units. Take bulge
                            ' 1, chord 20 and UnitSF 1: the radius is 10. A remaining arc of
                            ' 15.708 gives chdt = π/2 and a chord of 14.142.
                            cbsx = 2 * lawxa * Math.Sin(chdt * 0.5) / UnitSF


                            If alignBulg(i) > 0 Then
                                ' A positive bulge turns counterclockwise, and az is the end
                                ' tangent reversed, so it points back along the arc. ptCalcAng is
                                ' that backward tangent carried to the new point, which is
                                ' opposite in sense to the straight-segment angle.
                                az = lawya + ang * 0.5 + D2R(180.0)

                                tempval = BSD_Acad_Utilities.PolarPoint(pta, az - (chdt * 0.5), cbsx)

                                ptCalcAng = az - chdt
                            Else
                                az = lawya - ang * 0.5 + D2R(180.0)

                                tempval = BSD_Acad_Utilities.PolarPoint(pta, az + (chdt * 0.5), cbsx)
                                ptCalcAng = az + chdt

                            End If
                            ptCalcX = tempval(0)
                            ptCalcY = tempval(1)

                            tpx.x = ptCalcX
                            tpx.y = ptCalcY
                            Return tpx

                        End If

                    End If

                End If

            Next
        End If
        ' Stations past the last vertex return a default point.
        Return tpx

    End Function

End Class
