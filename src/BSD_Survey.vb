Imports ADODB
Imports System.Collections.ObjectModel
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml
''' <summary>
''' Imports feature-code libraries into the drawing database through the shared globalDbs
''' connection. It writes the Code, Attribute and MenuItems tables, plus Layer for XML files.
''' </summary>
Public Class BSD_Survey
    ''' <summary>
    ''' Error reporting for the two text readers. readFCLFile and readTrimbleFile pass a message and
    ''' two zeros to its Write_Error_Log. writeTrimbleFile and readFXLFile do not use it.
    ''' </summary>
    Dim dbglb1 As New glbUtils
    ''' <summary>
    ''' Writes the Code, Attribute and MenuItems tables to strFilename as the comma-separated text
    ''' that readTrimbleFile parses, so a library can be exported and read back. File number 1 is
    ''' used throughout, so that number must be free when this runs. At the end only the three
    ''' recordsets and the file are closed; the shared connection is not closed here.
    ''' </summary>
    Public Sub writeTrimbleFile(ByRef strFilename As Object)
        ' The three recordsets stay open for the whole export. Attribute rows are rescanned from
        ' the top for each code, and menu rows from the top for each matching attribute. The work
        ' therefore grows with codes times attribute rows times menu rows.
        Dim rsCodes As New ADODB.Recordset
        Dim rsMenu As New ADODB.Recordset
        Dim rsAttributes As New ADODB.Recordset

        ' OpenMode.Output creates the file or empties an existing one.
        FileOpen(1, strFilename, Microsoft.VisualBasic.OpenMode.Output)

        Dim strAttSQL As String
        ' Sorting by Column puts each code's attribute lines in column order. readTrimbleFile
        ' numbers columns by the order of the lines, so the order read back matches the stored
        ' order.
        strAttSQL = "select * from [Attribute] order by [Column]"
        Dim strCodeSQL As String
        strCodeSQL = "select * from [Code]"
        Dim strMenuSQL As String
        strMenuSQL = "select * from [MenuItems]"

        ' Opened here only when closed. An already open connection is used unchanged, and this
        ' method leaves it open afterwards.
        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        'open recordsets
        rsAttributes.Open(strAttSQL, globalDbs, 1, 3)
        rsCodes.Open(strCodeSQL, globalDbs, 1, 3)
        rsMenu.Open(strMenuSQL, globalDbs, 1, 3)

        ' Each code as readTrimbleFile reads it: the code line, its attributes in column order
        ' (columns 1 to 7 are the fixed ones the reader adds itself), a menu's items after it, items
        ' with a symid as DEFAULT lines, and a blank line that ends the code. The format knows only
        ' POINT, LINE and AREA codes, so codes of other kinds (feature tables) are left out.
        Dim strCode As String, strAtt As String, strDict As String, strReq As String, strDefaults As String
        Do While Not rsCodes.EOF
            ' Appending an empty string turns a Null Code into "", so StrComp further down never
            ' receives DBNull for the code.
            strCode = rsCodes.Fields("Code").Value & ""
            ' The type is upper-cased before matching, so point, Point and POINT all qualify, and
            ' the upper-cased form is the one printed. A Null EntityType becomes "", falls outside
            ' the three cases, and that code produces no lines at all.
            Select Case UCase(rsCodes.Fields("EntityType").Value & "")
                Case "POINT", "LINE", "AREA"
                    ' The code line is the quoted code, the type, then the quoted description. For
                    ' Code ELC, EntityType line and Description Cable, the line is
                    ' "ELC",LINE,"Cable". readTrimbleFile takes the second field as the record
                    ' kind and the third as the description.
                    PrintLine(1, """" & strCode & """," & UCase(rsCodes.Fields("EntityType").Value) & ",""" & rsCodes.Fields("Description").Value & """")
                    ' Rewinds the attribute recordset for each code. The RecordCount guard keeps
                    ' the rewind off an empty table. The inner loop then walks every attribute row
                    ' and filters by code.
                    If rsAttributes.RecordCount > 0 Then rsAttributes.MoveFirst()
                    Do While Not rsAttributes.EOF
                        ' Keeps rows of this code, compared ignoring case, whose Column is above
                        ' 7. Val of a Null or non-numeric Column is 0, so such rows are skipped as
                        ' well. For a code with columns 1 to 9, only columns 8 and 9 are written.
                        If StrComp(rsAttributes.Fields("Code").Value & "", strCode, vbTextCompare) = 0 And Val(rsAttributes.Fields("Column").Value & "") > 7 Then
                            strAtt = rsAttributes.Fields("Attribute").Value & ""
                            ' Upper-casing lets Text50, TEXT255 and text all match the TEXT*
                            ' pattern. An attribute whose dictionary matches none of the four
                            ' branches gets no definition line, but its menu rows are still
                            ' scanned and may still produce DEFAULT lines.
                            strDict = UCase(rsAttributes.Fields("DICTIONARY").Value & "")
                            ' Equals against True is False for DBNull and for False, so only a
                            ' stored True adds ",required". readTrimbleFile matches that word
                            ' exactly, in lower case.
                            strReq = If(Equals(rsAttributes.Fields("REQUIRED").Value, True), ",required", "")
                            If strDict Like "TEXT*" Then
                                ' The TEXT line is the name, TEXT, LENGTH, then an optional
                                ' required. Attribute Material with LENGTH 30 and REQUIRED True
                                ' gives "Material",TEXT,30,required. The reader takes 30 from the
                                ' third field and required from the fourth.
                                PrintLine(1, """" & strAtt & """,TEXT," & rsAttributes.Fields("LENGTH").Value & strReq)
                            ElseIf strDict = "MENU" Then
                                ' A MENU line carries no length, and its list values follow as
                                ' one-field lines. For a required attribute Type the line is
                                ' "Type",MENU,required, and the reader looks for required in the
                                ' third field.
                                PrintLine(1, """" & strAtt & """,MENU" & strReq)
                            ElseIf strDict = "NUMBER" Then
                                ' The NUMERIC line uses the field order the reader expects:
                                ' decimal places, minimum, maximum, default, then an optional
                                ' required. Depth with 2 decimals, range 0 to 10, default 0 and
                                ' required gives "Depth",NUMERIC,2,0,10,0,required.
                                PrintLine(1, """" & strAtt & """,NUMERIC," & rsAttributes.Fields("DecimalPlaces").Value & "," & rsAttributes.Fields("MINIMUMVALUE").Value & "," & rsAttributes.Fields("MAXIMUMVALUE").Value & "," & rsAttributes.Fields("DEFAULTVALUE").Value & strReq)
                            ElseIf strDict = "DATE" Or strDict = "TIME" Then
                                ' A DATE or TIME line holds AutoGen as auto or manual, then the
                                ' format, then AutoUpdate as auto or manual. No required flag is
                                ' written for these. AutoGen True, format dd/MM/yyyy and
                                ' AutoUpdate False give "Surveyed",DATE,auto,dd/MM/yyyy,manual.
                                PrintLine(1, """" & strAtt & """," & strDict & "," & If(Equals(rsAttributes.Fields("AUTOGEN").Value, True), "auto", "manual") & "," & rsAttributes.Fields("FORMAT").Value & "," & If(Equals(rsAttributes.Fields("AUTOUPDATE").Value, True), "auto", "manual"))
                            End If
                            ' DEFAULT lines are gathered here and printed after the menu scan, so
                            ' in the output the list values of an attribute come before its
                            ' DEFAULT lines.
                            strDefaults = ""
                            ' Menu rows are rewound for each attribute, with the same empty-table
                            ' guard as the attribute rewind.
                            If rsMenu.RecordCount > 0 Then rsMenu.MoveFirst()
                            Do While Not rsMenu.EOF
                                ' A menu row belongs to this attribute only when both its Code and
                                ' its Attribute match, each compared ignoring case.
                                If StrComp(rsMenu.Fields("Code").Value & "", strCode, vbTextCompare) = 0 And StrComp(rsMenu.Fields("Attribute").Value & "", strAtt, vbTextCompare) = 0 Then
                                    If strDict = "MENU" And IsDBNull(rsMenu.Fields("SymID").Value) Then
                                        ' Printed at once as a one-field line such as "Steel". The
                                        ' reader stores such a line as a value for the current
                                        ' code and attribute.
                                        PrintLine(1, """" & rsMenu.Fields("Value").Value & """")
                                    Else
                                        ' Each DEFAULT entry ends in vbCrLf. Values 0 and 5 make
                                        ' strDefaults hold "0",DEFAULT and "5",DEFAULT on two
                                        ' lines.
                                        strDefaults = strDefaults & """" & rsMenu.Fields("Value").Value & """,DEFAULT" & vbCrLf
                                    End If
                                End If
                                rsMenu.MoveNext()
                            Loop
                            ' Print adds no line break of its own. The entries already end in
                            ' vbCrLf, and an empty strDefaults writes nothing, so no stray blank
                            ' line appears between attributes.
                            Print(1, strDefaults)
                        End If
                        rsAttributes.MoveNext()
                    Loop
                    ' A blank line closes each written code. readTrimbleFile treats it as a
                    ' separator, so codes stay apart even when a code has no attributes.
                    PrintLine(1)
            End Select
            rsCodes.MoveNext()
        Loop

        'close recordsets

        rsAttributes.Close()
        rsCodes.Close()
        rsMenu.Close()

        ' Releases file number 1 once every code has been written.
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Reads an FCL text file. Each block that starts with PROCEDURE NewFeatureCode becomes one
    ''' Code row inserted by SQL. The seven fixed columns and any MENU or TEXT attributes are added
    ''' through the attribute recordset, and menu values are inserted by SQL. Lines outside such
    ''' blocks are ignored. readTrimbleFile closes the shared connection before calling this, so the
    ''' connection is reopened below when closed. Two message boxes report the outcome.
    ''' </summary>
    Public Sub readFCLFile(ByRef strFilename As Object)
        Dim rsCodes As New ADODB.Recordset
        Dim rsCheck As New ADODB.Recordset
        Dim rsMenu As New ADODB.Recordset
        Dim rsAttributes As New ADODB.Recordset
        Dim rsLayers As Recordset
        Dim strLine As Object
        Dim strLine2 As Object
        Dim strLine3 As Object
        Dim strLine4 As Object
        Dim strLine5 As Object
        Dim k As Object
        Dim strLine6 As Object
        Dim lngCnt As Object
        Dim strAtt As Object, lngCntAtt As Integer, intCol As Short, intNumberOfAttributes As Short
        Dim strParent As String
        Dim strCatchErrors As Object, lngErrCnt As Integer

        ' Every failing statement is skipped silently. A failed INSERT shows up only through the
        ' RecordsAffected checks below.
        On Error Resume Next

        Dim strs0(6) As String


        Dim strs1(6) As String

        lngErrCnt = 0

        ' strs0 and strs1 are paired by index: column name and its dictionary type. Keep both
        ' arrays in the same order and length 7.
        strs0(0) = "Point_ID"
        strs0(1) = "IMPORTID"
        strs0(2) = "Point_No"
        strs0(3) = "Code"
        strs0(4) = "Northing"
        strs0(5) = "Easting"
        strs0(6) = "Elevation"

        strs1(0) = "AutoNumber"
        strs1(1) = "LONG"
        strs1(2) = "Text50"
        strs1(3) = "Text50"
        strs1(4) = "Number"
        strs1(5) = "Number"
        strs1(6) = "Number"

        Dim lngFileNum
        ' FreeFile returns an unused file number, so this read does not collide with another open
        ' file.
        lngFileNum = FreeFile()
        ' Opened for reading. The outer loop reads line by line with LineInput, and the block
        ' parser reads ahead with more LineInput calls within one outer pass.
        FileOpen(lngFileNum, strFilename, Microsoft.VisualBasic.OpenMode.Input)

        ' strLine98 is a flag for the current block. It stays False until the fixed columns have
        ' been added, and it is reset on each outer line and again before each block body.
        Dim strLine98

        Dim strAttSQL As String
        strAttSQL = "select * from [Attribute] order by [Column]"
        Dim strCodeSQL As String
        strCodeSQL = "select * from [Code]"
        Dim strMenuSQL As String
        strMenuSQL = "select * from [MenuItems]"

        ' The shared connection is opened only if it is closed. An open one is reused as is.
        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        'open recordsets

        rsAttributes.Open(strAttSQL, globalDbs, 1, 3)
        rsCodes.Open(strCodeSQL, globalDbs, 1, 3)
        rsMenu.Open(strMenuSQL, globalDbs, 1, 3)
        ' strAtt is declared As Object, so each strAtt.addnew, strAtt.fields and strAtt!Name call
        ' is bound at run time against rsAttributes. A misspelt member shows up only as a run-time
        ' error, which On Error Resume Next then skips.
        strAtt = rsAttributes

        Dim i As Integer
        Dim i2 As Integer
        Dim rsTemp As Recordset
        Dim ddfsymid As Object

        ' If the symbol table has no rows, MoveFirst and the value read raise errors that On Error
        ' Resume Next skips. ddfsymid then keeps this 0, and every code and menu insert gets symid
        ' 0.
        ddfsymid = 0

        rsTemp = New Recordset
        ' The SymID from the first row of symbol is stamped on every code and menu item this file
        ' adds.
        rsTemp.Open("Select top 1 symid from symbol", globalDbs, 1, 3)
        rsTemp.MoveFirst()

        ddfsymid = rsTemp("symid").Value

        rsTemp.Close()


        ' One pass per line, except that a PROCEDURE block consumes all its lines up to END within
        ' a single pass. The next pass starts after that block.
        Do Until EOF(lngFileNum)
            strLine = LineInput(lngFileNum)

            ' lngCnt counts blank lines. After 10000 of them, reading stops.
            If strLine = "" Then lngCnt = lngCnt + 1
            ' lngCnt is never reset. Blank lines inside block bodies and between blocks add to one
            ' total for the whole file.
            If lngCnt > 10000 Then Exit Do

            strLine98 = False

            'PROCEDURE NewFeatureCode
            If InStr(1, strLine, "PROCEDURE NewFeatureCode", vbTextCompare) = 1 Then
                ' Expects a fixed layout: DESCRIPTION on the next line, then MATCH. For example,
                ' MATCH "ELC" gives ELC, while DESCRIPTION "ELC" Cable gives "ELC" Cable with its
                ' quotes kept.
                strLine2 = LineInput(lngFileNum)
                'DESCRIPTION "ELC" Cable
                strLine2 = Trim(Replace(strLine2, "DESCRIPTION", ""))
                ' The line right after DESCRIPTION is taken as the MATCH line whatever it holds.
                ' The layout of a block is not checked.
                strLine3 = LineInput(lngFileNum)
                'MATCH "ELC"
                intNumberOfAttributes = 0
                ' Removes "MATCH " with its trailing space, then every double quote, so MATCH
                ' "ELC" gives ELC. This value is the code on every row added for the block.
                strLine3 = Trim(Replace(Replace(strLine3, "MATCH ", ""), """", ""))

                ' SubCode is inserted as 0 and set by the UPDATE at the end of the block. Single
                ' quotes in code and description are doubled for the SQL literals. The layer is
                ' pnts_ plus the description with its quotes kept, so DESCRIPTION "ELC" Cable
                ' gives layer pnts_"ELC" Cable.
                globalDbs.Execute("INSERT INTO Code ( Code, Description, SymID, SubCode, ScanToTBL, layer )Values( '" & Replace(strLine3, "'", "''") & "','" & Replace(strLine2, "'", "''") & "'," & ddfsymid & "," & intNumberOfAttributes & " , 3,'" & "pnts_" & Replace(strLine2, "'", "''") & "')")
                ' lngCntAtt counts every block seen, whether or not its insert succeeded.
                lngCntAtt = lngCntAtt + 1
                ' intCol sums what globalDbs.RecordsAffected reports after each insert, and it is
                ' the count shown as Codes Added. If 10 blocks are read and 9 inserts report one
                ' row, intCol is 9 and lngCntAtt is 10, so the second message box appears.
                intCol = globalDbs.RecordsAffected + intCol

                ' A code whose INSERT affected no row is written to the error log.
                If globalDbs.RecordsAffected < 1 Then
                    ' The failure is only logged. The block body is still parsed, so attribute and
                    ' menu rows are added under this code even when its Code row was not.
                    Call dbglb1.Write_Error_Log("unable to Add code: " & strLine3, 0, 0)

                End If

                strLine98 = False

                ' The body ends at a line that is exactly END or at the end of the file. The test
                ' is case-sensitive and sees strLine6 after the marker stripping further down, so
                ' a padded " END" is trimmed first and still ends the body.
                Do Until strLine6 = "END" Or EOF(lngFileNum)

                    ' strLine4 keeps the previous body line, after its stripping, so an END can be
                    ' recognised as coming right after a ;<-- END line.
                    strLine4 = strLine6
                    strLine6 = LineInput(lngFileNum)
                    ' An END that directly follows ;<-- END leaves at once, without the marker
                    ' checks. Any other END passes through those checks and then stops the loop at
                    ' its test.
                    If strLine6 = "END" And strLine4 = ";<-- END" Then Exit Do
                    ' The seven fixed columns are added once per code, at its first ATTRIBUTE
                    ' marker. strLine98 blocks a second set. i2 then continues the column
                    ' numbering for MENU and TEXT.
                    If Not InStr(1, strLine6, ";<-- ATTRIBUTE ", vbTextCompare) = 0 And strLine98 = False Then
                        ' Marks the block as having attributes, so the closing UPDATE writes
                        ' SubCode 1.
                        intNumberOfAttributes = 1
                        strLine98 = True
                        ' i2 is the next free column. Starting at 1 gives the fixed columns 1 to
                        ' 7, so the first MENU or TEXT attribute gets 8, the next 9, and so on.
                        i2 = 1
                        For i = 0 To 6
                            strAtt.addnew()
                            strAtt.fields("code").value = strLine3
                            strAtt!Column = i2
                            i2 = i2 + 1
                            strAtt.fields("Attribute").value = strs0(i)
                            strAtt!DICTIONARY = strs1(i)
                            ' UCase makes this match "Code" alone among the seven names. That
                            ' column gets Display 1 and a ", " suffix; the other six get Display 0
                            ' and a single-space suffix.
                            If UCase(strs0(i)) = "CODE" Then
                                strAtt!Display = 1
                                strAtt!SUFFIX = ", "
                            Else
                                strAtt!Display = 0
                                strAtt!SUFFIX = " "
                            End If

                            strAtt!Length = 0
                            strAtt!DecimalPlaces = 0
                            strAtt!MinimumValue = 0.0
                            strAtt!MaximumValue = 0.0
                            strAtt!DefaultValue = 0.0
                            strAtt!Required = False
                            strAtt!Format = " "
                            strAtt!AutoGen = False
                            strAtt!AutoUpdate = False
                            ' Each fixed row is committed on its own. A failed Update is skipped
                            ' by On Error Resume Next, and the loop goes on to the next column.
                            strAtt.Update()
                        Next
                    End If 'attribute type

                    ' Blank body lines count toward the same 10000 limit as blank lines outside
                    ' blocks.
                    If strLine6 = "" Then lngCnt = lngCnt + 1

                    ' Leaving the body loop here does not reset lngCnt, so the outer loop's own
                    ' check also exits on its next pass.
                    If lngCnt > 10000 Then Exit Do
                    ' The marker is stripped so the line can be compared exactly with "MENU" and
                    ' "TEXT".
                    strLine6 = Trim(Replace(strLine6, ";<-- ATTRIBUTE ", ""))

                    'menu

                    If strLine6 = "MENU" Then

                        ' The first line after MENU is skipped. The second holds the name, e.g.
                        ' ;<--   "Name":="Type" gives Type.
                        strLine = LineInput(lngFileNum)
                        ' Two reads: the first line after MENU is discarded, and the second is the
                        ' name line.
                        strLine = LineInput(lngFileNum)
                        ' The marker is removed only in exactly this form, with three spaces. A
                        ' name line in any other form keeps all its text except the double quotes,
                        ' and that text becomes the attribute name.
                        strLine = Trim(Replace(Replace(strLine, ";<--   ""Name"":=", ""), """", ""))

                        ' The MENU attribute row takes the next column from i2 and the dictionary
                        ' Menu. Its numeric limits are zero, and Required, AutoGen and AutoUpdate
                        ' are set to 0.
                        strAtt.addnew
                        strAtt.fields("code").value = strLine3
                        strAtt!Column = i2
                        i2 = i2 + 1
                        ' strLine keeps this name for the MenuItems inserts that follow, until it
                        ' is cleared after the list.
                        strAtt.fields("Attribute").value = strLine
                        strAtt!DICTIONARY = "Menu"
                        strAtt!SUFFIX = " "
                        strAtt!Display = 0
                        strAtt!Length = 0
                        strAtt!DecimalPlaces = 0
                        strAtt!MinimumValue = 0.0
                        strAtt!MaximumValue = 0.0

                        strAtt!DefaultValue = 0.0
                        strAtt!Required = 0
                        strAtt!Format = " "
                        strAtt!AutoGen = 0
                        strAtt!AutoUpdate = 0

                        strAtt.Update()

                        ' Reads up to ";<-- END" or the end of the file. Only lines starting with
                        ' the MenuItem marker become values.
                        Do Until k = ";<-- END" Or EOF(lngFileNum)
                            ' k is both the current line and the stop test, so the ;<-- END line
                            ' itself ends the list.
                            k = LineInput(lngFileNum)
                            ' Only lines that begin with the MenuItem marker, matched ignoring
                            ' case, become values. Other lines in the list are passed over.
                            If InStr(1, k, ";<--   ""MenuItem"":=", vbTextCompare) = 1 Then
                                ' Cuts at the first "|||", then removes the marker, quotes, "|"
                                ' and "/". For example, ;<--   "MenuItem":="Steel"|||… gives
                                ' Steel.
                                k = Mid(k, 1, InStr(1, k, "|||", vbTextCompare) - 1)
                                k = Trim(Replace(Replace(Replace(Replace(k, ";<--   ""MenuItem"":=", ""), """", ""), "|", ""), "/", ""))
                                ' Inserted with the block's code, this MENU attribute's name and
                                ' ddfsymid, with each single quote doubled. A failed insert is
                                ' neither counted nor logged.
                                globalDbs.Execute("INSERT INTO MenuItems ( Code, Attribute, [Value], SYMID ) VALUES('" & Replace(strLine3, "'", "''") & "','" & Replace(strLine, "'", "''") & "','" & Replace(k, "'", "''") & "'," & ddfsymid & ")")
                                ' A stored menu value also marks the block as having attributes
                                ' for the closing UPDATE.
                                intNumberOfAttributes = 1
                            End If
                        Loop
                        ' k is reset so the next MENU block enters its item loop. A leftover ";<--
                        ' END" would skip that loop.
                        k = ""
                        strLine = ""

                    End If

                    ' A TEXT attribute uses the same skip-one-then-read layout as MENU for its
                    ' name, then the same pattern again for its length.
                    If strLine6 = "TEXT" Then
                        'text attribute then!
                        strLine = LineInput(lngFileNum)
                        strLine = LineInput(lngFileNum)
                        ' Unlike MENU names, TEXT names lose their apostrophes as well as their
                        ' double quotes.
                        strLine = Trim(Replace(Replace(Replace(strLine, ";<--   ""Name"":=", ""), """", ""), "'", ""))
                        strLine2 = LineInput(lngFileNum)
                        ' The second read is the LENGTH line, so ;<--   "LENGTH":="80" gives 80.
                        strLine2 = LineInput(lngFileNum)
                        strLine2 = Trim(Replace(Replace(strLine2, ";<--   ""LENGTH"":=", ""), """", ""))

                        strAtt.addnew()
                        strAtt.fields("code").value = strLine3
                        strAtt!Column = i2
                        i2 = i2 + 1
                        strAtt.fields("Attribute").value = strLine
                        ' A length over 50 maps to Text255, otherwise Text50. For example, 80
                        ' gives Text255 and 50 gives Text50.
                        If strLine2 > 50 Then
                            strAtt!DICTIONARY = "Text255"
                        Else
                            strAtt!DICTIONARY = "Text50"
                        End If
                        strAtt!SUFFIX = " "
                        strAtt!Display = 0
                        ' The length read from the file only selects the dictionary. LENGTH itself
                        ' is stored as 0.
                        strAtt!Length = 0
                        strAtt!DecimalPlaces = 0
                        strAtt!MinimumValue = 0.0
                        strAtt!MaximumValue = 0.0
                        strAtt!DefaultValue = 0.0
                        strAtt!Required = 0
                        strAtt!Format = " "
                        strAtt!AutoGen = 0
                        strAtt!AutoUpdate = 0

                        strAtt.Update()


                    End If

                Loop
                ' strLine6 must be cleared here. Otherwise it still reads "END" and the next
                ' PROCEDURE's body loop would exit at once.
                strLine6 = ""
                ' Final SubCode: 1 if any attribute or menu value was seen for this code, else 0.
                globalDbs.Execute("UPDATE Code SET Code.SubCode = " & intNumberOfAttributes & " WHERE (((Code.Code)='" & Replace(strLine3, "'", "''") & "'));")
                ' Reset so the next block's insert starts with SubCode 0.
                intNumberOfAttributes = 0

            End If
        Loop
        ' Closes only the input file.
        FileClose(lngFileNum)

        ' intCol is shown as the added count. The second box appears only when fewer rows were
        ' reported added than blocks were read.
        MsgBox(intCol & " Codes Added to Seed File", MsgBoxStyle.Information, "Complete")
        If lngCntAtt > intCol Then
            MsgBox("Some Codes where not added, Please review log.", Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error")

        End If
    End Sub
    ''' <summary>
    ''' Reads the comma-separated format that writeTrimbleFile writes. Each nonblank line is split
    ''' into fields after commas inside double quotes are protected. The first field, unquoted, is a
    ''' name or value, and the second, upper-cased, picks the record kind. Code lines add a Code row
    ''' and the seven fixed columns, attribute lines append columns to the last code, and one-field
    ''' and DEFAULT lines add menu values. A file that looks like FCL can be handed to readFCLFile.
    ''' At the end the recordsets, file and connection are closed and counts are reported.
    ''' </summary>
    Public Sub readTrimbleFile(ByRef strFilename As Object)


        Dim key As String
        Dim taskKey As String
        Dim strAttribute As String
        Dim strValue As String
        Dim strDataType As String
        Dim lngCodeCnt As Integer
        Dim lngSubCodeCnt As Integer
        Dim strMenuName As String
        Dim lngCntAttr As Integer
        Dim rsCodes As New ADODB.Recordset
        Dim rsMenu As New ADODB.Recordset
        Dim rsAttributes As New ADODB.Recordset
        Dim strLine As String
        Dim strArray() As String
        Dim strName As String
        Dim strType As String

        Dim strDateAutoGenerate As Boolean
        Dim strDateFormat As String
        Dim strDateAutoUpdate As Boolean
        Dim strTimeAutoGenerate As Boolean
        Dim strTimeFormat As String
        Dim strTimeAutoUpdate As Boolean
        Dim intLength As Integer
        Dim intDecPlaces As Integer
        Dim dblMax As Double
        Dim dblMin As Double
        Dim dblDefVal As Double
        Dim strLayer As String
        Dim strCategory As String
        Dim strArcLine As String
        Dim boolRequired As Boolean

        Dim strTempValue As String
        Dim intTemp As Integer
        Dim errpntcode As Integer
        Dim ddfdupcode As String
        Dim strCodeID As String
        Dim strAttributeID As String
        Dim strCodeType As String
        Dim strSuffix As String
        Dim lngImportCnt As Integer

        ' atts False means strLine still holds a line that has not been handled, so the next pass
        ' handles it without reading. It starts True so that the first pass reads a line.
        Dim atts As Boolean = True
        On Error Resume Next

        ' The same seven fixed columns and types as in readFCLFile, paired by index.
        Dim strs0(6) As String
        Dim strs1(6) As String

        strs0(0) = "Point_ID"
        strs0(1) = "IMPORTID"
        strs0(2) = "Point_No"
        strs0(3) = "Code"
        strs0(4) = "Northing"
        strs0(5) = "Easting"
        strs0(6) = "Elevation"

        strs1(0) = "AutoNumber"
        strs1(1) = "LONG"
        strs1(2) = "Text50"
        strs1(3) = "Text50"
        strs1(4) = "Number"
        strs1(5) = "Number"
        strs1(6) = "Number"

        Dim lngFileNum
        lngFileNum = FreeFile()
        FileOpen(lngFileNum, strFilename, Microsoft.VisualBasic.OpenMode.Input)

        Dim strLine98

        Dim strAttSQL As String
        strAttSQL = "select * from [Attribute] order by [Column]"
        Dim strCodeSQL As String
        strCodeSQL = "select * from [Code]"
        Dim strMenuSQL As String
        strMenuSQL = "select * from [MenuItems]"

        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        'open recordsets
        rsAttributes.Open(strAttSQL, globalDbs, 1, 3)
        rsCodes.Open(strCodeSQL, globalDbs, 1, 3)
        rsMenu.Open(strMenuSQL, globalDbs, 1, 3)
        ' Shows the wait cursor during the import. The cursor is set back to the default after the
        ' loop.
        Cursor.Current = Cursors.WaitCursor
        ' A line kept pending after a menu list is handled even when it was the last one.
        Do While Not EOF(1) Or Not atts
            If atts = True Then
                strLine = LineInput(lngFileNum)
            Else
                atts = True
            End If

            ' A "VERSION FC" line means the file is FCL. Cancel stops reading but still runs the
            ' close-down and report below. No keeps parsing it as this format.
            If InStr(1, strLine, "VERSION FC", vbTextCompare) > 0 Then
                'message to user.
                'skip code below
                MsgBox(strFilename & Chr(10) & "Appears to be a FCL formated file!", vbInformation, "FCL Detected")
                ' Yes closes the file, the three recordsets and the connection, and readFCLFile
                ' then reads the same file from its first line. This method returns without its
                ' own summary.
                Select Case MsgBox("Would you like to process as FCL format?", MsgBoxStyle.YesNoCancel, "FCL Detected")
                    Case MsgBoxResult.Cancel
                        Exit Do
                    Case MsgBoxResult.Yes
                        'close everything and hand over to the FCL reader
                        FileClose(lngFileNum)
                        rsAttributes.Close()
                        rsCodes.Close()
                        rsMenu.Close()
                        If globalDbs.State = ObjectStateEnum.adStateOpen Then
                            globalDbs.Close()
                        End If
                        readFCLFile(strFilename)
                        Exit Sub

                End Select

            End If


            ' A blank line skips parsing and only resets atts.
            If Not strLine = "" Then

                ' Is True while the scan is inside a double-quoted span. Commas met in that state
                ' are replaced with ~~, so Split keeps the quoted text as one field.
                Dim square_brackets_unpaired As Boolean = False
                ' The bound comes from the original length minus one, so the final character is
                ' not examined. Each replacement lengthens the line by one, so the scan ends one
                ' character further from the end for each comma replaced.
                Dim chars_count As Integer = Len(strLine) - 1
                For i As Integer = 1 To chars_count
                    Dim chr As String = Mid(strLine, i, 1)
                    If chr = """" And Not square_brackets_unpaired Then
                        square_brackets_unpaired = True
                    ElseIf chr = """" And square_brackets_unpaired Then
                        square_brackets_unpaired = False
                    ElseIf chr = "," And square_brackets_unpaired Then
                        ' For "ELC",POINT,"Cable, steel", the comma after Cable becomes ~~, giving
                        ' "Cable~~ steel" as one field. The description step turns ~~ back into a
                        ' comma.
                        strLine = Mid(strLine, 1, i - 1) & "~~" & Mid(strLine, i + 1)
                    End If
                Next

                ' Only commas outside quotes remain, so the example splits into "ELC", POINT and
                ' "Cable~~ steel".
                strArray = Split(strLine, ",")
                ' intTemp is the field count minus one: 0 for a one-field line and 2 for the
                ' three-field example.
                intTemp = UBound(strArray)

                ' Split of a nonblank line returns at least one field, so this test holds for
                ' every line that reaches it.
                If intTemp >= 0 Then

                    ' Drops the first and last character of the trimmed first field, which are the
                    ' surrounding quotes. For "ELC", Left(…, 4) gives "ELC and Right(…, 3) gives
                    ' ELC.
                    strAttribute = Right(Left(Trim(strArray(0)), Len(Trim(strArray(0))) - 1), Len(Trim(strArray(0))) - 2)

                    ' A line with one field is a value for the current code and attribute. It is
                    ' stored as a menu item with symid 0, but only after a code has been read.
                    If intTemp > 0 Then
                        ' Trimmed and upper-cased, so " point " and POINT select the same case.
                        strArcLine = UCase(Trim(strArray(1)))
                    Else
                        strArcLine = ""
                        ' Before the first code line strCodeID is empty, so one-field lines are
                        ' dropped.
                        If Not strCodeID = "" Then
                            rsMenu.AddNew()
                            rsMenu.Fields("code").Value = (strCodeID)
                            rsMenu.Fields("Attribute").Value = (strAttributeID)
                            rsMenu.Fields("value").Value = (strAttribute)
                            rsMenu.Fields("symid").Value = 0
                            rsMenu.Update()
                        End If
                    End If

                    ' The second field, upper-cased, picks the record kind. Unknown kinds fall
                    ' through to Case Else and are ignored. Only a "required" field sets the
                    ' required flag of the attribute on this line.
                    boolRequired = False
                    Select Case strArcLine

                        ' DICTIONARY lines are recognised but store nothing.
                        Case "DICTIONARY"
                            atts = True
                        Case "POINT", "LINE", "AREA"
                            atts = True

                            ' From here on, attribute, menu and DEFAULT lines are filed under this
                            ' code until the next code line.
                            strCodeID = strAttribute

                            strCodeType = strArcLine
                            ' A third field exists only when intTemp is above 1. Otherwise the
                            ' code also serves as its description.
                            If intTemp > 1 Then
                                ' Falls back to the code itself when the description field is
                                ' missing or empty.
                                strMenuName = Replace(Right(Left(Trim(strArray(2)), Len(Trim(strArray(2))) - 1), Len(Trim(strArray(2))) - 2), "~~", ",")
                            Else
                                strMenuName = strCodeID
                            End If
                            If strMenuName = "" Then
                                strMenuName = strCodeID
                            End If
                            ' Overwritten with 1 before the fixed columns are written. After those
                            ' seven it is 8 again, ready for the first attribute line.
                            lngCodeCnt = 8
                            rsCodes.AddNew()
                            rsCodes.Fields("code").Value = (strCodeID)
                            rsCodes.Fields("Description").Value = (strMenuName)
                            rsCodes.Fields("symid").Value = 1
                            rsCodes.Fields("Subcode").Value = 0
                            ' The layer name is the code with spaces replaced by underscores, e.g.
                            ' ELC POLE gives ELC_POLE.
                            rsCodes.Fields("Layer").Value = (Replace(strCodeID, " ", "_"))
                            rsCodes.Fields("Category").Value = " "
                            rsCodes.Fields("EntityType").Value = (strCodeType)
                            rsCodes.Fields("ScanToTbl").Value = 1
                            ' Clears any earlier error so that the Err check after the save
                            ' reflects only this code.
                            Err.Clear()
                            ' If the code field is still null after assignment, the value was not
                            ' accepted. The code is logged and the pending row is cancelled
                            ' instead of saved.
                            If Not strCodeID = "" And IsDBNull(rsCodes.Fields("code").Value) Then
                                ' Counted in errpntcode, like a duplicate, and the pending row is
                                ' cancelled so no partial code is saved.
                                Call dbglb1.Write_Error_Log("Cannot import code: " & strCodeID & " Check Length of field in Database ", 0, 0)
                                errpntcode += 1
                                rsCodes.CancelUpdate()
                            Else

                                ' Under On Error Resume Next a failed Update raises nothing here
                                ' and only leaves Err set for the check that follows.
                                rsCodes.Update()

                            End If

                            ' Under On Error Resume Next a failing Update raises nothing, so Err
                            ' is checked here. Any error from the code Update is counted and
                            ' logged as a duplicate code.
                            If Err.Number <> 0 Then
                                'duplicate Code..
                                ddfdupcode = strCodeID
                                ' No Code row is deleted by this method. The code's attribute and
                                ' menu rows are deleted below, so this file's columns take their
                                ' place.
                                Call dbglb1.Write_Error_Log("DDF Duplicate code: " & strCodeID & " has been replaced", 0, 0)
                                errpntcode += 1
                                Err.Clear()
                            Else
                                'clear code if not duplicate
                                ddfdupcode = ""
                                ' Counts only codes saved without an error. Duplicates go to
                                ' errpntcode.
                                lngImportCnt = lngImportCnt + 1
                            End If


                            ' For a duplicate, the code's existing attribute and menu rows are
                            ' deleted, so the columns added next become its only definition.
                            If ddfdupcode = strCodeID Then
                                'remove attribs from duplicate code.
                                taskKey = "DELETE FROM [Attribute] WHERE [Code]= '" & Replace(ddfdupcode, "'", "''") & "'"
                                ' Runs only for a duplicate. Attribute and menu rows are deleted
                                ' by code text, with single quotes doubled, before the fixed
                                ' columns are added again.
                                globalDbs.Execute(taskKey)
                                taskKey = "DELETE FROM [MenuItems] WHERE [Code]= '" & Replace(ddfdupcode, "'", "''") & "'"
                                globalDbs.Execute(taskKey)
                            End If

                            ' Columns are numbered from 1. The seven fixed columns take 1 to 7, so
                            ' the first attribute read from the file gets column 8.
                            lngCodeCnt = 1
                            ' Writes the seven fixed columns, 1 to 7, for every code line,
                            ' duplicates included, whose old rows were just deleted.
                            For lngCntAttr = 0 To 6

                                rsAttributes.AddNew()
                                rsAttributes.Fields("code").Value = (strCodeID)
                                rsAttributes.Fields("Column").Value = lngCodeCnt
                                lngCodeCnt = lngCodeCnt + 1
                                rsAttributes.Fields("Attribute").Value = (strs0(lngCntAttr))
                                rsAttributes.Fields("DICTIONARY").Value = (strs1(lngCntAttr))
                                rsAttributes.Fields("SUFFIX").Value = " "
                                ' Index 3 is "Code". It is the only fixed column with Display = 1.
                                If lngCntAttr = 3 Then
                                    rsAttributes.Fields("Display").Value = 1
                                Else
                                    rsAttributes.Fields("Display").Value = 0
                                End If

                                rsAttributes.Fields("LENGTH").Value = 0
                                rsAttributes.Fields("DecimalPlaces").Value = 0
                                rsAttributes.Fields("MINIMUMVALUE").Value = 0.0
                                rsAttributes.Fields("MAXIMUMVALUE").Value = 0.0
                                rsAttributes.Fields("DEFAULTVALUE").Value = 0.0
                                rsAttributes.Fields("REQUIRED").Value = False
                                rsAttributes.Fields("FORMAT").Value = " "
                                rsAttributes.Fields("AUTOGEN").Value = False
                                rsAttributes.Fields("AUTOUPDATE").Value = False

                                ' Each fixed row is saved separately. A failure is skipped, and
                                ' the next column is still written.
                                rsAttributes.Update()
                            Next lngCntAttr
                        Case "TEXT"

                            atts = True
                            strAttributeID = strAttribute
                            ' TEXT attributes are always stored as Text50 by this reader. The
                            ' length from the file goes into LENGTH instead.
                            strDataType = "Text50"
                            ' "Material",TEXT,30 gives 30. If the third field is missing, the
                            ' statement fails and is skipped, so intLength keeps the value from
                            ' the previous attribute line.
                            intLength = Trim(strArray(2))
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0
                            ' A fourth field exists only when intTemp is above 2.
                            If intTemp > 2 Then
                                ' "required" is matched case-sensitively after spaces are removed
                                ' from the fourth field.
                                If StrComp(strArray(3).Replace(" ", ""), "required", CompareMethod.Binary) = 0 Then
                                    boolRequired = True

                                End If
                            Else
                                boolRequired = False
                            End If

                            ' This writes to whichever code row rsCodes is positioned on, which is
                            ' the one added for the last POINT/LINE/AREA line. A code line must
                            ' therefore come before its attribute lines.
                            rsCodes.Fields("SubCode").Value = 1
                            rsCodes.Update()

                            rsAttributes.AddNew()
                            rsAttributes.Fields("code").Value = (strCodeID)
                            ' Takes the next column number and advances it, so columns follow the
                            ' order of the attribute lines in the file.
                            rsAttributes.Fields("Column").Value = lngCodeCnt
                            lngCodeCnt = lngCodeCnt + 1
                            rsAttributes.Fields("Attribute").Value = (strAttributeID)
                            rsAttributes.Fields("DICTIONARY").Value = (strDataType)
                            If StrComp(strArcLine, "separator", CompareMethod.Binary) = 0 Then
                                rsAttributes.Fields("SUFFIX").Value = strSuffix
                            End If
                            rsAttributes.Fields("Display").Value = 0
                            rsAttributes.Fields("LENGTH").Value = intLength
                            rsAttributes.Fields("DecimalPlaces").Value = (intDecPlaces)
                            rsAttributes.Fields("MINIMUMVALUE").Value = (dblMin)
                            rsAttributes.Fields("MAXIMUMVALUE").Value = (dblMax)
                            rsAttributes.Fields("DEFAULTVALUE").Value = (dblDefVal)
                            rsAttributes.Fields("REQUIRED").Value = (boolRequired)
                            rsAttributes.Fields("FORMAT").Value = " "
                            rsAttributes.Fields("AUTOGEN").Value = False
                            rsAttributes.Fields("AUTOUPDATE").Value = False

                            rsAttributes.Update()

                        Case "MENU"

                            atts = True

                            strAttributeID = strAttribute
                            strDataType = "Menu"
                            intLength = 0
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0
                            ' For MENU the optional required flag is the third field, which exists
                            ' when intTemp is above 1.
                            If intTemp > 1 Then
                                If StrComp(strArray(2).Replace(" ", ""), "required", CompareMethod.Binary) = 0 Then
                                    boolRequired = True

                                End If
                            Else
                                boolRequired = False
                            End If

                            rsCodes.Fields("SubCode").Value = 1
                            rsCodes.Update()

                            rsAttributes.AddNew()
                            rsAttributes.Fields("code").Value = (strCodeID)
                            rsAttributes.Fields("Column").Value = lngCodeCnt
                            lngCodeCnt = lngCodeCnt + 1
                            rsAttributes.Fields("Attribute").Value = (strAttributeID)
                            rsAttributes.Fields("DICTIONARY").Value = (strDataType)
                            If StrComp(strArcLine, "separator", CompareMethod.Binary) = 0 Then
                                rsAttributes.Fields("SUFFIX").Value = strSuffix
                            End If
                            rsAttributes.Fields("Display").Value = 0
                            rsAttributes.Fields("LENGTH").Value = intLength
                            rsAttributes.Fields("DecimalPlaces").Value = (intDecPlaces)
                            rsAttributes.Fields("MINIMUMVALUE").Value = (dblMin)
                            rsAttributes.Fields("MAXIMUMVALUE").Value = (dblMax)
                            rsAttributes.Fields("DEFAULTVALUE").Value = (dblDefVal)
                            rsAttributes.Fields("REQUIRED").Value = (boolRequired)
                            rsAttributes.Fields("FORMAT").Value = " "
                            rsAttributes.Fields("AUTOGEN").Value = False
                            rsAttributes.Fields("AUTOUPDATE").Value = False

                            rsAttributes.Update()

                            'For Each menu item
                            strLine = LineInput(lngFileNum)
                            ' A menu list runs over the following lines that are nonblank and
                            ' contain no comma. "Steel" continues it; "Depth",NUMERIC,2,0,10,0 or
                            ' a blank line stops it.
                            Do While Not strLine = "" And Not strLine.Contains(",")
                                strTempValue = LTrim(strLine)
                                ' LTrim, then drop the first and last character (the quotes). For
                                ' example, "Steel" preceded by spaces becomes Steel.
                                strTempValue = Mid(strTempValue, 2, Len(strTempValue) - 2)
                                ' Inserted by SQL with single quotes doubled. No symid is given
                                ' here, whereas one-field and DEFAULT lines set symid 0.
                                globalDbs.Execute("INSERT INTO MenuItems ( Code, Attribute, [Value] ) VALUES('" & Replace(strCodeID, "'", "''") & "','" & Replace(strAttributeID, "'", "''") & "','" & Replace(strTempValue, "'", "''") & "')")
                                ' The end of the file ends the list as a blank line does.
                                strLine = If(EOF(lngFileNum), "", LineInput(lngFileNum))
                            Loop

                            ' The line that stopped the menu list is still in strLine. atts =
                            ' False makes the next pass handle it as a new record instead of
                            ' dropping it.
                            atts = False

                        ' NUMBER is accepted in the same way as NUMERIC.
                        Case "NUMERIC", "NUMBER"
                            atts = True

                            strAttributeID = strAttribute
                            strDataType = "Number"
                            intLength = 0
                            ' NUMERIC fields in order: decimals (3rd), minimum (4th), maximum
                            ' (5th), default (6th), and an optional "required" (7th).
                            intDecPlaces = Trim(strArray(2))
                            ' Assigned straight from the fields, with VB converting the text to
                            ' Double. A field that does not convert raises an error, the statement
                            ' is skipped, and the previous value stays.
                            ' "Depth",NUMERIC,2,0,10,0,required gives decimals 2, minimum 0,
                            ' maximum 10, default 0 and required.
                            dblMin = strArray(3)
                            dblMax = strArray(4)
                            ' A default that is not numeric is stored as 0.
                            If IsNumeric(Trim(strArray(5))) Then
                                dblDefVal = Trim(strArray(5))
                            Else
                                dblDefVal = "0"
                            End If
                            ' The seventh field exists when intTemp is above 5.
                            If intTemp > 5 Then
                                If StrComp(Trim(strArray(6)).Replace(" ", ""), "required", CompareMethod.Binary) = 0 Then
                                    boolRequired = True

                                End If
                            Else
                                boolRequired = False
                            End If

                            rsCodes.Fields("SubCode").Value = 1
                            rsCodes.Update()

                            rsAttributes.AddNew()
                            rsAttributes.Fields("code").Value = (strCodeID)
                            rsAttributes.Fields("Column").Value = lngCodeCnt
                            lngCodeCnt = lngCodeCnt + 1
                            rsAttributes.Fields("Attribute").Value = (strAttributeID)
                            rsAttributes.Fields("DICTIONARY").Value = (strDataType)
                            If StrComp(strArcLine, "separator", CompareMethod.Binary) = 0 Then
                                rsAttributes.Fields("SUFFIX").Value = strSuffix
                                rsAttributes.Fields("Display").Value = 0
                            End If
                            rsAttributes.Fields("LENGTH").Value = intLength
                            rsAttributes.Fields("DecimalPlaces").Value = (intDecPlaces)
                            rsAttributes.Fields("MINIMUMVALUE").Value = (dblMin)
                            rsAttributes.Fields("MAXIMUMVALUE").Value = (dblMax)
                            rsAttributes.Fields("DEFAULTVALUE").Value = (dblDefVal)
                            rsAttributes.Fields("REQUIRED").Value = (boolRequired)
                            rsAttributes.Fields("FORMAT").Value = " "
                            rsAttributes.Fields("AUTOGEN").Value = False
                            rsAttributes.Fields("AUTOUPDATE").Value = False

                            rsAttributes.Update()

                        Case "DATE"
                            atts = True

                            strAttributeID = strAttribute
                            strDataType = "Date"

                            ' DATE and TIME fields: "auto" in the 3rd field sets AutoGen, the 4th
                            ' field is the format, and "auto" in the 5th sets AutoUpdate. Both
                            ' "auto" matches are case-sensitive.
                            If StrComp(Trim(strArray(2)), "auto", CompareMethod.Binary) = 0 Then
                                strDateAutoGenerate = True
                            Else
                                strDateAutoGenerate = False
                            End If
                            ' The format is stored exactly as read, without trimming, while the
                            ' two auto fields are trimmed before comparison.
                            strDateFormat = strArray(3)
                            If StrComp(Trim(strArray(4)), "auto", CompareMethod.Binary) = 0 Then
                                strDateAutoUpdate = True
                            Else
                                strDateAutoUpdate = False
                            End If
                            intLength = 0
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0

                            rsCodes.Fields("SubCode").Value = 1
                            rsCodes.Update()

                            rsAttributes.AddNew()
                            rsAttributes.Fields("code").Value = (strCodeID)
                            rsAttributes.Fields("Column").Value = lngCodeCnt
                            lngCodeCnt = lngCodeCnt + 1
                            rsAttributes.Fields("Attribute").Value = (strAttributeID)
                            rsAttributes.Fields("DICTIONARY").Value = (strDataType)
                            If StrComp(strArcLine, "separator", CompareMethod.Binary) = 0 Then
                                rsAttributes.Fields("SUFFIX").Value = strSuffix
                                rsAttributes.Fields("Display").Value = 0
                            End If
                            rsAttributes.Fields("LENGTH").Value = intLength
                            rsAttributes.Fields("DecimalPlaces").Value = (intDecPlaces)
                            rsAttributes.Fields("MINIMUMVALUE").Value = (dblMin)
                            rsAttributes.Fields("MAXIMUMVALUE").Value = (dblMax)
                            rsAttributes.Fields("DEFAULTVALUE").Value = (dblDefVal)
                            ' boolRequired is not set in this branch, so it keeps the False given
                            ' before the Select.
                            rsAttributes.Fields("REQUIRED").Value = (boolRequired)
                            rsAttributes.Fields("FORMAT").Value = (strDateFormat)
                            rsAttributes.Fields("AUTOGEN").Value = (strDateAutoGenerate)
                            rsAttributes.Fields("AUTOUPDATE").Value = (strDateAutoUpdate)

                            rsAttributes.Update()

                        ' TIME reuses the date variables and differs from DATE only in its
                        ' dictionary.
                        Case "TIME"
                            atts = True

                            strAttributeID = strAttribute
                            strDataType = "Time"

                            If StrComp(Trim(strArray(2)), "auto", CompareMethod.Binary) = 0 Then
                                strDateAutoGenerate = True
                            Else
                                strDateAutoGenerate = False
                            End If
                            strDateFormat = strArray(3)
                            If StrComp(Trim(strArray(4)), "auto", CompareMethod.Binary) = 0 Then
                                strDateAutoUpdate = True
                            Else
                                strDateAutoUpdate = False
                            End If

                            intLength = 0
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0

                            rsCodes.Fields("SubCode").Value = 1
                            rsCodes.Update()

                            rsAttributes.AddNew()
                            rsAttributes.Fields("code").Value = (strCodeID)
                            rsAttributes.Fields("Column").Value = lngCodeCnt
                            lngCodeCnt = lngCodeCnt + 1
                            rsAttributes.Fields("Attribute").Value = (strAttributeID)
                            rsAttributes.Fields("DICTIONARY").Value = (strDataType)
                            If StrComp(strArcLine, "separator", CompareMethod.Binary) = 0 Then
                                rsAttributes.Fields("SUFFIX").Value = strSuffix
                                rsAttributes.Fields("Display").Value = 0
                            End If
                            rsAttributes.Fields("LENGTH").Value = intLength
                            rsAttributes.Fields("DecimalPlaces").Value = (intDecPlaces)
                            rsAttributes.Fields("MINIMUMVALUE").Value = (dblMin)
                            rsAttributes.Fields("MAXIMUMVALUE").Value = (dblMax)
                            rsAttributes.Fields("DEFAULTVALUE").Value = (dblDefVal)
                            rsAttributes.Fields("REQUIRED").Value = (boolRequired)
                            rsAttributes.Fields("FORMAT").Value = (strDateFormat)
                            rsAttributes.Fields("AUTOGEN").Value = (strDateAutoGenerate)
                            rsAttributes.Fields("AUTOUPDATE").Value = (strDateAutoUpdate)

                            rsAttributes.Update()

                        ' FILENAME stores no row. Only strAttributeID, strDataType and the
                        ' caller's file name change.
                        Case "FILENAME"
                            atts = True
                            strAttributeID = strAttribute
                            strDataType = "Filename"
                            ' strFilename is ByRef, so this assignment changes the caller's
                            ' variable. Reading continues from the file already open under
                            ' lngFileNum.
                            strFilename = strAttribute
                            intLength = 0
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0
                        ' SEPARATOR stores no row either. It only sets the current attribute name
                        ' and strDataType.
                        Case "SEPARATOR"
                            atts = True
                            strAttributeID = strAttribute
                            strDataType = strArcLine
                            intLength = 0
                            intDecPlaces = 0
                            dblMin = 0.0
                            dblMax = 0.0
                            dblDefVal = 0.0

                        ' A DEFAULT line is stored as a menu value, with symid 0, for the current
                        ' code and attribute.
                        Case "DEFAULT"
                            atts = True
                            rsMenu.AddNew()
                            rsMenu.Fields("code").Value = (strCodeID)
                            rsMenu.Fields("Attribute").Value = (strAttributeID)
                            rsMenu.Fields("value").Value = (strAttribute)
                            rsMenu.Fields("symid").Value = 0
                            rsMenu.Update()
                        ' Lines of any other kind, one-field values included, need nothing more
                        ' here.
                        Case Else
                    End Select
                End If
            Else
                ' A blank line sets atts to True so that the next pass reads a fresh line.
                atts = True


            End If
        Loop
        ' Runs after the loop ends, including after Cancel on the FCL prompt.
        rsAttributes.Close()
        rsCodes.Close()
        rsMenu.Close()
        FileClose(lngFileNum)
        ' Unlike writeTrimbleFile, this reader closes the shared connection when it is done.
        If globalDbs.State = ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If

        Cursor.Current = Cursors.Default
        ' The import message appears only when at least one code was saved. The duplicate warning
        ' appears whenever errpntcode is non-zero, so a file made up only of duplicates shows just
        ' the warning.
        If lngImportCnt > 0 Then
            MsgBox("" & lngImportCnt & " Codes imported with " & errpntcode & " Errors!", Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "Duplicates")
        End If
        If Not errpntcode = 0 Then
            MsgBox("" & errpntcode & " Duplicate codes found. Please check Error Log!", Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "Duplicates")
        End If
    End Sub
    ''' <summary>
    ''' Imports an XML feature library with XmlReader in two passes: the first counts Point and Line
    ''' feature definitions, and the second does the import. During the second pass the seven fixed
    ''' columns, the attributes read from child elements and the list values are collected in ltemp
    ''' and MItem. At each definition's end tag the Code row, a Layer row when needed, the Attribute
    ''' rows and the MenuItems rows are written. An exception during a feature's write adds to errx.
    ''' The recordsets and the connection are closed at the end.
    ''' </summary>
    Public Sub readFXLFile(ByRef strFilename As Object)
        ' Counts features whose write threw. The closing message reports these as duplicates.
        Dim errx As Integer = 0
        Dim strs1(6) As String
        Dim x1(6) As String
        Dim strName As String
        Dim strDataType As String
        ' ltemp starts with the seven fixed columns, but the first definition that has XML
        ' attributes clears it and adds its own set.
        Dim ltemp As New ObservableCollection(Of attribute)
        Dim MItem As New ObservableCollection(Of MenuItem)
        Dim tempstring As String
        Dim idx As Integer = 0
        While idx <= 6
            Dim attitem = New attribute
            Select Case idx
                Case 0
                    attitem.attributename = "Point_ID"
                    attitem.dictionary = "AutoNumber"
                Case 1
                    attitem.attributename = "IMPORTID"
                    attitem.dictionary = "LONG"
                Case 2
                    attitem.attributename = "Point_No"
                    attitem.dictionary = "Text50"
                Case 3
                    attitem.attributename = "Code"
                    attitem.dictionary = "Text50"
                Case 4
                    attitem.attributename = "Northing"
                    attitem.dictionary = "Number"
                Case 5
                    attitem.attributename = "Easting"
                    attitem.dictionary = "Number"
                Case 6
                    attitem.attributename = "Elevation"
                    attitem.dictionary = "Number"
            End Select
            attitem.column = idx + 1
            attitem.display = 1
            attitem.required = False
            ltemp.Add(attitem)
            idx = idx + 1
        End While
        strs1(0) = "Point_ID"
        strs1(1) = "IMPORTID"
        strs1(2) = "Point_No"
        strs1(3) = "Code"
        strs1(4) = "Northing"
        strs1(5) = "Easting"
        strs1(6) = "Elevation"

        x1(0) = "AutoNumber"
        x1(1) = "LONG"
        x1(2) = "Text50"
        x1(3) = "Text50"
        x1(4) = "Number"
        x1(5) = "Number"
        x1(6) = "Number"

        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        Dim strParentName As String = String.Empty
        Dim strElement As String = String.Empty
        Dim strCode As String = ""
        Dim strDescription As String = ""
        Dim strSubcode As String
        Dim strCodeType As String = ""
        Dim strLayer As String = ""
        Dim boolLayer As Boolean
        Dim strCategory As String = ""
        Dim strAttribute As String
        Dim strAttrib As String
        Dim strColor As String = ""
        Dim strLineStyle As String = ""
        Dim intAttributeCnt As Integer = 0
        Dim strLayerName As List(Of String) = New List(Of String)
        Dim intPreExistingLayers As Integer = 0
        ' Opened on whole tables only to append rows through AddNew. rslyr is created once and
        ' opened for each feature with a filtered query.
        Dim rs_codeimport As Recordset = New Recordset
        rs_codeimport.Open("SELECT * FROM [Code]", globalDbs, 1, 3)
        Dim rs_attributeimport As Recordset = New Recordset
        rs_attributeimport.Open("SELECT * FROM [Attribute]", globalDbs, 1, 3)
        Dim rs_menuimport As Recordset = New Recordset
        rs_menuimport.Open("SELECT * FROM [Menuitems]", globalDbs, 1, 3)
        Dim rslyr As Recordset = New Recordset

        Dim lyrTotal As Integer
        ' First pass: counts the definition elements into lyrTotal.
        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFilename)
            lyrTotal = 0
            While reader.Read
                If reader.NodeType = XmlNodeType.Element AndAlso (reader.Name = "PointFeatureDefinition" Or reader.Name = "LineFeatureDefinition") Then
                    lyrTotal = lyrTotal + 1
                End If
            End While
        End Using

        ' This second pass does the import. Each feature's attributes and menu items are collected
        ' in ltemp and MItem, then written at the feature's end tag.
        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFilename)
            While reader.Read
                ' Any exception while handling a node is swallowed, and reading continues with the
                ' next node.
                Try
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            ' strParentName keeps the name of the last element opened. Text nodes
                            ' are attributed to it, which is how Item text becomes menu values.
                            strParentName = reader.Name
                            ' Only Point and Line definitions start a feature. Other element names
                            ' go to the branches below.
                            If strParentName = "PointFeatureDefinition" Or strParentName = "LineFeatureDefinition" Then
                                ' A definition element with no XML attributes does not reset the
                                ' collected state.
                                If reader.HasAttributes Then
                                    ' Each feature starts from empty collections and empty
                                    ' strings.
                                    ltemp.Clear()
                                    MItem.Clear()
                                    strCode = ""
                                    strDescription = ""
                                    strCodeType = ""
                                    strCategory = ""
                                    strLayer = ""

                                    strColor = ""
                                    strLineStyle = ""
                                    ' Attribute names are matched case-insensitively through
                                    ' UCase. The code type follows the element name: Point gives
                                    ' POINT, Line gives LINE.
                                    While reader.MoveToNextAttribute()
                                        ' XML attribute names not listed here are ignored.
                                        Select Case UCase(reader.Name)
                                            Case "CODE"
                                                strCode = reader.Value

                                            Case "NAME"
                                                strDescription = reader.Value
                                            Case "CATEGORY"
                                                strCategory = reader.Value
                                            Case "LAYER"
                                                strLayer = reader.Value
                                            Case "COLOR"
                                                strColor = reader.Value
                                            Case "FIELDLINESTYLE"
                                                strLineStyle = reader.Value
                                        End Select
                                        ' Evaluated once per XML attribute, but the result depends
                                        ' only on the element name, so the code type is settled
                                        ' after the loop.
                                        If strParentName = "PointFeatureDefinition" Then
                                            strCodeType = "POINT"
                                        ElseIf strParentName = "LineFeatureDefinition" Then
                                            strCodeType = "LINE"
                                        End If
                                    End While
                                    ' The seven fixed columns are rebuilt for every feature as
                                    ' columns 1 to 7, with only "Code" displayed. Later attributes
                                    ' use ltemp.Count + 1, so the first one is column 8.
                                    idx = 0
                                    While idx <= 6
                                        Dim attitem = New attribute

                                        Select Case idx
                                            Case 0
                                                attitem.attributename = "Point_ID"
                                                attitem.dictionary = "AutoNumber"
                                                attitem.display = 0
                                            Case 1
                                                attitem.attributename = "IMPORTID"
                                                attitem.dictionary = "LONG"
                                                attitem.display = 0
                                            Case 2
                                                attitem.attributename = "Point_No"
                                                attitem.dictionary = "Text50"
                                                attitem.display = 0
                                            Case 3
                                                attitem.attributename = "Code"
                                                attitem.dictionary = "Text50"
                                                attitem.display = 1
                                            Case 4
                                                attitem.attributename = "Northing"
                                                attitem.dictionary = "Number"
                                                attitem.display = 0
                                            Case 5
                                                attitem.attributename = "Easting"
                                                attitem.dictionary = "Number"
                                                attitem.display = 0
                                            Case 6
                                                attitem.attributename = "Elevation"
                                                attitem.dictionary = "Number"
                                                attitem.display = 0
                                        End Select
                                        attitem.column = idx + 1


                                        attitem.required = False


                                        ltemp.Add(attitem)
                                        idx = idx + 1
                                    End While



                                Else
                                    ' A definition with no XML attributes is skipped without
                                    ' touching ltemp or the other collected values.
                                    Continue While
                                End If
                            ElseIf strParentName = "ListAttribute" Then
                                ' isBlank is set when the name is empty, and it keeps the
                                ' attribute out of ltemp.
                                Dim isBlank As Boolean = False
                                Dim attitem = New attribute
                                ' A ListAttribute with no XML attributes adds nothing and leaves
                                ' strAttrib as it was.
                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"
                                                ' A ListAttribute with an empty name is not added,
                                                ' but it still becomes strAttrib for any Item values
                                                ' that follow.
                                                If reader.Value = "" Then
                                                    isBlank = True
                                                End If
                                                ReDim Preserve strs1(strs1.Length)  'make room for next..
                                                strs1(strs1.Length - 1) = reader.Value
                                                attitem.attributename = reader.Value
                                                strAttrib = reader.Value
                                            Case "ENTRYMETHOD"
                                                ' An ENTRYMETHOD of Required, in any case, marks the
                                                ' attribute required. Any other method clears the
                                                ' flag.
                                                If UCase(reader.Value) = "REQUIRED" Then
                                                    attitem.required = True
                                                    boolLayer = True
                                                Else
                                                    attitem.required = False
                                                    boolLayer = False
                                                End If
                                        End Select
                                    End While
                                    If Not isBlank Then
                                        ' After the seven fixed columns the first collected
                                        ' attribute gets 8. Each later one takes the next number,
                                        ' because the count grows with every Add.
                                        attitem.column = ltemp.Count + 1
                                        ' Stays Text50 until an Item's text arrives, which turns
                                        ' the last collected attribute into Menu.
                                        attitem.dictionary = "Text50"
                                        ReDim Preserve x1(x1.Length)
                                        x1(x1.Length - 1) = "Text50"
                                        ltemp.Add(attitem)
                                    End If
                                End If
                            ElseIf strParentName = "ListItems" Then
                                strElement = "Attribute"

                            ElseIf strParentName = "StringAttribute" Then
                                Dim attitem = New attribute
                                attitem.code = strCode
                                ' Text255 is the default when MAXIMUMLENGTH is absent. Over 50
                                ' gives Text255, otherwise Text50; e.g. 80 gives Text255 and 30
                                ' gives Text50.
                                attitem.dictionary = "Text255"
                                attitem.column = ltemp.Count + 1
                                attitem.display = 1

                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"
                                                ReDim Preserve strs1(strs1.Length)
                                                strs1(strs1.Length - 1) = reader.Value

                                                attitem.attributename = reader.Value
                                            Case "ENTRYMETHOD"
                                                If UCase(reader.Value) = "REQUIRED" Then
                                                    attitem.required = True
                                                    boolLayer = True
                                                Else
                                                    attitem.required = False
                                                    boolLayer = False
                                                End If
                                            Case "MAXIMUMLENGTH"
                                                ' A non-numeric length throws here. The outer Catch
                                                ' then skips the rest of this element, so the
                                                ' attribute is not added.
                                                If Convert.ToInt32(reader.Value) > 50 Then
                                                    attitem.dictionary = "Text255"
                                                    strDataType = "Text255"
                                                Else
                                                    attitem.dictionary = "Text50"
                                                    strDataType = "Text50"
                                                End If

                                        End Select

                                    End While
                                End If
                                ' Added after every XML attribute has been read, so the order of
                                ' attributes within the element does not matter.
                                ltemp.Add(attitem)
                            ElseIf strParentName = "IntegerAttribute" Then
                                Dim attitem = New attribute
                                attitem.code = strCode
                                attitem.dictionary = "Number"
                                attitem.column = ltemp.Count + 1

                                attitem.display = 1


                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"
                                                ReDim Preserve strs1(strs1.Length)
                                                strs1(strs1.Length - 1) = reader.Value

                                                attitem.attributename = reader.Value
                                            Case "ENTRYMETHOD"
                                                If UCase(reader.Value) = "REQUIRED" Then
                                                    attitem.required = True
                                                    boolLayer = True
                                                Else
                                                    attitem.required = False
                                                    boolLayer = False

                                                End If
                                            Case "DEFAULTVALUE"
                                                ' Kept as the raw text.
                                                attitem.defaultvalue = reader.Value

                                            Case "MINIMUMVALUE"
                                                ' A minimum below -1.79E+308 is stored as
                                                ' -1.79E+308, keeping the stored Double finite.
                                                If reader.Value < -1.79E+308 Then
                                                    attitem.minimumvalue = -1.79E+308
                                                Else
                                                    attitem.minimumvalue = reader.Value
                                                End If
                                            Case "MAXIMUMVALUE"
                                                ' A maximum above 1.79E+308 is stored as 1.79E+308.
                                                If reader.Value > 1.79E+308 Then
                                                    attitem.maximumvalue = 1.79E+308
                                                Else
                                                    attitem.maximumvalue = reader.Value
                                                End If

                                        End Select

                                    End While
                                End If
                                ltemp.Add(attitem)
                            ElseIf strParentName = "DoubleAttribute" Then
                                Dim attitem = New attribute
                                attitem.code = strCode
                                attitem.dictionary = "Number"
                                attitem.column = ltemp.Count + 1
                                attitem.display = 1


                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"
                                                ReDim Preserve strs1(strs1.Length)
                                                strs1(strs1.Length - 1) = reader.Value
                                                attitem.attributename = reader.Value
                                            Case "ENTRYMETHOD"
                                                If UCase(reader.Value) = "REQUIRED" Then
                                                    attitem.required = True
                                                    boolLayer = True
                                                Else
                                                    attitem.required = False
                                                    boolLayer = False
                                                End If
                                            Case "DEFAULTVALUE"
                                                attitem.defaultvalue = reader.Value
                                            Case "MINIMUMVALUE"
                                                If reader.Value < -1.79E+308 Then
                                                    attitem.minimumvalue = -1.79E+308
                                                Else
                                                    attitem.minimumvalue = reader.Value
                                                End If
                                            Case "MAXIMUMVALUE"
                                                If reader.Value > 1.79E+308 Then
                                                    attitem.maximumvalue = 1.79E+308
                                                Else
                                                    attitem.maximumvalue = reader.Value
                                                End If

                                        End Select

                                    End While
                                End If
                                ltemp.Add(attitem)
                            ElseIf strParentName = "DateAttribute" Then
                                Dim attitem = New attribute
                                attitem.code = strCode
                                attitem.dictionary = "Date"
                                attitem.column = ltemp.Count + 1
                                attitem.display = 1
                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"

                                                ReDim Preserve strs1(strs1.Length)
                                                strs1(strs1.Length - 1) = reader.Value
                                                attitem.attributename = reader.Value
                                            Case "ENTRYMETHOD"
                                                ' Only "AUTOGENERATE" sets AutoGen. A date's entry
                                                ' method never sets Required.
                                                If UCase(reader.Value) = "AUTOGENERATE" Then
                                                    attitem.AutoGen = True
                                                Else
                                                    attitem.AutoGen = False
                                                End If

                                            Case "ANNOTATIONFORMAT"
                                                attitem.Format = reader.Value

                                            Case "DEFAULTVALUE"
                                                attitem.defaultvalue = reader.Value

                                        End Select

                                    End While
                                End If
                                ltemp.Add(attitem)
                            ElseIf strParentName = "TimeAttribute" Then
                                Dim attitem = New attribute
                                attitem.code = strCode
                                ' Time attributes are stored with the "Text" dictionary.
                                attitem.dictionary = "Text"
                                attitem.column = ltemp.Count + 1
                                attitem.display = 1

                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Select Case UCase(reader.Name)
                                            Case "NAME"

                                                ReDim Preserve strs1(strs1.Length)
                                                strs1(strs1.Length - 1) = reader.Value

                                                attitem.attributename = reader.Value
                                            Case "ENTRYMETHOD"
                                                If UCase(reader.Value) = "REQUIRED" Then
                                                    attitem.required = True
                                                    boolLayer = True
                                                Else
                                                    attitem.required = False
                                                    boolLayer = False
                                                End If
                                            Case "DEFAULTVALUE"
                                                attitem.defaultvalue = reader.Value
                                        End Select
                                    End While
                                End If

                                ltemp.Add(attitem)
                            ElseIf strParentName = "Item" Then

                            End If
                        Case System.Xml.XmlNodeType.Text
                            ' Text directly under FeatureDefinitions is ignored.
                            If Not strParentName = "FeatureDefinitions" Then
                                ' An Item's text turns the last collected attribute into a Menu
                                ' column. The value is filed under strAttrib, the last list name
                                ' read.
                                If strParentName = "Item" Then
                                    ' The last item in ltemp is the attribute added most recently,
                                    ' normally the ListAttribute that owns these items. With ltemp
                                    ' empty, as after a feature's end tag, the index is -1, and
                                    ' the exception is swallowed by the outer Catch.
                                    Dim attitem = ltemp.Item(ltemp.Count - 1)
                                    ' attribute is a class, so this change is made to the object
                                    ' held in ltemp.
                                    attitem.dictionary = "Menu"
                                    Dim newMenuItem = New MenuItem
                                    newMenuItem.code = strCode
                                    newMenuItem.Attribute = strAttrib
                                    newMenuItem.Name = reader.Value
                                    MItem.Add(newMenuItem)

                                End If
                            End If

                        Case System.Xml.XmlNodeType.EndElement
                            ' At the end of a feature, the code, its layer, its attributes and its
                            ' menu items are written in that order.
                            If reader.Name = "PointFeatureDefinition" Or reader.Name = "LineFeatureDefinition" Then
                                Try

                                    ' Lets the window process messages between features while a
                                    ' large file imports.
                                    Application.DoEvents()
                                    ' Starts the Code row. If anything after this throws, the
                                    ' Catch cancels the pending row.
                                    rs_codeimport.AddNew()

                                    rs_codeimport.Fields("Code").Value = (strCode)
                                    rs_codeimport.Fields("Description").Value = (strDescription)
                                    ' ltemp holds the seven fixed columns whenever the opening tag
                                    ' had attributes, so SubCode is 1 for those features.
                                    If ltemp.Count > 0 Then
                                        rs_codeimport.Fields("SubCode").Value = (1)
                                    Else
                                        rs_codeimport.Fields("SubCode").Value = (0)
                                    End If
                                    ' With no layer given, the Layer field is left unassigned.
                                    If strLayer = "" Then
                                    Else
                                        rs_codeimport.Fields("Layer").Value = (strLayer)

                                    End If
                                    rs_codeimport.Fields("Category").Value = (strCategory)
                                    rs_codeimport.Fields("EntityType").Value = (strCodeType)
                                    rs_codeimport.Fields("ScanToTbl").Value = 1
                                    ' A failing Update throws to the Catch, so this feature's
                                    ' layer, attributes and menu items are not written.
                                    rs_codeimport.Update()
                                    ' Counts codes written, despite the name.
                                    intAttributeCnt = intAttributeCnt + 1
                                    ' A Layer row is added only when both layer and color are
                                    ' given and no layer of that name exists. The line type
                                    ' defaults to "Solid".
                                    If strLayer = "" Or strColor = "" Then
                                    Else
                                        ' Looks up the layer by name, with single quotes doubled.
                                        rslyr.Open("SELECT * FROM [Layer] Where [LayerName] = '" & Replace(strLayer, "'", "''") & "'", globalDbs, 1, 3)
                                        ' If two features name the same layer, the first adds the
                                        ' row and the second finds it and adds nothing.
                                        If rslyr.RecordCount = 0 Then
                                            rslyr.AddNew()
                                            rslyr.Fields("LayerName").Value = strLayer
                                            rslyr.Fields("LayerDesc").Value = strLayer
                                            rslyr.Fields("LayerType").Value = 3
                                            rslyr.Fields("LayerColor").Value = strColor
                                            If Not strLineStyle = "" Then
                                                rslyr.Fields("LayerLType").Value = strLineStyle
                                            Else
                                                rslyr.Fields("LayerLType").Value = "Solid"

                                            End If
                                            rslyr.Update()
                                        End If

                                        ' rslyr is reused for every feature, so it must be closed
                                        ' before the next Open.
                                        rslyr.Close()
                                    End If
                                    'Add Attributes now

                                    For idx = 0 To ltemp.Count - 1
                                        ' Each attribute has its own Try. A failed one is shown to
                                        ' the user and the remaining ones are still written.
                                        Try
                                            Dim attitem As attribute = ltemp.Item(idx)
                                            rs_attributeimport.AddNew()
                                            rs_attributeimport.Fields("Code").Value = (strCode)
                                            ' Columns come from the numbers assigned during
                                            ' collection: 1 to 7 for the fixed set and 8 and up
                                            ' for the rest.
                                            rs_attributeimport.Fields("Column").Value = attitem.column
                                            rs_attributeimport.Fields("Attribute").Value = attitem.attributename
                                            rs_attributeimport.Fields("Dictionary").Value = attitem.dictionary
                                            ' Attributes that set no minimum or maximum are
                                            ' written with the Double default of 0 for both.
                                            rs_attributeimport.Fields("MinimumValue").Value = attitem.minimumvalue
                                            rs_attributeimport.Fields("MaximumValue").Value = attitem.maximumvalue
                                            rs_attributeimport.Fields("DefaultValue").Value = attitem.defaultvalue
                                            ' Display is written as 0 for every column here.
                                            ' attitem.display is not stored.
                                            rs_attributeimport.Fields("Display").Value = 0
                                            rs_attributeimport.Fields("Required").Value = attitem.required
                                            ' Format is set only when the attribute has one.
                                            ' AutoUpdate is not written for XML imports.
                                            If IsNothing(attitem.Format) Then

                                            Else
                                                rs_attributeimport.Fields("Format").Value = attitem.Format
                                            End If
                                            rs_attributeimport.Fields("AutoGen").Value = attitem.AutoGen


                                            rs_attributeimport.Update()
                                        Catch ex As Exception
                                            MsgBox(ex.Message)
                                        End Try
                                    Next
                                    'menu 
                                    For idx = 0 To MItem.Count - 1
                                        ' A failure here is not caught per item. It reaches the
                                        ' feature's Catch and adds to errx, although the code and
                                        ' its attributes are already saved.
                                        Dim MenuItem_i As MenuItem = MItem.Item(idx)

                                        rs_menuimport.AddNew()
                                        rs_menuimport.Fields("Code").Value = MenuItem_i.code
                                        rs_menuimport.Fields("Attribute").Value = MenuItem_i.Attribute
                                        rs_menuimport.Fields("value").Value = MenuItem_i.Name
                                        ' No symid is written for XML menu values.
                                        rs_menuimport.Update()
                                    Next
                                    ' The collected state is cleared in both the success and the
                                    ' failure path, so one code's values cannot leak into the
                                    ' next.
                                    ltemp.Clear()
                                    MItem.Clear()
                                    strCode = ""
                                    strDescription = ""
                                    strCodeType = ""
                                    strCategory = ""
                                    strLayer = ""
                                    strColor = ""
                                    strLineStyle = ""
                                Catch ex As Exception
                                    ' Any exception while writing the code counts as one error.
                                    ' The report below calls these duplicates.
                                    errx = errx + 1
                                    ' Cancels a pending Code row so that the next feature's AddNew
                                    ' starts clean.
                                    If rs_codeimport.EditMode <> EditModeEnum.adEditNone Then rs_codeimport.CancelUpdate()
                                    ltemp.Clear()
                                    MItem.Clear()
                                    strCode = ""
                                    strDescription = ""
                                    strCodeType = ""
                                    strCategory = ""
                                    strLayer = ""
                                    strColor = ""
                                    strLineStyle = ""

                                End Try

                            End If
                    End Select

                Catch ex As Exception

                End Try
            End While
        End Using
        ' Each Close has its own Try, so one failure, such as rslyr already being closed, does not
        ' stop the rest.
        Try
            rs_codeimport.Close()
        Catch ex As Exception

        End Try

        Try
            rs_attributeimport.Close()
        Catch ex As Exception

        End Try

        Try
            rs_menuimport.Close()
        Catch ex As Exception

        End Try
        Try
            rslyr.Close()
        Catch ex As Exception

        End Try

        ' Closes the shared connection, as readTrimbleFile does.
        If globalDbs.State = ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
        Cursor.Current = Cursors.WaitCursor
        ' intAttributeCnt counts saved codes, so this message needs at least one saved code. The
        ' second message appears when any feature failed.
        If intAttributeCnt > 0 Then
            MsgBox("Codes imported with " & errx & " Errors.")
        End If
        If errx > 0 Then
            MsgBox("" & errx & " Duplicate codes found. Please check Error Log!")
        End If
    End Sub
    ''' <summary>
    ''' One Attribute-table row collected from the XML before it is written. defaultvalue is a
    ''' string because it is taken straight from the XML text.
    ''' </summary>
    Class attribute
        ''' <summary>
        ''' Set for string, number, date and time attributes, but the writer uses strCode instead.
        ''' </summary>
        Public Property code As String
        Public Property attributename As String
        ''' <summary>
        ''' 1 to 7 for the fixed columns. For the others it is ltemp.Count + 1 at the moment of
        ''' adding.
        ''' </summary>
        Public Property column As Integer
        Public Property dictionary As String
        ''' <summary>
        ''' Collected but not written. Every Attribute row gets Display 0.
        ''' </summary>
        Public Property display As Integer
        Public Property required As Boolean
        ''' <summary>
        ''' Doubles default to 0, and 0 is what gets stored when the XML gives no limit.
        ''' </summary>
        Public Property minimumvalue As Double
        Public Property maximumvalue As Double
        Public Property defaultvalue As String
        Public Property AutoGen As Boolean
        ''' <summary>
        ''' Nothing unless ANNOTATIONFORMAT was read. The writer skips Format while it is Nothing.
        ''' </summary>
        Public Property Format As String
    End Class
    ''' <summary>
    ''' One pick-list value. Name is written to the value column under Code and Attribute.
    ''' </summary>
    Class MenuItem
        ''' <summary>
        ''' Copied from strCode when the Item text is read.
        ''' </summary>
        Public Property code As String
        ''' <summary>
        ''' Taken from strAttrib, the last ListAttribute name read.
        ''' </summary>
        Public Property Attribute As String
        Public Property Name As String
    End Class

End Class
