' Builds the sheet layout for the current group and clears tagged labels from the drawing.
' calc_shtStas reads each stored sheet row for GroupID from the sheet table into the shared sht*
' arrays, one index per sheet in sheet-number order. When the group has no rows, it generates
' sheets by cutting the alignment into equal lengths instead. During generation, calc_SStaFromHSta
' turns a horizontal station into a slope station through the shared fields ptCalcX, ptCalcY and
' ptSlopeSta, and calc_HStaFromSSta does the reverse. DeleteStationLabels erases drawing entities
' that carry XData under a given application name.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class glbUtils


    ''' <summary>
    ''' Returns the number of sheets placed in the shared arrays, or 0 on any error. iNos is both
    ''' input and output: reading rows sets it to the row count. When the group has no rows, the
    ''' value passed in is taken as the number of sheets to generate, and ips as the horizontal
    ''' length of each one.
    ''' </summary>
    Function calc_shtStas(ByRef iNos As Integer, ByRef tlf As Double, ByRef ips As Double) As Integer
        Dim SheetCls As New BSD_Sheet_Cls
        Dim i As Integer
        Dim pltOffset As Integer

        On Error GoTo ErrorHandler
        Dim srcForShts As String
        Dim Esta As Double
        i = 0
        srcForShts =
            "select [SID], [SheetNo], [Beg_Sta], [End_Sta], [dwgname], [dwgno], [VOffset], [Beg_StaEQ], [End_StaEQ], [Modified], [MidLeftPtX]," &
            "[MidLeftPtY], [MidRightPtX],[MidRightPtY],[MSImage], [MSXref], [PSXref], [Built], [BuiltFile] from [sheet] where " &
            " [GroupID] = " & CStr(GroupID) & " order by [sheetno]"

        ' Resets the shared arrays to one element each so data from an earlier group does not
        ' carry over; they are resized once the row count is known.
        ReDim shtStas(1, 0)
        ReDim shtStasEQ(1, 0)
        ReDim shtDwgs(0)
        ReDim shtDwgNo(0)
        ReDim shtVOffsets(0)
        ReDim shtModified(0)
        ReDim shtModPts(3, 0)
        ReDim shtSheetNo(0)
        ReDim shtSheetIndx(0)
        Dim shtMSXrefs(0) As Object
        Dim shtPSXrefs(0) As Object
        Dim shtMSImage(0) As Object
        ReDim shtBuilt(0)
        ReDim shtBuiltFile(0)
        Dim rsShts = New ADODB.Recordset

        ' The shared connection is opened only when closed and is left open for later calls.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        With SheetCls
            ' A keyset cursor makes RecordCount report the row count before reading, so the arrays
            ' can be sized once up front.
            rsShts.Open(srcForShts, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Dim lRecordCount As Long
            lRecordCount = rsShts.RecordCount
            ' With no rows the upper bound becomes -1, so the arrays stay empty until the
            ' generating branch below redims them.
            ReDim Preserve shtStas(1, lRecordCount - 1)
            ReDim Preserve shtStasEQ(1, lRecordCount - 1)
            ReDim Preserve shtDwgs(lRecordCount - 1)
            ReDim Preserve shtDwgNo(lRecordCount - 1)
            ReDim Preserve shtVOffsets(lRecordCount - 1)
            ReDim Preserve shtModified(lRecordCount - 1)
            ReDim Preserve shtModPts(3, lRecordCount - 1)
            ReDim Preserve shtSheetNo(lRecordCount - 1)
            ReDim Preserve shtSheetIndx(lRecordCount - 1)
            ReDim Preserve shtMSXrefs(lRecordCount - 1)
            ReDim Preserve shtPSXrefs(lRecordCount - 1)
            ReDim Preserve shtMSImage(lRecordCount - 1)
            ReDim Preserve shtBuilt(lRecordCount - 1)
            ReDim Preserve shtBuiltFile(lRecordCount - 1)
            Do While rsShts.EOF = False
                .SID = rsShts.Fields(0).Value
                .SheetNo = rsShts.Fields(1).Value
                .Beg_Sta = rsShts.Fields(2).Value
                .End_Sta = rsShts.Fields(3).Value
                .DWGName = rsShts.Fields(4).Value
                .DWGNo = rsShts.Fields(5).Value
                .VOffset = rsShts.Fields(6).Value
                .Beg_StaEQ = rsShts.Fields(7).Value
                .End_StaEQ = rsShts.Fields(8).Value
                ' A null Modified is stored as 0.
                If IsDBNull(rsShts.Fields(9).Value) Then
                    .Modified = 0
                Else
                    .Modified = rsShts.Fields(9).Value
                End If

                If pltOffset = 1 Then
                    .MidLeftPtX = rsShts.Fields(10).Value
                    .MidLeftPtY = rsShts.Fields(11).Value
                    .MidRightPtX = rsShts.Fields(12).Value
                    .MidRightPtY = rsShts.Fields(13).Value
                End If
                ' Every shared array describes the same sheet at the same index i, which follows
                ' sheet-number order.
                shtStas(0, i) = .Beg_Sta
                shtStas(1, i) = .End_Sta
                shtStasEQ(0, i) = .Beg_StaEQ
                shtStasEQ(1, i) = .End_StaEQ
                shtDwgs(i) = .DWGName
                shtDwgNo(i) = .DWGNo
                shtVOffsets(i) = .VOffset
                shtModified(i) = .Modified
                shtModPts(0, i) = .MidLeftPtX
                shtModPts(1, i) = .MidLeftPtY
                shtModPts(2, i) = .MidRightPtX
                shtModPts(3, i) = .MidRightPtY
                shtSheetNo(i) = .SheetNo
                shtSheetIndx(i) = .SheetNo
                ' A null column leaves the array slot at its default instead of raising a
                ' conversion error.
                If Not IsDBNull(rsShts.Fields(14).Value) Then
                    .MSImage = rsShts.Fields(14).Value
                    shtMSImage(i) = .MSImage
                End If

                If Not IsDBNull(rsShts.Fields(15).Value) Then
                    .MSXref = rsShts.Fields(15).Value
                    shtMSXrefs(i) = .MSXref
                End If

                If Not IsDBNull(rsShts.Fields(16).Value) Then
                    .PSXref = rsShts.Fields(16).Value
                    shtPSXrefs(i) = .PSXref
                End If

                If Not IsDBNull(rsShts.Fields(17).Value) Then
                    .Built = rsShts.Fields(17).Value
                    shtBuilt(i) = .Built
                End If

                If Not IsDBNull(rsShts.Fields(18).Value) Then
                    .BuiltFile = rsShts.Fields(18).Value
                    shtBuiltFile(i) = .BuiltFile
                End If

                i = i + 1
                ' iNos tracks rows read so far, so an error partway through leaves it at the
                ' partial count while the function returns 0.
                iNos = i
                rsShts.MoveNext()
            Loop
            rsShts.Close()

            ' With no stored sheets, sheets are laid out from the alignment's first station
            ' alignSTAs(0) to its last, alignSTAs(SBoxCount). For example, with stations 1000 to
            ' 3500, iNos 3 and ips 1000, the loop makes 1000-2000 and 2000-3000, and the final
            ' sheet covers 3000-3500.
            If i = 0 Then
                Dim Lstation As Double
                Dim SBoxCount As Integer
                SBoxCount = UBound(alignSTAs)

                ReDim shtStas(1, 0)
                ReDim shtStasEQ(1, 0)
                ReDim shtDwgs(0)
                ReDim shtDwgNo(0)
                ReDim shtVOffsets(0)
                ReDim shtModified(0)
                ReDim shtModPts(3, 0)
                ReDim shtSheetNo(0)
                ReDim shtSheetIndx(0)

                ReDim shtMSXrefs(0)
                ReDim shtPSXrefs(0)
                ReDim shtMSImage(0)
                Lstation = alignSTAs(0)
                Esta = Lstation
                ' With a single alignment station nothing is generated, and the function returns 0
                ' with one-element default arrays.
                If SBoxCount > 0 Then
                    ' Every sheet but the last spans exactly ips, and the arrays grow by one per
                    ' sheet. An iNos of 1 skips the loop, so the single sheet spans the whole
                    ' alignment.
                    For i = 0 To iNos - 2
                        ReDim Preserve shtStas(1, i)
                        ReDim Preserve shtStasEQ(1, i)
                        ReDim Preserve shtDwgs(i)
                        ReDim Preserve shtDwgNo(i)
                        ReDim Preserve shtVOffsets(i)
                        ReDim Preserve shtModified(i)
                        ReDim Preserve shtModPts(3, i)
                        ReDim Preserve shtSheetNo(i)
                        ReDim Preserve shtSheetIndx(i)
                        ReDim Preserve shtMSXrefs(i)
                        ReDim Preserve shtPSXrefs(i)
                        ReDim Preserve shtMSImage(i)

                        shtStas(0, i) = Lstation
                        shtStas(1, i) = Lstation + ips
                        shtStasEQ(0, i) = Esta
                        shtStasEQ(1, i) = Lstation + ips
                        ' GroupStaType 1 converts the sheet end to a slope station for the
                        ' equation range and carries it forward as the next equation start.
                        ' Otherwise the equation stations advance by ips like the horizontal ones.
                        If GroupStaType = 1 Then
                            ' ptSlopeSta is the ByRef target, so the converted value lands in the
                            ' same shared field read on the next line.
                            calc_SStaFromHSta(Lstation + ips, ptSlopeSta)
                            shtStasEQ(1, i) = ptSlopeSta
                            Esta = ptSlopeSta
                        Else
                            Esta = Esta + ips
                        End If
                        ' A generated drawing name and number is the 1-based sheet number padded
                        ' to four digits, such as 0001.
                        shtDwgs(i) = Format(i + 1, "0000")
                        shtDwgNo(i) = Format(i + 1, "0000")
                        shtVOffsets(i) = 0
                        shtModified(i) = 0
                        shtModPts(0, i) = 0
                        shtModPts(1, i) = 0
                        shtModPts(2, i) = 0
                        shtModPts(3, i) = 0
                        shtSheetNo(i) = i + 1
                        shtSheetIndx(i) = i + 1
                        Lstation = Lstation + ips
                    Next

                    ' After the For loop, i equals iNos - 1, the slot for the last sheet. That
                    ' sheet starts where the previous one ended and stops at the alignment's last
                    ' station, so whatever length remains lands here.
                    ReDim Preserve shtStas(1, iNos - 1)
                    ReDim Preserve shtStasEQ(1, iNos - 1)
                    ReDim Preserve shtDwgs(iNos - 1)
                    ReDim Preserve shtDwgNo(iNos - 1)
                    ReDim Preserve shtVOffsets(iNos - 1)
                    ReDim Preserve shtModified(iNos - 1)
                    ReDim Preserve shtModPts(3, iNos - 1)
                    ReDim Preserve shtSheetNo(iNos - 1)
                    ReDim Preserve shtSheetIndx(iNos - 1)

                    ReDim Preserve shtMSXrefs(iNos - 1)
                    ReDim Preserve shtPSXrefs(iNos - 1)
                    ReDim Preserve shtMSImage(iNos - 1)
                    shtStas(0, i) = Lstation
                    shtStas(1, i) = alignSTAs(SBoxCount)
                    shtStasEQ(0, i) = Esta
                    shtStasEQ(1, i) = alignSTAs(SBoxCount)
                    shtDwgs(i) = Format(i + 1, "0000")
                    shtDwgNo(i) = Format(i + 1, "0000")
                    shtVOffsets(i) = 0
                    shtModified(i) = 0
                    shtModPts(0, i) = 0
                    shtModPts(1, i) = 0
                    shtModPts(2, i) = 0
                    shtModPts(3, i) = 0
                    shtSheetNo(i) = i + 1
                    shtSheetIndx(i) = i + 1
                    ' Counting the last sheet makes i equal iNos, the value returned.
                    i = i + 1
                End If
            End If
            ' After reading stored rows this is the row count. After generating sheets it is the
            ' number of sheets made.
            calc_shtStas = i
        End With
        Exit Function
' Any error closes the recordset with errors ignored, in case it is already closed, and reports 0
' sheets. The shared arrays keep whatever was filled before the error.
ErrorHandler:
        On Error Resume Next
        rsShts.Close()
        calc_shtStas = 0
        Exit Function
    End Function
    ''' <summary>
    ''' Finds the point at Hstation, takes its distance through calcdis into an Integer, and lets
    ''' calcsta compute stations for that point before returning the shared ptSlopeSta. It relies on
    ''' calc_ptFromHSta setting ptCalcX and ptCalcY before they are read.
    ''' </summary>
    Sub calc_SStaFromHSta(ByVal Hstation As Double, ByRef ReturnedSlopeStation As Double)
        Dim TransLength As Integer
        Dim Hvalue As Double
        Hvalue = Hstation
        calc_ptFromHSta(Hvalue, 15)
        TransLength = calcdis(ptCalcX, ptCalcY)
        calcsta(ptCalcX, ptCalcY, 0, TransLength, False)
        ReturnedSlopeStation = ptSlopeSta
        Exit Sub
    End Sub

    ''' <summary>
    ''' Mirrors calc_SStaFromHSta: it finds the point at a slope station and returns the shared
    ''' ptStation left by calcsta. The result comes back only through ReturnedHorizontal.
    ''' </summary>
    Function calc_HStaFromSSta(ByVal SlopeStation As Double, ByRef ReturnedHorizontal As Double)
        Dim TransLength As Integer
        Dim Lvalue As Double
        Lvalue = SlopeStation
        calc_ptFromSSta(Lvalue, 15)
        TransLength = calcdis(ptCalcX, ptCalcY)
        calcsta(ptCalcX, ptCalcY, 0, TransLength, False)
        ReturnedHorizontal = ptStation
        Exit Function
    End Function


    ''' <summary>
    ''' Erases every TEXT, LINE, POLYLINE or INSERT entity in the active drawing whose XData is
    ''' registered under appnm. On Error Resume Next lets the loop continue past entities that raise
    ''' errors.
    ''' </summary>
    Public Function DeleteStationLabels(ByRef appnm As String) As Integer
        Dim gTYPE(0) As Short
        Dim gDATA(0) As Object
        Dim SS1 As AcadSelectionSet
        Dim tEnt As AcadEntity
        Dim etype As Object
        Dim typeName As Object
        On Error Resume Next
        ThisDrawing = Application.DocumentManager.MdiActiveDocument.GetAcadDocument
        ' Add fails when a set named SS1 already exists, for example one left by a run that
        ' stopped before deleting it. That set is then deleted and the name reused.
        SS1 = ThisDrawing.SelectionSets.Add("SS1")
        If Err.Number <> 0 Then
            ThisDrawing.SelectionSets.Item("SS1").Delete()
            SS1 = ThisDrawing.SelectionSets.Add("SS1")
        End If
        ' Group code 0 filters by entity type, and the comma list matches any of the four types;
        ' acSelectionSetAll searches the whole drawing.
        gTYPE(0) = 0
        gDATA(0) = "TEXT,LINE,POLYLINE,INSERT"
        SS1.Select(AcSelect.acSelectionSetAll,,, gTYPE, gDATA)

        For Each tEnt In SS1
            ' GetXData fills etype with the values stored for appnm, the first being the
            ' application name itself, so a match on element 0 marks an entity tagged by that
            ' application.
            tEnt.GetXData(appnm, typeName, etype)
            If Not (etype Is Nothing) Then
                If etype(0) = appnm Then
                    tEnt.Erase()
                End If
            End If
        Next
        ' Deleting the set frees the SS1 name for the next call.
        ThisDrawing.SelectionSets.Item("SS1").Delete()

    End Function


End Class
