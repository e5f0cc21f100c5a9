' Inserts a border block into paper space and fills in its attributes for one sheet. Title-block
' text comes from stored AlignmentDB settings. Station and mile/kilometre-post ranges come from
' the sheet's DataRow, and the attribute tag names to match come from the active border
' definition. The block is placed on the border layer, which is created if missing, and is tagged
' with extended data that ties it to the drawing database, alignment, sheet and master drawing.
' Results reach the caller only through the ByRef block reference and height.
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class glbDraw

    ''' <summary>
    ''' PT1 must hold at least three coordinates. hgt is used as the uniform X, Y and Z insertion
    ''' scale. shtrow must supply Beg_Sta, End_Sta, Beg_StaEQ, End_StaEQ and DwgName, and also Scale
    ''' when GroupType is 2.
    ''' </summary>
    Public Function InsertPSBorder(ByRef Name As String, ByRef PT1() As Double, ByRef hgt As Double,
    ByRef Aid As String, ByRef bdrlayer As String, ByRef sht As Integer, ByRef SID As Integer, ByVal activeborder As BSD_Borders_cls,
    ByVal shtrow As DataRow, ByRef blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)

        ' Refreshes the shared drawing handle so that the paper-space insert and the layer calls
        ' below act on whichever document is active now.
        Skyline_Globals.ThisDrawing = DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Dim sfrom, subs As String
        Dim tmp(4) As Short
        Dim data(4) As Object

        Dim vElements() As Object
        Dim i As Integer
        Dim n As Integer
        Dim nInvAtts As Integer = 0
        Dim stagfmt, dfmt As String
        Dim exeA1, exeA2, exeA3, Title1, Title2, DrawnBy, CheckedBy As String
        Dim HScale, VScale, DRDate, CHDate, AFE, ProjNum As String
        Dim Upper As Boolean
        Dim ST1 As String
        Dim mprec As Short
        Dim int1 As Short
        Dim invatts
        Dim PtSt() As Double

        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "Title1"
        Title1 = US.GetSettings(exeA1, exeA2, exeA3, "LOCATION TO LOCATION", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "Title2"
        Title2 = US.GetSettings(exeA1, exeA2, exeA3, "LOCATION", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "Drawn"
        DrawnBy = US.GetSettings(exeA1, exeA2, exeA3, "BSD", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "Checked"
        CheckedBy = US.GetSettings(exeA1, exeA2, exeA3, "XYZ", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "AFE"
        AFE = US.GetSettings(exeA1, exeA2, exeA3, "XXX", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "HScale"
        HScale = US.GetSettings(exeA1, exeA2, exeA3, "1 = 50'", "<DEFAULT>", "<NA>")
        ' Plat groups take their horizontal scale from the sheet row instead of the setting, so a
        ' Scale of 100 gives "1 = 100'".
        If GroupType = 2 Then HScale = "1 = " & shtrow("Scale") & "'"
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "VScale"
        VScale = US.GetSettings(exeA1, exeA2, exeA3, "1 = 50'", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "DRDate"
        DRDate = US.GetSettings(exeA1, exeA2, exeA3, "05/01/00", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "CHDate"
        CHDate = US.GetSettings(exeA1, exeA2, exeA3, "05/01/00", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "Proj"
        ProjNum = US.GetSettings(exeA1, exeA2, exeA3, "???", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "SheetExtract" : exeA3 = "Upper"
        Upper = US.GetSettings(exeA1, exeA2, exeA3, True, "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "MP_Precision"
        ' The setting comes back as text, such as the default "1", and is converted to Short. It
        ' sets the number of decimals on the mile-post and kilometre-post labels.
        mprec = US.GetSettings(exeA1, exeA2, exeA3, "1", "<DEFAULT>", "<NA>")
        exeA1 = "AlignmentDB" : exeA2 = "BorderData" : exeA3 = "ATTStaPre"
        ' A space is always appended, so an empty prefix still leaves one leading space before
        ' every station value.
        ST1 = US.GetSettings(exeA1, exeA2, exeA3, "", "<DEFAULT>", "<NA>") & " "

        ' Units 1 and 4 use kilometre-style stations with three digits after the plus sign; the
        ' other units use two. For example, 12345.67 formatted with "##0+000.0" gives "12+345.7",
        ' and with "##0+00" it gives "123+46".
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprecision = 1 Then
                stagfmt = "##0+000.0" : dfmt = "0.0"
            ElseIf staprecision = 2 Then
                stagfmt = "##0+000.00" : dfmt = "0.00"
            ElseIf staprecision = 3 Then
                stagfmt = "##0+000.000" : dfmt = "0.000"
            ElseIf staprecision = 4 Then
                stagfmt = "##0+000.0000" : dfmt = "0.0000"
            ElseIf staprecision = 5 Then
                stagfmt = "##0+000.00000" : dfmt = "0.00000"
            Else
                stagfmt = "##0+000" : dfmt = "0.0"
            End If
        Else
            If staprecision = 1 Then
                stagfmt = "##0+00.0" : dfmt = "0.0"
            ElseIf staprecision = 2 Then
                stagfmt = "##0+00.00" : dfmt = "0.00"
            ElseIf staprecision = 3 Then
                stagfmt = "##0+00.000" : dfmt = "0.00"
            ElseIf staprecision = 4 Then
                stagfmt = "##0+00.0000" : dfmt = "0.00"
            ElseIf staprecision = 5 Then
                stagfmt = "##0+00.00000" : dfmt = "0.00"
            Else
                stagfmt = "##0+00" : dfmt = "0.0"
            End If
        End If
        ' This replaces whatever dfmt the branches above chose. MP_Precision 3 gives "0.000",
        ' while 0 leaves "0." because the loop body never runs.
        dfmt = "0." : For int1 = 1 To mprec : dfmt += "0" : Next
        ' Group code 1001 carries the registered application name, and each 1000 code carries a
        ' string that follows it.
        tmp(0) = 1001 : data(0) = "AD_SHT032404BORDER"
        tmp(1) = 1000 : data(1) = DwgDB
        tmp(2) = 1000 : data(2) = Aid
        ' The sheet is recorded as sht minus one, so sheet 1 is stored as 0.
        tmp(3) = 1000 : data(3) = sht - 1
        tmp(4) = 1000 : data(4) = MastDWG

        'Get User-Defined Attribute Values
        nInvAtts = glbu1.readUserAtts(SID, invatts)

        ReDim PtSt(2)
        PtSt(0) = PT1(0) : PtSt(1) = PT1(1) : PtSt(2) = PT1(2)
        ' hgt is ByRef, so forcing the scale to 1 here also changes the caller's variable.
        If bViewportScale = False Or GroupType >= 2 Then hgt = 1
        blk = ThisDrawing.PaperSpace.InsertBlock(PtSt, Name, hgt, hgt, hgt, 0)
        If DoesLayerExist(Trim(bdrlayer)) = False Then CreateLayer(Trim(bdrlayer), 0, "Continuous")
        blk.Layer = Trim(bdrlayer)
        ' The extended data is attached only after the layer is set. Anything that reads borders
        ' back by the AD_SHT032404BORDER application name depends on these five entries.
        blk.SetXData(tmp, data)
        vElements = blk.GetAttributes
        ' From here on, any failing assignment is skipped silently and the loop moves to the next
        ' statement. Such failures include a missing DataRow column or a value that cannot be
        ' converted to Double.
        On Error Resume Next 'OLD file doesn't have upper case.
        ' Each attribute is checked against every configured tag. One attribute can therefore be
        ' written several times in a pass, and the last matching block wins.
        For i = LBound(vElements) To UBound(vElements)

            If vElements(i).TagString = activeborder.BdrFromTag Then
                If IsDBNull(activeborder.BdrFromTag) = False Then
                    If GroupType <> 2 Then
                        vElements(i).TextString = ST1 & Format(shtrow("Beg_StaEQ"), stagfmt)
                    Else
                        vElements(i).TextString = ST1 & Format(shtrow("Beg_Sta"), stagfmt)
                    End If
                End If
            End If

            If vElements(i).TagString = activeborder.BdrToTag Then
                If IsDBNull(activeborder.BdrToTag) = False Then
                    If GroupType <> 2 Then
                        vElements(i).TextString = ST1 & Format(CDbl(shtrow("End_StaEQ")), stagfmt)
                    Else
                        vElements(i).TextString = ST1 & Format(CDbl(shtrow("End_Sta")), stagfmt)
                    End If
                End If
            End If

            ' When the border uses one tag for both ends, this overwrites the single value written
            ' above with a range, such as "12+000 TO 13+500". For GroupType 2 no range is built,
            ' so the field keeps the end station from the To block.
            If activeborder.BdrFromTag = activeborder.BdrToTag And activeborder.BdrToTag = vElements(i).TagString Then
                If GroupType <> 2 Then
                    vElements(i).TextString = ST1 & Format(shtrow("Beg_StaEq"), stagfmt) & " TO " & ST1 & Format(CDbl(shtrow("End_StaEQ")), stagfmt)
                End If
            End If

            If vElements(i).TagString = activeborder.BdrNameTag Then
                If IsDBNull(activeborder.BdrNameTag) = False Then
                    vElements(i).TextString = shtrow("DwgName")
                End If
            End If

            If vElements(i).TagString = activeborder.BdrMPStart Then
                If IsDBNull(activeborder.BdrMPStart) = False Then
                    If ProjUnits = 1 Or ProjUnits = 4 Then
                        ' Stations are divided by 1000 for kilometre posts and by 5280 for mile
                        ' posts. Beg_Sta 15840 with dfmt "0.0" gives "MP 3.0", and 2500 gives "KP
                        ' 2.5".
                        vElements(i).TextString = "KP " & (Format(CDbl(shtrow("Beg_Sta")) / 1000, dfmt))
                    Else
                        vElements(i).TextString = "MP " & (Format(CDbl(shtrow("Beg_Sta")) / 5280.0#, dfmt))
                    End If
                End If
            End If
            If vElements(i).TagString = activeborder.BdrMPEnd Then
                If IsDBNull(activeborder.BdrMPEnd) = False Then
                    If ProjUnits = 1 Or ProjUnits = 4 Then
                        vElements(i).TextString = "KP " & (Format(CDbl(shtrow("End_Sta")) / 1000, dfmt))
                    Else
                        vElements(i).TextString = "MP " & (Format(CDbl(shtrow("End_Sta")) / 5280.0#, dfmt))
                    End If
                End If
            End If

            ' This is the mile-post counterpart of the shared From/To tag case. sfrom and subs are
            ' built separately and then joined, replacing the end value written just above.
            If activeborder.BdrMPStart = activeborder.BdrMPEnd And vElements(i).TagString = activeborder.BdrMPEnd Then
                If IsDBNull(activeborder.BdrMPStart) = False Then
                    If ProjUnits = 1 Or ProjUnits = 4 Then
                        sfrom = "KP " & (Format(CDbl(shtrow("Beg_Sta")) / 1000, dfmt))
                    Else
                        sfrom = "MP " & (Format(CDbl(shtrow("Beg_Sta")) / 5280.0#, dfmt))
                    End If
                End If
                If IsDBNull(activeborder.BdrMPEnd) = False Then
                    If ProjUnits = 1 Or ProjUnits = 4 Then
                        subs = "KP " & (Format(CDbl(shtrow("End_Sta")) / 1000, dfmt))
                    Else
                        subs = "MP " & (Format(CDbl(shtrow("End_Sta")) / 5280.0#, dfmt))
                    End If
                End If
                vElements(i).TextString = sfrom & " TO " & subs
            End If

            If vElements(i).TagString = activeborder.BdrRev Then
                If IsDBNull(activeborder.BdrRev) = False Then
                    If GroupType = 2 Then
                        ' The revision text is read from the SkylinePlat settings for plat groups
                        ' and from AlignmentDB for all other groups.
                        vElements(i).TextString = US.GetSettings("SkylinePlat", "SheetExtract", "Rev", "", "SkylinePlat", "<NA>")
                    Else
                        vElements(i).TextString = US.GetSettings("AlignmentDB", "SheetExtract", "Rev", "", "<DEFAULT>", "<NA>")
                    End If
                End If
            End If
            If vElements(i).TagString = activeborder.BdrUpdate Then
                If IsDBNull(activeborder.BdrUpdate) = False Then
                    ' The update tag gets today's date in the form MM/dd/yyyy, taken when the
                    ' border is inserted.
                    vElements(i).TextString = Format(Now, "MM/dd/yyyy")
                End If
            End If
            If vElements(i).TagString = activeborder.BdrFileTag Then
                If IsDBNull(activeborder.BdrFileTag) = False Then
                    vElements(i).TextString = shtrow("DwgName")
                End If
            End If
            If vElements(i).TagString = activeborder.BdrTitle1 Then
                If IsDBNull(activeborder.BdrTitle1) = False Then
                    vElements(i).TextString = Title1
                End If
            End If
            If vElements(i).TagString = activeborder.BdrTitle2 Then
                If IsDBNull(activeborder.BdrTitle2) = False Then
                    vElements(i).TextString = Title2
                End If
            End If
            If vElements(i).TagString = activeborder.BdrDrawn Then
                If IsDBNull(activeborder.BdrDrawn) = False Then
                    vElements(i).TextString = DrawnBy
                End If
            End If
            If vElements(i).TagString = activeborder.BdrChecked Then
                If IsDBNull(activeborder.BdrChecked) = False Then
                    vElements(i).TextString = CheckedBy
                End If
            End If
            If vElements(i).TagString = activeborder.BdrAFE Then
                If IsDBNull(AFE) = False Then
                    vElements(i).TextString = AFE
                End If
            End If
            If vElements(i).TagString = activeborder.BdrHScale Then
                If IsDBNull(activeborder.BdrHScale) = False Then
                    vElements(i).TextString = HScale
                End If
            End If
            If vElements(i).TagString = activeborder.BdrVScale Then
                If IsDBNull(activeborder.BdrVScale) = False Then
                    vElements(i).TextString = VScale
                End If
            End If
            If vElements(i).TagString = activeborder.BdrDRDate Then
                If IsDBNull(activeborder.BdrDRDate) = False Then
                    vElements(i).TextString = DRDate
                End If
            End If
            If vElements(i).TagString = activeborder.BdrCHDate Then
                If IsDBNull(activeborder.BdrCHDate) = False Then
                    vElements(i).TextString = CHDate
                End If
            End If
            If vElements(i).TagString = activeborder.BdrProj Then
                If IsDBNull(activeborder.BdrProj) = False Then
                    vElements(i).TextString = ProjNum
                End If
            End If
            ' User-defined values are applied after all built-in fields. A user attribute that
            ' shares a tag with a built-in field therefore replaces the built-in text.
            If nInvAtts > 0 Then 'Assign Inv. Attribute Values
                For n = 0 To nInvAtts - 1
                    If vElements(i).TagString = invatts(0, n) Then
                        If IsDBNull(invatts(1, n)) = False Then vElements(i).TextString = invatts(1, n)
                    End If
                Next
            End If

        Next i

        ' Update is called once after the loop, so the whole block is redrawn with all of its new
        ' attribute text.
        blk.Update()

        ' For GroupType 0 and 1 the caller's block reference is cleared. For groups 2 and above
        ' the caller keeps the inserted block.
        If GroupType < 2 Then
            blk = Nothing
        End If


    End Function

End Class
