Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.DatabaseServices
Imports BSE.Windows.Forms
Imports DevExpress.Data.Mask
Imports Skyline.DataMethods
Imports BSE.Settings
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports AcadDataTypes

Partial Public Class glbDraw


    ''' <summary>
    ''' Draws one tick and one label for each station of sheet i on the profile stationing band in
    ''' paper space. stSta and endSta are overwritten from Shtrow Beg_Sta and End_Sta. An early exit
    ''' on a font error leaves before anything is drawn.
    ''' </summary>
    Public Function DrawProfileStationing(ByVal dist As Double, ByRef stSta As Double, ByRef endSta As Double, ByVal i As Integer, ByRef Shtrow As DataRow)
        Dim DWGDR As New TORRAVIO_DRAW
        Dim StartTime As Date = Now
        Dim EndTime As Date = CDate("1/1/2000")
        Dim OutExtents As Autodesk.AutoCAD.DatabaseServices.Extents3d  'to get text length
        Dim ObjIDs As New ObjectIdCollection
        Dim FontFile As String
        Dim sTextHeight As Double = 0.08
        Dim sLayerName As String = "ChainageStationing"
        Dim TextStyleName As String = ""
        Dim sTextAngle As Double
        Dim sWidth As Double
        Dim sHorGap As Double
        Dim sWrapDesc As Boolean
        Dim sMaxChars As Integer
        Dim mTextExtentsDistance As Double   'if table overlap this is the distance to the original line
        Dim TextAlign As Autodesk.AutoCAD.DatabaseServices.AttachmentPoint

        Dim TextMMS As New TORRAVIO_TextStyle
        Dim TextStyleAcad As Autodesk.AutoCAD.Interop.Common.AcadTextStyle
        Dim TextColor As String
        Dim TextScale As Double 'adjust for viewport scales multiplier
        Dim TextStyleTemp As Integer  'setting to read textstyref out of Extract97.ini
        Dim ptInsert(2) As Double
        Dim PlanValues(2) As Double
        Dim ptf_StartPT(2) As Double
        Dim ptf_EndPT(2) As Double
        Dim ptfEquSta_Pt(2) As Double
        Dim mline As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim LineExtrusion() As Short
        Dim InsertExtrusion() As Object
        Dim PointExtrusion As Object
        Dim alpha As Double
        Dim beta As Double
        Dim delta As Double
        Dim gamma As Double
        Dim DeltaA As Object
        Dim DeltaL As Double
        Dim DeltaR As Double
        Dim PolarPt3(2) As Double
        Dim theta As Double
        Dim ins_pt As Object
        Dim objectInsertion As Object
        Dim TempTic As Object
        Dim StrText As String
        Dim interval As Double
        Dim rowCount As Long = 0
        Dim StaFormat As String
        Dim StaSelect As String

        Dim returnValues As Integer
        Dim EqVRes As Long
        Dim staprectemp As String
        Dim CrossingSta As Boolean, MatEq As Boolean, PIVSta As Boolean, DescSta As Boolean, NumOfAllSta As Long
        Dim TicAboveRef As Boolean

        Dim bReturnNoLinePoint As Boolean = False

        ' State 0 means the ADODB connection is closed, so it is opened on the drawing database
        ' before any station reads.
        If globalDbs.State = 0 Then Call globalDbs.Open(DwgDB)

        'get settings
        Dim EQVmaxOff As String, EqVmaxOffR As String
        EQVmaxOff = US.GetSettings("AlignmentDB", "SheetExtract", "MaxOff", "10")
        EqVmaxOffR = US.GetSettings("AlignmentDB", "SheetExtract", "MaxOffR", "10")

        sTextHeight = US.GetSettings("AlignmentDB", "SheetExtract", "TextSize", "0.06")
        sLayerName = US.GetSettings("AlignmentDB", "SheetExtract", "ChainStaLayer", "PROFILESTATIONINGLayer")
        aligndir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)
        sTextAngle = US.GetSettings("AlignmentDB", "SheetExtract", "TextAngle", 90.0)     ' degrees always ccw from horizontal
        sWidth = US.GetSettings("AlignmentDB", "SheetExtract", "Width", 0.8)
        FontFile = US.GetSettings("AlignmentDB", "SheetExtract", "ProfStaFont", "Romans")
        sHorGap = US.GetSettings("AlignmentDB", "SheetExtract", "HorGap", "0.0")
        sWrapDesc = US.GetSettings("AlignmentDB", "SheetExtract", "WrapDesc", False)
        sMaxChars = US.GetSettings("AlignmentDB", "SheetExtract", "MaxChars", 30)
        TextScale = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", 200)
        staprectemp = US.GetSettings("AlignmentDB", "ProfExtract", "ChainStaPrec", "0")
        StaSelect = US.GetSettings("AlignmentDB", "ProfExtract", "ChainageSelect", "5")
        CrossingSta = US.GetSettings("AlignmentDB", "ProfExtract", "CrossingStation", False)
        MatEq = US.GetSettings("AlignmentDB", "ProfExtract", "MaterialStation", False)
        PIVSta = US.GetSettings("AlignmentDB", "ProfExtract", "PIStation", False)
        DescSta = US.GetSettings("AlignmentDB", "ProfExtract", "Description", False)
        TicAboveRef = US.GetSettings("AlignmentDB", "ProfExtract", "TicAbove", False)  'if scale is adjusted then this true means tic above grid line
        ' Without viewport scaling every size stays in paper units, so the scale multiplier is
        ' neutralised.
        If bViewportScale = False Then
            TextScale = 1.0
        End If

        TextStyleTemp = US.GetSettings("AlignmentDB", "ProfExtract", "ChainageStationingTextStyle", -1)

        'variables for text style
        '-----------------------------------------------------------------
        staprecision = CInt(staprectemp)
        'set default values
        '-----------------------------------------------------------------
        PlanValues(0) = 0
        PlanValues(1) = 0
        PlanValues(2) = 0

        ReDim LineExtrusion(3)
        ReDim InsertExtrusion(3)
        ' The XData pairs use DXF group codes: 1001 for the application name, then 1000 string
        ' entries for the database, the alignment and the sheet index. The same pair is attached
        ' to both tics and labels.
        LineExtrusion(0) = 1001
        InsertExtrusion(0) = "AD_SHT032404PROFSTATION"
        LineExtrusion(1) = 1000
        InsertExtrusion(1) = DwgDB
        LineExtrusion(2) = 1000
        InsertExtrusion(2) = alignID
        LineExtrusion(3) = 1000
        ' The sheet index is stored in the XData here because i is reused as a loop counter
        ' further down. After that it no longer holds the sheet number.
        InsertExtrusion(3) = i

        ' Example: precision 2 formats 12345.678 as "123+45.68". The metric patterns below group
        ' three digits after the plus, so 12345 becomes "12+345".
        If staprecision = 1 Then
            StaFormat = "##0+00.0"
        ElseIf staprecision = 2 Then
            StaFormat = "##0+00.00"
        ElseIf staprecision = 3 Then
            StaFormat = "##0+00.000"
        ElseIf staprecision = 4 Then
            StaFormat = "##0+00.0000"
        ElseIf staprecision = 5 Then
            StaFormat = "##0+00.00000"
        Else
            StaFormat = "##0+00"
        End If
        'If the project is metric then configure metric station
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprecision = 1 Then
                StaFormat = "##0+000.0"
            ElseIf staprecision = 2 Then
                StaFormat = "##0+000.00"
            ElseIf staprecision = 3 Then
                StaFormat = "##0+000.000"
            ElseIf staprecision = 4 Then
                StaFormat = "##0+000.0000"
            ElseIf staprecision = 5 Then
                StaFormat = "##0+000.00000"
            Else
                StaFormat = "##0+000"
            End If
        End If

        'create text style
        'If a Text Style is defined then set it, if not default to something
        If TextStyleTemp > 0 Then

            TextMMS = GetTextStyle(TextStyleTemp)
            If Not IsNothing(TextMMS) Then
                'a different TextStyleRef could be used in each instance so each could have its own settings
                '       these settings are stored in Extract97.ini
                With TextMMS
                    TextStyleName = .Name
                    sLayerName = .Layer
                    TextColor = .Color
                    sWidth = .Width
                    sTextAngle = .Angle
                    sTextHeight = .Height
                    FontFile = .Font
                    Dim tempJust As String = .Just
                    mTextExtentsDistance = .Offset
                    sMaxChars = .Chars
                    sWrapDesc = .Wrap
                    Dim style As String = .Style
                    If style = "" Then style = "desc"

                    '       Create the special text style used in this program.
                    TextStyleAcad = ThisDrawing.TextStyles.Add(TextStyleName)
                    ' A font name with no extension is treated as an SHX font, for example
                    ' "Romans" becomes "romans.shx". A TrueType name without a path is looked up
                    ' in the Windows Fonts folder.
                    If InStr(1, FontFile, ".", CompareMethod.Text) = 0 Then FontFile = FontFile & ".shx"
                    FontFile = StrConv(FontFile, VbStrConv.Lowercase)
                    If FontFile.EndsWith(".ttf") Then
                        If FontFile.Contains("\") = False Then
                            FontFile = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & FontFile
                        End If

                    End If

                    Dim tempFontFile As String = FontFile
                    ' A rejected font file raises a COMException. The message names the style, and
                    ' the function stops before drawing.
                    Try
                        TextStyleAcad.fontFile = tempFontFile
                        ThisDrawing.ActiveTextStyle = TextStyleAcad
                    Catch ex As COMException
                        MsgBox(ex.Message & "! Please check Font of Text Style " & "'" & TextStyleName & "'", MsgBoxStyle.Information, "Profile Stationing")
                        Exit Function
                    End Try


                    '   Sets the alignment for the text being placed.
                    '   See definitions for text alignment constants.
                    TextAlign = TORRAVIO_Acad_Utilities.GetAcadTextAlignment(TextMMS.Just, AttachmentPoint.BottomLeft)

                    'create layer for stationing text
                    Dim StationTextLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer = ThisDrawing.Layers.Add(Trim(sLayerName))  'AutoCAD automatically strips leading or trailing blanks.
                    SetTextStyleColor(StationTextLayer, TextColor)
                End With
            End If
        Else
            TextAlign = AttachmentPoint.BottomLeft

            'OK so set default the text style
            TextStyleName = "ProfStatTEXT"
            TextStyleAcad = ThisDrawing.TextStyles.Add(TextStyleName)

            If InStr(1, FontFile, ".", CompareMethod.Text) = 0 Then FontFile = FontFile & ".shx"
            FontFile = StrConv(FontFile, VbStrConv.Lowercase)
            If FontFile.EndsWith(".ttf") Then
                If FontFile.Contains("\") = False Then
                    Try
                        FontFile = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & FontFile
                    Catch ex As Exception
                        MsgBox("Font not found!", MsgBoxStyle.Information, "Profile Stationing Band")
                        Exit Function
                    End Try

                End If
            End If
            Try
                TextStyleAcad.fontFile = FontFile
                ThisDrawing.ActiveTextStyle = TextStyleAcad
            Catch ex As COMException
                MsgBox(ex.Message & "! Please check Font of Text Style " & "'" & TextStyleName & "'", MsgBoxStyle.Information, "Profile Stationing")
                Exit Function
            End Try

        End If




        '############################### Draw Beginning Sta #################################################
        ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(PlanValues, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * TextScale)
        'insert point
        If aligndir = True Then 'with aligndir left to right
            alpha = sTextHeight * TextScale
            ' Moves back half of dist to the left band edge, then up by the band offset. The first
            ' sheet shifts right by half of GroupBeg and the last sheet shifts left by half of
            ' GroupEnd. The branch below mirrors this for right-to-left.
            ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), dist * 0.5)
            ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaYD * TextScale)
            If i = 0 Then
                ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), GroupEnd * 0.5)
            End If
        Else
            alpha = sTextHeight * TextScale
            ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, dist * 0.5)
            ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaYD * TextScale)
            If i = 0 Then
                ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, GroupEnd * 0.5)
            End If
        End If
        ' Reference point just right of the band start. Label gaps (DeltaA) and realigned label
        ' positions are measured from it.
        PolarPt3 = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, 0.00001)
        stSta = Shtrow("Beg_Sta")
        Dim WorkWithSta As String = stSta

        ' The start station is kept as a string in WorkWithSta. Later it is compared as text with
        ' each key to skip repeats.
        stSta = CDbl(WorkWithSta)
        Dim tempStation As String = WorkWithSta

        If ProjUnits = 1 Or ProjUnits = 4 Then
            US.ChangeDefaults(TORRAVIO_DataTypes.ProjectUnitType.Metric)
        End If
        ' Horizontal gap between labels. A style offset takes priority. Otherwise it is 1.4 times
        ' the text height, plus 10% below 80 degrees. Example: height 0.08 at scale 1 gives 0.112,
        ' or 0.1232 when angled.
        If mTextExtentsDistance > 0 Then
            sHorGap = mTextExtentsDistance * TextScale
        Else
            sHorGap = sTextHeight * 1.4 * TextScale
            If sTextAngle < 80 Then sHorGap = sHorGap * 1.1 'add a little to the height if lettering is on an angle
        End If
        ' check for previous labels at same station
        Dim PrevMaxStation As Double = 0.0
        Dim DeltaLength As Double
        Dim maxStaLength As Double


        '-----------------get stationing values-----------------------
        If GroupStaType = 0 Then
            ' The computed point is read from ptCalcX/Y/Z right after each call, so it is copied
            ' before the next calculation.
            returnValues = glbu1.calc_ptFromHSta(stSta, CDbl(staprecision))
        Else
            returnValues = glbu1.calc_ptFromSSta(stSta, CDbl(staprecision))
        End If


        ptf_StartPT(0) = ptCalcX
        ptf_StartPT(1) = ptCalcY
        ptf_StartPT(2) = ptCalcZ  'store for upcoming direction formation

        'get end sta
        endSta = Shtrow("End_Sta")

        If GroupStaType = 0 Then
            returnValues = glbu1.calc_ptFromHSta(endSta, 10)
        Else
            returnValues = glbu1.calc_ptFromSSta(endSta, 10)
        End If

        ptf_EndPT(0) = ptCalcX
        ptf_EndPT(1) = ptCalcY
        ptf_EndPT(2) = ptCalcZ

        ' Overall sheet direction from the start point to the end point. The deflection of each
        ' label step is measured against it.
        delta = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptf_StartPT, ptf_EndPT)

        'dist is in paper space units, ActiveBorder.BdrDrwL is in paper
        DeltaLength = ActiveBorder.BdrDrwL * TextScale


        Dim AllStaCount As Long = 0, NumOFSta As Long = 0, NumOfPISta As Long = 0, MatCounter As Long = 0
        Dim tempValue As Double
        Dim sCount As Long, oCount As Long
        Dim TDTYPE As Long
        Dim areaTop As Double

        'define List
        Dim allStaDict As New SortedList

        interval = StaSelect
        ' The quotient is rounded down and stored in a Long. Example: 100 to 1000 at 50 gives 18,
        ' and the loop adds 19 keys, 100 through 1000. A zero interval gives an infinite quotient,
        ' and the conversion to Long throws.
        rowCount = Math.Floor((endSta - stSta) / interval + 0.00001)
        NumOfAllSta = rowCount

        For i = 0 To rowCount 'step = interval
            If i = 0 Then
                tempValue = stSta
            Else
                tempValue += interval
            End If


            ' SortedList.Add throws on a key that is already present. Keys stay sorted, so
            ' crossings, PIs and material stations merge in station order with the grid stations.
            allStaDict.Add(tempValue, "")
        Next
        AllStaCount = AllStaCount + rowCount

        'Now get crossings
        If CrossingSta Then

            'read all crossing data and add to alleqstas
            'data includes Description, Text, Station all keys coming
            returnValues = glbu1.readAllStas(alignID, CDbl(EQVmaxOff), CDbl(EqVmaxOffR), 0, staprecision, True, stSta, endSta)  '0 for crossings
            NumOFSta = UBound(AllEQStas, 1)
            ' An empty read leaves one blank slot, with no description.
            If IsNothing(AllDesc(0)) Then NumOFSta = -1

            If NumOFSta >= 0 Then
                sCount = rowCount + 1
                For oCount = 0 To allStaDict.Keys.Count - 1
                    For i = 0 To NumOFSta

                        'matches a station already in the list
                        If allStaDict.GetKeyList()(oCount).ToString = AllEQStas(i) Then
                            'delete from all EQstas
                            AllEQStas = AllEQStas.Where(Function(t, idx) idx <> i).ToArray
                            'delete from all desc
                            AllDesc = AllDesc.Where(Function(t, idx) idx <> i).ToArray
                            'resize by deleting the last entry
                            NumOFSta = NumOFSta - 1
                            If NumOFSta < -1 Then NumOFSta = -1
                            Exit For
                        End If
                    Next
                Next

                If NumOFSta >= 0 Then  'if stations are in the beginning-end
                    For i = 0 To NumOFSta
                        allStaDict.Add(AllEQStas(i), AllDesc(i))
                        sCount = sCount + 1
                    Next
                End If
            End If

            AllStaCount = AllStaCount + NumOFSta + 1
        End If


        'PI Stations
        If PIVSta Then

            returnValues = glbu1.readAllStas(alignID, CDbl(EQVmaxOff), CDbl(EqVmaxOffR), 3, staprecision, True, stSta, endSta)

            NumOfPISta = UBound(AllEQStas, 1)
            If IsNothing(AllDesc(0)) Then NumOfPISta = -1

            If NumOfPISta >= 0 Then
                sCount = AllStaCount
                For oCount = 0 To allStaDict.Keys.Count - 1
                    For i = 0 To NumOfPISta

                        'matches a station already in the list
                        If allStaDict.GetKeyList()(oCount).ToString = AllEQStas(i) Then
                            'delete from all EQstas
                            AllEQStas = AllEQStas.Where(Function(t, idx) idx <> i).ToArray
                            'delete from all desc
                            AllDesc = AllDesc.Where(Function(t, idx) idx <> i).ToArray
                            'resize by deleting the last entry
                            NumOfPISta = NumOfPISta - 1
                            If NumOfPISta < -1 Then NumOfPISta = -1
                            Exit For
                        End If
                    Next
                Next
                'now add all stations to the list
                If NumOfPISta >= 0 Then  'if stations are in the beginning-end
                    For i = 0 To NumOfPISta
                        allStaDict.Add(AllEQStas(i), AllDesc(i))
                        sCount = sCount + 1
                    Next
                End If
            End If

            AllStaCount = AllStaCount + NumOfPISta + 1
        End If
        'Material Stationing
        If MatEq Then
            ' DataRow column lookup ignores case, so beg_sta reads the same column as Beg_Sta.
            returnValues = glbu1.readMatSta(Shtrow("beg_sta"), Shtrow("end_sta"), _
                                        Shtrow("beg_staeq"), Shtrow("end_staeq"))

            EqVRes = returnValues
            If EqVRes > 0 Then
                MatCounter = UBound(MatEqStasLst, 2)

                'stations already there from EQV and CRO are not added again
                If MatCounter >= 0 Then
                    sCount = AllStaCount
                    For i = 0 To MatCounter
                        If Not allStaDict.ContainsKey(MatEqStasLst(0, i)) Then
                            allStaDict.Add(MatEqStasLst(0, i), MatStasLst(3, i))
                            sCount = sCount + 1
                        End If
                    Next
                End If
            End If

            AllStaCount = AllStaCount + MatCounter
        End If

        If AllStaCount > 0 Then
            TDTYPE = allStaDict.Count  'number of actual stations
            ' Crowding test. Example: BdrDrwL 10, TextScale 1, dist 8 gives a limit of 10 - 2*0.51
            ' = 8.98. 100 labels at 0.112 need 11.2, so the gap is cut to 10/100 = 0.1 and the
            ' band is recentred.
            If TDTYPE * sHorGap > DeltaLength - (DeltaLength - dist) * 0.51 Then
                sHorGap = DeltaLength / TDTYPE
                areaTop = sHorGap * TDTYPE - DeltaLength
                If sTextAngle < 80 Then sHorGap = sHorGap * 1.1 'add a little to the height if lettering is on an angle
                ' Compressed spacing switches off the label realignment block further down, so
                ' each label stays at its own station position.
                bReturnNoLinePoint = True 'don't want to return any point
                If areaTop < 0 Then areaTop = 0
                ' The insert point moves back to the band centre, then toward the band start by half
                ' the drawing length less any overrun, scaled by TextScale.
                If ActiveBorder.BdrDrwL * 0.5 > areaTop Then
                    If aligndir Then
                        ptInsert(0) = ptInsert(0) + dist * 0.5
                        ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), (ActiveBorder.BdrDrwL - areaTop) * 0.5 * TextScale)
                    Else
                        ptInsert(0) = ptInsert(0) - dist * 0.5
                        ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, (ActiveBorder.BdrDrwL - areaTop) * 0.5 * TextScale)
                    End If
                Else
                    If aligndir Then
                        ptInsert(0) = ptInsert(0) + dist * 0.5
                        ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * TextScale)
                    Else
                        ptInsert(0) = ptInsert(0) - dist * 0.5
                        ptInsert = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, ActiveBorder.BdrDrwL * 0.5 * TextScale)
                    End If
                End If
            End If

        End If

        'insert point at right spot
        ins_pt = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, 0)
        Dim sChainageTicLayer As String = "ChainageTic"
        Dim tickLayerProf As Autodesk.AutoCAD.Interop.Common.AcadLayer = ThisDrawing.Layers.Add(Trim(sChainageTicLayer))

        Dim markLength As Double

        ' The mark length differs by a factor of ten between viewport-scaled and paper units.
        If bViewportScale Then
            markLength = 6.0
        Else
            markLength = 0.6
        End If


        For i = 0 To allStaDict.Count - 1

            tempStation = allStaDict.GetKey(i)
            ' A station whose text equals the previously drawn station is skipped. The first entry
            ' is always drawn.
            If i > 0 And tempStation = WorkWithSta Then
                GoTo nextProfJ
            End If
            'offset from stationstart by half the tab mark length
            Dim DistanceToDraw As Double
            If bViewportScale Then
                ' Distance along the band from the sheet start. Example: station 1250 on a sheet
                ' starting at 1000 with Scale 100 gives 2.5 paper units when not viewport scaled.
                DistanceToDraw = tempStation - Shtrow("Beg_Sta")
            Else
                DistanceToDraw = CDbl(tempStation - Shtrow("Beg_Sta")) / CDbl(Shtrow("Scale"))
            End If

            If aligndir Then 'with aligndir font on left

                If i = 0 Then
                    ins_pt = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, 0)
                Else
                    ins_pt = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, 0, DistanceToDraw)
                End If

                PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, 0, sTextHeight * 0.5 * TextScale)

            Else 'going from origin of the band to the right then down
                If i = 0 Then
                    ins_pt = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), 0)
                Else
                    ins_pt = TORRAVIO_Acad_Utilities.PolarPoint(ptInsert, TORRAVIO_Cmath.D2R(180), DistanceToDraw)
                End If

                PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, TORRAVIO_Cmath.D2R(180), -sTextHeight * 0.5 * TextScale)
            End If

            If TicAboveRef Then  'tic mark is going to be above the reference grid line
                PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PointExtrusion, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaH * 0.03 * TextScale)
            Else
                PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PointExtrusion, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaH * 0.1 * TextScale)
            End If
            If aligndir Then 'with aligndir font on right
                'if going left to right
                If PointExtrusion(0) < ptfEquSta_Pt(0) + sTextHeight * TextScale Then
                    DeltaL = ptfEquSta_Pt(0) + sTextHeight * TextScale - PointExtrusion(0)
                    PointExtrusion(0) = PointExtrusion(0) + sTextHeight * 0.5 * TextScale + DeltaL
                End If
            Else
                ' i <> 0 keeps the first label from being pushed against the initial zero point
                ' held in ptfEquSta_Pt.
                If PointExtrusion(0) > ptfEquSta_Pt(0) - sTextHeight * TextScale And i <> 0 Then  'put in condition so that the beg sta mark is
                    DeltaR = PointExtrusion(0) - (ptfEquSta_Pt(0) - sTextHeight * TextScale)
                    PointExtrusion(0) = PointExtrusion(0) - sTextHeight * 0.5 * TextScale - DeltaR

                End If
            End If

            ' Must specify 0 to 2*pi radians.
            theta = TORRAVIO_Cmath.D2R(90)


            ' Tic geometry. Above the reference line, the tic runs up to the band top and starts
            ' 1.5 or 0.5 mark lengths below it. Otherwise it lies near the band bottom, for
            ' example 0.6 to 1.2 in paper units.
            If TicAboveRef Then   'tic location option is on
                If bViewportScale Then
                    objectInsertion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, ActiveBorder.BdrProfStaH * TextScale - markLength * 1.5)
                Else
                    objectInsertion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, ActiveBorder.BdrProfStaH * TextScale - markLength * 0.5)
                End If
                TempTic = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, ActiveBorder.BdrProfStaH * TextScale)
            Else
                If bViewportScale Then
                    objectInsertion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, markLength * 0.5)
                    TempTic = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, markLength * 1.5)
                Else
                    objectInsertion = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, markLength * 2)
                    TempTic = TORRAVIO_Acad_Utilities.PolarPoint(ins_pt, theta, markLength)
                End If
            End If

            mline = ThisDrawing.PaperSpace.AddLine(objectInsertion, TempTic)
            mline.color = Autodesk.AutoCAD.Interop.Common.ACAD_COLOR.acByLayer

            If Not TORRAVIO_Acad_Utilities.DoesLayerExist(Trim(sChainageTicLayer)) Then
                TORRAVIO_Acad_Utilities.CreateLayer(Trim(sChainageTicLayer), 0, "Continuous")
            End If
            mline.Layer = Trim(sChainageTicLayer)
            mline.SetXData(LineExtrusion, InsertExtrusion)

            ptf_EndPT(0) = PointExtrusion(0)
            ptf_EndPT(1) = PointExtrusion(1)
            ptf_EndPT(2) = PointExtrusion(2)  'store for upcoming direction formulation
            'define direction
            'start being last entry and end being current entry
            gamma = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptf_StartPT, ptf_EndPT)
            ' beta is the deflection between the overall sheet direction and the step from the
            ' previous label to this one. Its cosine projects each station step onto the band.
            beta = TORRAVIO_Cmath.CalcDelta(delta, gamma, False)
            'the angle from start of last entry to end of last entry and compare to next
            DeltaA = Math.Abs(PointExtrusion(0) - PolarPt3(0)) + sHorGap

            'will not place stations if it is within the width of the CrossingSta Width with delta > 0.1
            If bViewportScale Then
                ' Accumulates the projected run since the band start, in drawing units.
                PrevMaxStation = (tempStation - WorkWithSta) * Math.Cos(beta) + PrevMaxStation
            Else
                'this is the largest size of the ht
                PrevMaxStation = (tempStation - WorkWithSta) / CDbl(Shtrow("Scale")) * Math.Cos(beta) + PrevMaxStation
            End If


            'Is ConVERSION FACtOR
            If ProjUnits = 1 Or ProjUnits = 4 Then
                ' Minimum station advance before a label may be realigned. Example: imperial at
                ' TextScale 200 gives 0.1*200 = 20.
                maxStaLength = 2.54 / 1000.0     'm in project units
            Else
                maxStaLength = 1.0 / 10.0    'ft in project units
            End If


            If bReturnNoLinePoint = False Then
                If tempStation > WorkWithSta + maxStaLength * TextScale Then

                    'Don't put down station label point if distance from last one is less than PrevMaxStation label spot
                    If PrevMaxStation > DeltaA Then
                        If aligndir Then
                            PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PolarPt3, 0, PrevMaxStation)
                        Else
                            PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PolarPt3, TORRAVIO_Cmath.D2R(180), PrevMaxStation)
                        End If

                        If TicAboveRef Then
                            PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PointExtrusion, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaH * TextScale * 0.03)
                        Else
                            PointExtrusion = TORRAVIO_Acad_Utilities.PolarPoint(PointExtrusion, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrProfStaH * TextScale * 0.1)
                        End If


                    End If
                End If
            End If
            'Put the station plus the description in the string
            If DescSta Then
                ' Grid stations carry an empty description, so their text ends in a single space.
                StrText = Format(allStaDict.GetKey(i), StaFormat) & " " & allStaDict.GetByIndex(i).ToString
            Else
                StrText = Format(allStaDict.GetKey(i), StaFormat)
            End If

            OutExtents = DWGDR.DrawStationText(ThisDrawing.ActiveLayout.Name, PointExtrusion, TextStyleName, StrText, sTextHeight * TextScale, TORRAVIO_Cmath.D2R(sTextAngle), sWidth, sLayerName, _
            LineExtrusion, InsertExtrusion, ObjIDs, TextAlign, TextMMS.Oblique, "")
            ' This label position becomes the reference for the spacing test on the next label.
            ptfEquSta_Pt = PointExtrusion

            ' The current label point becomes the start of the next direction step.
            ptf_StartPT(0) = ptf_EndPT(0)
            ptf_StartPT(1) = ptf_EndPT(1)
            ptf_StartPT(2) = ptf_EndPT(2)

            WorkWithSta = tempStation

            mline = Nothing

nextProfJ:

        Next

        ' The early exits above return before this line, so disposal happens only when drawing
        ' completes.
        DWGDR.Dispose()

    End Function

End Class
