' Reads alignment data from the drawing's database through ADO and reshapes it into module-level
' arrays that other code draws from: material station ranges, profile points, surface features and
' codes. It also flattens sheet profile points into an x, y, z coordinate list and builds a
' station format string. readMatSta and readProfile reuse the shared connection globalDbs, opening
' it with DwgDB only when it is closed and leaving it open. readSurfaceFeatures and readCodes open
' and close their own connection. SQL is built by concatenating argument values straight into the
' text, so each value must already be a valid SQL literal.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports DevExpress.Office.History
Imports DevExpress.Utils.StructuredLookAndFeel
Imports System.Math
Imports System.Drawing
Imports DevExpress.XtraGrid.Views.Card.ViewInfo
Imports DevExpress.CodeParser

Partial Public Class glbUtils
    ''' <summary>
    ''' Fills MatStasLst and MatEqStasLst with the materials of alignID and returns how many it
    ''' kept. Only rows lying fully inside [stSta, endsta] are stored. Rows entirely before or after
    ''' the window are skipped, and rows that straddle an end match no branch, so they are dropped
    ''' too. For example, with a window of 100–500, a 150–300 row is kept and a 50–200 row is
    ''' dropped. On any error it returns 0.
    ''' </summary>
    Function readMatSta(ByRef stSta As Double, ByRef endsta As Double, ByRef StStaEQ As Double, ByRef EndStaEQ As Double) As Integer
        On Error GoTo DbErrorHandler
        Dim SqlStr As String
        Dim AdoRs As New ADODB.Recordset

        On Error GoTo DbErrorHandler
        SqlStr = "select [Material].[BegSta], [Material].[EndSta], [Material].[BegEquationSta], [Material].[EndEquationSta], " _
                             & "[MatDesc].[MatDesc] from [Material] inner join [MatDesc] on (" _
                             & "[Material].[MatKey] = [MatDesc].[MatKey] and " _
                             & "[Material].[AID] = " & alignID & " ) " _
                             & "order by [Material].[BegSta]"
        ' Both arrays are reset to one empty column here. With no matching rows the caller gets a
        ' return of 0, yet UBound on the second dimension is still 0.
        ReDim MatStasLst(3, 0)
        ReDim MatEqStasLst(3, 0)
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        AdoRs.Open(SqlStr, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        Dim Mati As Integer = 0

        Do While Not AdoRs.EOF()
            Application.DoEvents()

            If AdoRs.Fields(0).Value >= endsta And AdoRs.Fields(1).Value > endsta Then
                'do nothing
            ElseIf AdoRs.Fields(0).Value < stSta And AdoRs.Fields(1).Value <= stSta Then

                'do nothing
            ElseIf AdoRs.Fields(0).Value >= stSta And endsta >= AdoRs.Fields(1).Value Then

                ' Column Mati holds beginning station, ending station, absolute length and
                ' material description. The equation array keeps the same layout, using the
                ' equation stations.
                ReDim Preserve MatStasLst(3, Mati)
                ReDim Preserve MatEqStasLst(3, Mati)
                MatStasLst(0, Mati) = AdoRs.Fields(0).Value
                MatStasLst(1, Mati) = AdoRs.Fields(1).Value
                MatStasLst(2, Mati) = Math.Abs(AdoRs.Fields(1).Value - AdoRs.Fields(0).Value)
                MatStasLst(3, Mati) = AdoRs.Fields(4).Value

                MatEqStasLst(0, Mati) = AdoRs.Fields(2).Value
                MatEqStasLst(1, Mati) = AdoRs.Fields(3).Value
                MatEqStasLst(2, Mati) = Math.Abs(AdoRs.Fields(3).Value - AdoRs.Fields(2).Value)
                MatEqStasLst(3, Mati) = AdoRs.Fields(4).Value
                Mati = Mati + 1

            End If
            AdoRs.MoveNext()
        Loop
        AdoRs.Close()
        AdoRs = Nothing

        Return Mati
' Reached only through On Error. Resume Next lets Close fail quietly if the recordset never
' opened.
DbErrorHandler:
        On Error Resume Next
        AdoRs.Close()

        Return 0


    End Function

    ''' <summary>
    ''' Loads points of alignment Aid with Z strictly between mnElev and mxElev into ProfStas and
    ''' ProfElev, ordered by station, and tracks their range in ProfMnEl and ProfMxEl. It returns 1
    ''' on success and 0 on any error.
    ''' </summary>
    Function readProfile(ByRef Aid As Integer, ByRef mxOff As Double, ByRef mnElev As Double, ByRef mxElev As Double,
Optional ByRef OnlyCl As Boolean = False, Optional ByRef CodeStr As String = "", Optional ByRef Zeros As Boolean = False) As Integer
        On Error GoTo DbErrorHandler
        Dim i
        Dim SqlStr As String
        Dim AdoRs As New ADODB.Recordset
        Dim ElevZeros As String

        Dim ProfScale As Double

        Dim ProfScaleStr
        Dim HorzScaleStr As String

        Dim IncludeCL As Boolean
        HorzScaleStr = US.GetSettings("AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
        ProfScaleStr = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")
        IncludeCL = US.GetSettings("AlignmentDB", "ProfExtract", "IncludeCL", True, "<DEFAULT>", "<NA>")

        ' With mxOff of 0, the offset window "< 0 and > 0" could never match. Widening it to 1e-8
        ' keeps points whose offset is about zero.
        If mxOff = 0 Then mxOff = 1.0E-08
        If HorzScaleStr > 0 Then
            ProfScale = CDbl(ProfScaleStr) / HorzScaleStr
        End If

        If ProfScale <= 0 Then ProfScale = 1.0
        ' ElevZeros stays Nothing unless Zeros is set, and Nothing concatenates as an empty
        ' string, so the clause is simply omitted.
        If Zeros Then ElevZeros = " AND [z] <> 0 "
        ' The query is chosen by a later-wins order. The IncludeCL setting picks the base query,
        ' which excludes Type 0 and 2 when false and only Type 2 when true. OnlyCl replaces it
        ' with Type 0 rows and no offset limit. A non-empty CodeStr then replaces either one,
        ' keeping the offset limit but dropping all Type filters.
        If IncludeCL = False Then
            SqlStr = "select * from [point] WHERE [aid] = " & Aid & " and [Z] > " & mnElev & " and [Z] < " & mxElev _
                & " and [offset] < " & mxOff & " and [offset] > " & -1 * mxOff & " and [Type] <> 0 and [Type] <> 2" & CodeStr _
            & ElevZeros & " order by [Station]"
        Else
            SqlStr = "select * from [point] WHERE [aid] = " & Aid & " and [Z] > " & mnElev & " and [Z] < " & mxElev _
                & " and [offset] < " & mxOff & " and [offset] > " & -1 * mxOff & " and [Type] <> 2" & ElevZeros & " order by [Station]"
        End If
        If OnlyCl Then
            'data base holds lines as stations and offsets are required here for the horz profile line

            SqlStr = "select * from [point] WHERE [aid] = " & Aid & " and [Z] > " & mnElev _
            & " and [Z] < " & mxElev & " and [Type] = 0" & ElevZeros & " order by [Station]"
        End If

        If CodeStr <> "" Then
            ' CodeStr is pasted after the offset clause, so it must begin with its own
            ' conjunction, such as " and ...".
            SqlStr = "select * from [point] WHERE [aid] = " & Aid & " and [Z] > " & mnElev & " and [Z] < " & mxElev _
            & " and [offset] < " & mxOff & " and [offset] > " & -1 * mxOff & " " & CodeStr & ElevZeros & " order by [Station]"
        End If

        ' These sentinels make the first row set both minimum and maximum, as long as Z lies
        ' within ±100000.
        ProfMnEl = 100000
        ProfMxEl = -100000

        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        AdoRs.Open(SqlStr, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        i = 0
        ' Arrays are reset before MoveFirst. On an empty result, MoveFirst raises an error and the
        ' function returns 0 with one zero entry in each array.
        ReDim ProfStas(i)
        ReDim ProfElev(i)

        AdoRs.MoveFirst()
        Do While Not AdoRs.EOF()
            Application.DoEvents()
            ReDim Preserve ProfStas(i)
            ReDim Preserve ProfElev(i)
            ProfStas(i) = AdoRs.Fields("Station").Value
            ProfElev(i) = AdoRs.Fields("Z").Value
            If AdoRs.Fields("Z").Value < ProfMnEl Then ProfMnEl = AdoRs.Fields("Z").Value
            If AdoRs.Fields("Z").Value > ProfMxEl Then ProfMxEl = AdoRs.Fields("Z").Value
            i = i + 1
            AdoRs.MoveNext()
        Loop

        AdoRs.Close()
        Return 1
DbErrorHandler:
        On Error Resume Next
        AdoRs.Close()
        Return 0

    End Function
    ''' <summary>
    ''' Copies the features of surface SurfID whose station lies in [stSta, endsta] inclusive into
    ''' SurfFeatureLst(10, n), one column per feature, ordered by station. It only does this when
    ''' the surface's DrawFeatures flag is -1. It returns 1, or 0 on any exception, and the Finally
    ''' block always closes its private connection.
    ''' </summary>
    Function readSurfaceFeatures(ByRef SurfID As Long, ByRef SurfFeatureLst As Object, ByRef stSta As Double, ByRef endsta As Double) As Integer

        Dim SqlStr As String
        Dim Adocn As New ADODB.Connection
        Dim AdoRs As New ADODB.Recordset
        Dim FeatCnt As Integer
        Try
            SqlStr = "select * from [SurfaceFeature] INNER Join [Surface] on " _
                            & " [SurfaceFeature].[SID] = [Surface].[SID] WHERE (" _
                            & "[Surface].[SID] = " & SurfID _
                            & " and [Surface].[DrawFeatures] = -1" _
                            & " and [SurfaceFeature].[Station] >= " & stSta _
                            & " and [SurfaceFeature].[Station] <= " & endsta & ") " _
                            & "Order by [SurfaceFeature].[Station]"

            If Adocn.State = 0 Then
                Adocn.Open(DwgDB)
            End If
            AdoRs.Open(SqlStr, Adocn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            FeatCnt = 0

            AdoRs.MoveFirst()
            ' This reset comes after MoveFirst, so when no rows match, the error leaves the
            ' caller's previous array untouched.
            ReDim SurfFeatureLst(10, 0)
            Do While Not AdoRs.EOF()
                ReDim Preserve SurfFeatureLst(10, FeatCnt)
                SurfFeatureLst(0, FeatCnt) = AdoRs.Fields("SurfaceFeature.Station").Value
                SurfFeatureLst(1, FeatCnt) = AdoRs.Fields("SurfaceFeature.Elevation").Value

                ' Descriptions are upper-cased so later comparisons need not care about case.
                SurfFeatureLst(2, FeatCnt) = UCase(AdoRs.Fields("SurfaceFeature.Desc").Value)
                If Not IsDBNull(AdoRs.Fields("SurfaceFeature.SYMID").Value) Then
                    SurfFeatureLst(3, FeatCnt) = AdoRs.Fields("SurfaceFeature.SYMID").Value
                Else
                    ' A null symbol id becomes -1, while null TSYMID and Bump below become 0.
                    ' Callers must test those sentinels rather than DBNull.
                    SurfFeatureLst(3, FeatCnt) = -1
                End If


                SurfFeatureLst(4, FeatCnt) = AdoRs.Fields("SurfaceFeature.Location").Value
                SurfFeatureLst(5, FeatCnt) = AdoRs.Fields("SurfaceFeature.GenLine").Value
                SurfFeatureLst(6, FeatCnt) = AdoRs.Fields("SurfaceFeature.Layer").Value
                SurfFeatureLst(7, FeatCnt) = AdoRs.Fields("Above").Value
                SurfFeatureLst(8, FeatCnt) = AdoRs.Fields("LocationY").Value
                If Not IsDBNull(AdoRs.Fields("TSYMID").Value) Then
                    SurfFeatureLst(9, FeatCnt) = AdoRs.Fields("TSYMID").Value
                Else
                    SurfFeatureLst(9, FeatCnt) = 0
                End If

                If IsDBNull(AdoRs.Fields("Bump").Value) Then
                    SurfFeatureLst(10, FeatCnt) = 0
                Else
                    SurfFeatureLst(10, FeatCnt) = AdoRs.Fields("Bump").Value
                End If

                AdoRs.MoveNext()
                FeatCnt = FeatCnt + 1
            Loop

            AdoRs.Close()
            Return 1
        Catch ex As Exception
            Return 0
        Finally
            If AdoRs.State = ADODB.ObjectStateEnum.adStateOpen Then AdoRs.Close()
            If Adocn.State = ADODB.ObjectStateEnum.adStateOpen Then Adocn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Turns shtProfPts (row 0 station, row 1 elevation) into plinepts as flat triples: x,
    ''' elevation times ProfScale, 0. The running index is kept in the function's own name and
    ''' overwritten at the end.
    ''' </summary>
    Function ConvertShtProfile3Pt() As Long
        Dim ProfScaleStr As String
        Dim HorzScaleStr As String
        Dim ProfScale As Double
        Dim CurProfSta As Double
        Dim i As Long
        Dim j As Long
        Dim StaOff As Double
        Dim Dir As Boolean
        HorzScaleStr = US.GetSettings("AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
        ProfScaleStr = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")
        Dir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")


        If bViewportScale = True Then

            ' Viewport mode scales elevations by sheet scale over the VerScale setting. For
            ' example, 400 / 200 gives 2. The string settings are converted implicitly for the
            ' comparison and the division.
            If HorzScaleStr > 0 Then
                ProfScale = ProfScaleStr / HorzScaleStr
            End If

            If ProfScale <= 0 Then ProfScale = 1


        Else

            'this is for true scale sheets where the profile will have a scale of 10 X the vertical (in feet) unless changed in 
            ' the units and scales command for the drawing
            If HorzScaleStr > 0 Then
                ' True-scale mode also divides by the sheet scale. For example, 400 / 200 / 400
                ' gives 0.005, and stations below are divided by 400 as well.
                ProfScale = ProfScaleStr / HorzScaleStr / ProfScaleStr
            End If
            If ProfScale <= 0 Then ProfScale = 1 / ProfScaleStr
        End If
        ReDim Preserve plinepts(0)
        ' j is the last column index, so conversion runs only when there are at least two points.
        ' Otherwise plinepts stays a single element.
        j = UBound(shtProfPts, 2)
        ConvertShtProfile3Pt = 0

        If j > 0 Then
            If bViewportScale = True Then
                CurProfSta = shtProfPts(0, 0)
                For i = 0 To j
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    ' When Dir is false, stations are mirrored about the first one as x = first −
                    ' (station − first). For example, stations 1000 and 1050 give x values 1000
                    ' and 950.
                    If Dir = True Then
                        plinepts(ConvertShtProfile3Pt) = shtProfPts(0, i)
                    ElseIf Dir = False Then
                        If i = 0 Then
                            plinepts(ConvertShtProfile3Pt) = shtProfPts(0, i)
                        Else
                            StaOff = shtProfPts(0, i) - shtProfPts(0, 0)
                            plinepts(ConvertShtProfile3Pt) = CurProfSta - StaOff
                        End If
                    End If


                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    plinepts(ConvertShtProfile3Pt) = shtProfPts(1, i) * ProfScale
                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    plinepts(ConvertShtProfile3Pt) = 0
                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1
                Next
            Else
                ' Same triple layout as above, but stations are first divided by the sheet scale
                ' so x is in true-scale sheet units.
                CurProfSta = shtProfPts(0, 0) / ProfScaleStr
                For i = 0 To j
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    If Dir = True Then
                        plinepts(ConvertShtProfile3Pt) = shtProfPts(0, i) / ProfScaleStr
                    ElseIf Dir = False Then
                        If i = 0 Then
                            plinepts(ConvertShtProfile3Pt) = shtProfPts(0, i) / ProfScaleStr
                        Else
                            StaOff = (shtProfPts(0, i) - shtProfPts(0, 0)) / ProfScaleStr
                            plinepts(ConvertShtProfile3Pt) = CurProfSta - StaOff
                        End If
                    End If

                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    plinepts(ConvertShtProfile3Pt) = shtProfPts(1, i) * ProfScale

                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1
                    ReDim Preserve plinepts(ConvertShtProfile3Pt)
                    plinepts(ConvertShtProfile3Pt) = 0
                    ConvertShtProfile3Pt = ConvertShtProfile3Pt + 1

                Next
            End If
        End If
        ' Whenever the function completes, it returns 1 rather than the element count.
        ConvertShtProfile3Pt = 1

    End Function
    ''' <summary>
    ''' Loads every row of [code] into AllCodes. It returns 1 on success and 0 for an empty table or
    ''' a read error, after showing the error message. If the connection cannot open, it shows a
    ''' message box and returns -1.
    ''' </summary>
    Function readCodes(ByRef AllCodes() As Bsd_Codes) As Integer

        Dim SqlStr As String
        Dim Adocn As New ADODB.Connection
        Dim AdoRs As New ADODB.Recordset
        Dim CodeCnt
        SqlStr = "select * from [code];"
        Try

            If Adocn.State = 0 Then
                Adocn.Open(DwgDB)
            End If
        Catch ex As Exception
            MsgBox("Unable to open database Connection (Section: Readcodes)", 0 + 16, "Error")
            Return -1
        End Try

        Try
            AdoRs.Open(SqlStr, Adocn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            CodeCnt = 0
            If AdoRs.RecordCount = 0 Then Return 0
            AdoRs.MoveFirst()
            ' The array is sized from RecordCount, so the loop relies on that count matching the
            ' rows actually returned.
            ReDim Preserve AllCodes(AdoRs.RecordCount - 1)
            Do While Not AdoRs.EOF()
                Dim CodeData As New Bsd_Codes
                CodeData.Code = AdoRs.Fields("code").Value.ToString()
                If IsDBNull(AdoRs.Fields("description").Value) Then
                    ' A missing description falls back to the code text. SubCode and Layer keep
                    ' their default values when null.
                    CodeData.Description = AdoRs.Fields("code").Value
                Else
                    CodeData.Description = AdoRs.Fields("description").Value
                End If
                CodeData.SymID = AdoRs.Fields("SymID").Value
                If Not IsDBNull(AdoRs.Fields("SubCode").Value) Then CodeData.Subcode = AdoRs.Fields("SubCode").Value

                If Not IsDBNull(AdoRs.Fields("Layer").Value) Then CodeData.Layer = AdoRs.Fields("Layer").Value
                AdoRs.MoveNext()
                AllCodes(CodeCnt) = CodeData
                CodeCnt = CodeCnt + 1
            Loop

            AdoRs.Close()

            If Adocn.State = 1 Then Adocn.Close()
            ' On success these are set to Nothing before Finally runs. The IsNot Nothing checks
            ' there stop a null reference on that path.
            AdoRs = Nothing
            Adocn = Nothing
            Return 1
        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            If AdoRs IsNot Nothing AndAlso AdoRs.State = ADODB.ObjectStateEnum.adStateOpen Then AdoRs.Close()
            If Adocn IsNot Nothing AndAlso Adocn.State = ADODB.ObjectStateEnum.adStateOpen Then Adocn.Close()
        End Try
        Return 0


    End Function
    ''' <summary>
    ''' Builds a station format mask: "##0+000" when ProjUnits is 1 or 4, otherwise "##0+00". When
    ''' PIStaPrec is at least 1, it adds a decimal point and PIStaPrec zeros. For example, PIStaPrec
    ''' 2 with ProjUnits 1 gives "##0+000.00", and 0 or any negative value gives no decimals.
    ''' </summary>
    Function setPIStaFormat(ByVal PIStaPrec As Integer) As String
        Dim fmtstr As String
        Dim t As Integer
        Dim i As Integer

        If ProjUnits = 1 Or ProjUnits = 4 Then
            If PIStaPrec < 1 Then
                setPIStaFormat = "##0+000"
                Exit Function
            Else
                fmtstr = "##0+000."
            End If
            t = PIStaPrec
        Else
            If PIStaPrec < 1 Then
                setPIStaFormat = "##0+00"
                Exit Function
            Else
                fmtstr = "##0+00."
            End If
            t = PIStaPrec
        End If

        For i = 1 To t
            fmtstr = fmtstr & 0
        Next i
        setPIStaFormat = fmtstr

    End Function


End Class
