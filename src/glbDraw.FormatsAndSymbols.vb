' Formats values as text for drawing labels and reads symbol data, all through state this class
' holds elsewhere: ProjUnits, the ADO connection globalDbs with its connection string DwgDB, the
' drawing ThisDrawing and the flag bViewportScale. FormatStrMP turns a station into a value
' divided by 1000 or 5280. Format2DMS and FormatDefAngle write decimal degrees as degrees, minutes
' and seconds, using the AutoCAD text code %%d for the degree sign. findSymbol and findSymbolID
' query the [symbol] table, and InsertPSSymbol places a block in paper space. findSymbolID closes
' globalDbs when it finishes, so findSymbol and any later lookup first reopen it from DwgDB when
' it is closed.
Partial Public Class glbDraw
    ''' <summary>
    ''' The station is divided by 1000 when ProjUnits is 1 or 4, and by 5280 (feet in a mile)
    ''' otherwise, then formatted with staformat; for example, 10560 with ProjUnits 2 and "0.00"
    ''' gives "2.00". With StationAndMP set, both values are joined by Seperator: MPFirst puts the
    ''' divided value first and appends station without staformat, otherwise the formatted station
    ''' comes first.
    ''' </summary>
    Function FormatStrMP(ByRef station As Double, ByRef staformat As String, Optional ByRef StationAndMP As Boolean = False, Optional ByRef Seperator As String = "", Optional ByRef MPFirst As Boolean = False) As String
        Dim tmpStr As String
        Dim tmp As String

        If ProjUnits = 1 Or ProjUnits = 4 Then
            tmp = Format(station / 1000, staformat)
        Else
            tmp = Format(station / 5280, staformat)
        End If

        tmpStr = tmp
        If StationAndMP Then
            If MPFirst Then
                tmpStr = tmp & Seperator & station
            Else
                tmpStr = Format$(station, staformat) & Seperator & tmp
            End If
        End If

        FormatStrMP = tmpStr

    End Function

    ''' <summary>
    ''' Splits the absolute angle into whole degrees, whole minutes and fractional seconds, carries
    ''' rounded-up parts upward, then builds the text with a sign prefix chosen before the absolute
    ''' value is taken.
    ''' </summary>
    Function Format2DMS(ByRef dbAng As Double, ByRef iPrec As Integer) As String

        Dim strSeconds As String
        Dim strMinutes As String
        Dim strDegrees As String
        Dim dbSeconds As Double
        Dim iMinutes As Short
        Dim iDegrees As Short
        Dim strSign As String

        If dbAng < 0 Then
            strSign = "-"
        Else
            strSign = ""
        End If

        strSeconds = """"
        strMinutes = "'"
        strDegrees = "%%d"
        On Error GoTo bye

        ' dbAng is ByRef, so the caller's variable is left holding the absolute value.
        dbAng = Math.Abs(dbAng)
        ' iDegrees and iMinutes are Short, so an angle of 32768 degrees or more overflows here and
        ' jumps to bye.
        iDegrees = Fix(dbAng)
        iMinutes = Fix((dbAng - iDegrees) * 60)
        dbSeconds = ((dbAng - iDegrees) * 60 - iMinutes) * 60
        ' Each check formats the part to a whole number, so seconds of 59.5 or more count as 60
        ' and carry. For example, 10.99999 gives 10, 59 and 59.964 seconds; "60" carries to 60
        ' minutes and 0 seconds, the second minute check carries again, and the result is
        ' 11%%d00'00".
        If Format(iMinutes, "0#") > 59 Then
            iDegrees += 1
            iMinutes = 0
        End If
        If Format(dbSeconds, "0#") > 59 Then
            iMinutes += 1
            dbSeconds = 0
        End If
        If Format(iMinutes, "0#") > 59 Then
            iDegrees += 1
            iMinutes = 0
        End If

        ' 0 shows degrees only, 1 adds minutes, 2 adds whole seconds, and 3 to 9 show seconds with
        ' iPrec minus 2 decimals; any other value uses 4 decimals.
        Select Case iPrec
            Case 0 : Return strSign & iDegrees & "%%d"
            Case 1 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes
            Case 2 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(Fix(dbSeconds), "00") & strSeconds
            Case 3 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.0") & strSeconds
            Case 4 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.00") & strSeconds
            Case 5 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.000") & strSeconds
            Case 6 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.0000") & strSeconds
            Case 7 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.00000") & strSeconds
            Case 8 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.000000") & strSeconds
            Case 9 : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.0000000") & strSeconds
            Case Else : Return strSign & iDegrees & "%%d" & Format(iMinutes, "00") & strMinutes & Format(dbSeconds, "00.0000") & strSeconds
        End Select

' Reached only on an error; it returns the angle as a plain number with one decimal, already made
' positive if the error came after the absolute value was taken.
bye:    Return Format(dbAng, "00.0")

    End Function

    ''' <summary>
    ''' Uses the same split and carry steps as Format2DMS with Integer parts, but the output is
    ''' chosen by defangformat and, for seconds, by iFormat, where iFormat gives the number of
    ''' second decimals directly, so 1 means one decimal, whereas Format2DMS needs 3 for that.
    ''' </summary>
    Function FormatDefAngle(ByRef dbAng As Double, ByRef defangformat As Integer, Optional ByVal iFormat As Integer = -1) As String
        Dim strSeconds As String
        Dim strMinutes As String
        Dim strDegrees As String
        Dim dbSeconds As Double
        Dim iMinutes As Integer
        Dim iDegrees As Integer
        Dim strSign As String

        If dbAng < 0 Then
            strSign = "-"
        Else
            strSign = ""
        End If
        strSeconds = """"
        strMinutes = "'"
        strDegrees = "%%d"
        Try
            dbAng = Math.Abs(dbAng)
            iDegrees = Fix(dbAng)
            iMinutes = Fix((dbAng - iDegrees) * 60)
            dbSeconds = ((dbAng - iDegrees) * 60 - iMinutes) * 60
            If Format(iMinutes, "0#") > 59 Then
                iDegrees += 1
                iMinutes = 0
            End If
            If Format(dbSeconds, "0#") > 59 Then
                iMinutes += 1
                dbSeconds = 0
            End If
            If Format(iMinutes, "0#") > 59 Then
                iDegrees += 1
                iMinutes = 0
            End If

            ' 2 shows degrees only, 1 shows degrees and minutes, and 0 adds seconds; any other
            ' defangformat matches no case, so the function returns Nothing.
            Select Case defangformat
                Case 2
                    FormatDefAngle = strSign & iDegrees & "%%d"
                Case 1
                    FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes
                Case 0
                    ' The default iFormat of -1 and an iFormat of 0 both give whole seconds, and
                    ' values above 9 fall back to 4 decimals.
                    If iFormat > -1 Then
                        Select Case iFormat
                            Case 0
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(Fix(dbSeconds), "00") & strSeconds
                            Case 1
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.0") & strSeconds
                            Case 2
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.00") & strSeconds
                            Case 3
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.000") & strSeconds
                            Case 4
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.0000") & strSeconds
                            Case 5
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.00000") & strSeconds
                            Case 6
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.000000") & strSeconds
                            Case 7
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.0000000") & strSeconds
                            Case 8
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.00000000") & strSeconds
                            Case 9
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.000000000") & strSeconds
                            Case Else
                                FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(dbSeconds, "00.0000") & strSeconds
                        End Select
                    Else
                        'Seconds are shown as an integer instead of a decimal, as in C3D.
                        FormatDefAngle = strSign & iDegrees & "%%d" & Format$(iMinutes, "00") & strMinutes & Format$(Fix(dbSeconds), "00") & strSeconds
                    End If
            End Select

        Catch ex As Exception
            ' Any exception yields the absolute angle formatted with one decimal.
            FormatDefAngle = Format(dbAng, "00.0")
        End Try
        Return FormatDefAngle

    End Function

    ''' <summary>
    ''' Returns the symbol record for SymID as "name|layer|length|text", where name joins SYM_Path
    ''' and SYM_Name. If no row matches, it returns "". On error it shows a message, closes the
    ''' recordset and returns "".
    ''' </summary>
    Function findSymbol(ByRef SymID As Integer) As String
        Dim rs_symbol As New ADODB.Recordset
        Dim sql As String
        Dim Symname As String
        Dim symLayer As String
        Dim symLength As String
        Dim symText As String

        Try
            findSymbol = ""
            sql = "select * from [symbol] WHERE [SYMID] = " & SymID
            ' findSymbolID closes the shared connection after each lookup, so it is reopened here
            ' when needed.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            rs_symbol.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' Every matching row overwrites the result, so with duplicate SYMIDs the last row read
            ' wins.
            Do While Not rs_symbol.EOF()
                ' A null SYM_Name discards the other fields and uses fixed defaults; a null
                ' SYM_Len elsewhere becomes "0.12", not "0.125".
                If IsDBNull(rs_symbol.Fields("SYM_Name").Value) Then
                    Symname = ""
                    symLayer = "0"
                    symText = " "
                    symLength = "0.125"
                Else
                    Symname = rs_symbol.Fields("SYM_Path").Value & rs_symbol.Fields("SYM_Name").Value
                    If IsDBNull(rs_symbol.Fields("SYM_Layer").Value) Then
                        symLayer = "0"
                    Else
                        symLayer = rs_symbol.Fields("SYM_Layer").Value
                    End If
                    If IsDBNull(rs_symbol.Fields("SYM_Len").Value) Then
                        symLength = "0.12"
                    Else
                        ' The length is rounded to 6 decimals and stored as its string form.
                        symLength = Math.Round(rs_symbol.Fields("SYM_Len").Value, 6)
                    End If
                    If IsDBNull(rs_symbol.Fields("SYM_Text").Value) Then
                        symText = " "
                    Else
                        ' Empty text becomes a single space, so the last field after the final "|"
                        ' is never empty.
                        If rs_symbol.Fields("SYM_Text").Value = "" Then
                            symText = " "
                        Else
                            symText = rs_symbol.Fields("SYM_Text").Value
                        End If

                    End If

                End If
                findSymbol = Symname & "|" & symLayer & "|" & symLength & "|" & symText
                rs_symbol.MoveNext()
            Loop
            rs_symbol.Close()

            Exit Function
        Catch ex As Exception
            MsgBox(Err.Description)
            If rs_symbol.State <> ADODB.ObjectStateEnum.adStateClosed Then rs_symbol.Close()
            findSymbol = ""
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Single quotes in SymName are doubled so the name stays inside the SQL string literal. If no
    ''' row matches or an error occurs, 0 is returned.
    ''' </summary>
    Function findSymbolID(ByRef SymName As String) As Integer
        Dim rs_symbol As New ADODB.Recordset
        Dim sql As String
        Try

            sql = "select [SYMID] from [symbol] WHERE [Sym_Name] = '" & Replace(SymName, "'", "''") & "'"
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            rs_symbol.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If rs_symbol.RecordCount > 0 Then
                findSymbolID = rs_symbol.Fields("SYMID").Value
            End If
            rs_symbol.Close()
            ' A State of 1 means the connection is open; it is closed after every successful
            ' lookup.
            If globalDbs.State = 1 Then globalDbs.Close()
            Exit Function
        Catch ex As Exception
            MsgBox(Err.Description)
            findSymbolID = 0
            Exit Function
        End Try
    End Function



    ''' <summary>
    ''' Returns False at once for the "&lt;NO SYMBOL&gt;" layer, and also when any error after the
    ''' layer is added jumps to er1, because the function value keeps its default. Otherwise it
    ''' returns whether the inserted block carries attributes.
    ''' </summary>
    Function InsertPSSymbol(ByRef Name As String, ByRef PT1() As Double, ByVal hgt As Double, ByRef Symlayer As String, ByRef xdataType As Object, ByRef xdata As Object, Optional strSta As String = "") As Boolean
        Dim blk_ref As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        Dim AcadLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim bHasAttributes As Boolean = False
        If Symlayer = "<NO SYMBOL>" Then Return False
        AcadLayer = ThisDrawing.Layers.Add(Trim$(Symlayer))
        On Error GoTo er1
        ' Without viewport scaling the block is inserted at scale 1 and hgt is ignored; otherwise
        ' hgt is the uniform X, Y and Z scale, with rotation 0.
        If bViewportScale = False Then hgt = 1
        blk_ref = ThisDrawing.PaperSpace.InsertBlock(PT1, Name, hgt, hgt, hgt, 0#)

        blk_ref.SetXData(xdataType, xdata)
        Dim attributes = blk_ref.GetAttributes()
        If attributes.Length > 0 Then
            bHasAttributes = True

            ' Each pass writes strSta into the first attribute only.
            For i As Integer = LBound(attributes) To UBound(attributes)
                System.Windows.Forms.Application.DoEvents()
                attributes(0).TextString = strSta
            Next
            attributes = System.DBNull.Value
        End If
        ' The layer is set after the XData and attribute text are written, then Update refreshes
        ' the block in the drawing.
        blk_ref.Layer = Trim$(Symlayer)
        blk_ref.Update()
        InsertPSSymbol = bHasAttributes
        blk_ref = Nothing
        AcadLayer = Nothing

        Exit Function
er1:
    End Function

    ''' <summary>
    ''' Fills StrList with lines of at most about MaxChars characters and returns the index of the
    ''' last line, which is the line count minus one. Text containing "\P" in either case is split
    ''' on it instead. An error returns 0.
    ''' </summary>
    Function WrapString(ByRef OString As String, ByRef StrList As Object, ByRef MaxChars As Integer) As Integer

        Dim chars As Integer
        Dim strs() As String
        Dim I As Integer
        Dim lastterm As Integer = 0
        Dim strline As String

        WrapString = 0

        On Error GoTo bye

        chars = Len(OString)


        ' Text that contains "\P" is split on "\P" below, not wrapped
        ' by words.
        If InStr(1, OString, "\P", vbTextCompare) > 0 Then GoTo toomany

        ReDim StrList(0)

        If chars < MaxChars Then
            ' Shorter text without "\P" returns 0 and leaves StrList with the text as its single line.
            If InStr(1, OString, "\P", vbTextCompare) < 1 Then
                StrList(0) = OString
                Return 0
            End If
        End If

        ' Words are added while the running length stays within MaxChars. With MaxChars 8, "aaa
        ' bbb ccc" builds "aaa bbb" (length 7), then adding "ccc" reaches 10 and starts a new
        ' line, so StrList holds "aaa bbb" and "ccc" and 1 is returned.
        strs = Split(OString, " ")

        chars = 0
        strline = ""
        For I = 0 To UBound(strs)
            chars += Len(strs(I))
            If chars > MaxChars Then
                chars = 0
                ReDim Preserve StrList(lastterm)
                StrList(lastterm) = strline
                chars = Len(strs(I))
                lastterm += 1
                strline = strs(I)
            Else
                If I = 0 Then
                    strline = strs(I)
                Else
                    strline = strline & " " & strs(I)
                    chars = Len(strline)
                End If
            End If

        Next

        ReDim Preserve StrList(lastterm)
        StrList(lastterm) = strline

        Return lastterm

toomany:

        ' The limit of 10 means any "\P" after the ninth remains inside the tenth line.
        strs = Split(OString, "\P", 10, vbTextCompare)

        ReDim StrList(UBound(strs))
        For I = 0 To UBound(strs)
            StrList(I) = strs(I)
        Next

        Return UBound(StrList)

bye:

    End Function

End Class
