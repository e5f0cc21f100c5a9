' Writes user-band symbol rows into the UBANDSYMS table of the drawing database through ADODB
' recordsets. WriteUBANDSYM2 writes a linked pair for a material span: a start row at DSta and an
' end row at EDSta whose refubandsym holds the start row's key. Its symbol lengths come from a
' minimum material length, read from MatBySheet or else from the material's linear symbol.
' WriteUBANDSYM writes one row after rebuilding Desc from the text style found in TSYMTable,
' mixing station and milepost or kilometer values formatted with a precision read from user
' settings. Both force SF to 1 when the shared bViewportScale flag is off.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Interop.Common
Imports ADODB
Imports DevExpress.Utils

Partial Public Class glbUtils

    ''' <summary>
    ''' Returns 1 only when an exception reaches the outer Catch; a completed run leaves the default
    ''' 0. MatMinLen and SF are ByRef, so the caller's variables can be overwritten.
    ''' </summary>
    Public Function WriteUBANDSYM2(ByRef Aid As Integer, ByRef SheetIndx As Integer, ByRef Sta As Double, ByRef Desc As String, ByRef SF As Double, ByRef Name As String, ByRef StyLayer As String, ByRef styname As String, ByRef stycolor As Integer, ByRef StyWidth As Double, ByRef StyAng As Double, ByRef styfont As String, ByRef StyJust As String, ByRef StyHeight As Double, ByRef Symlayer As String, ByRef SymName As String, ByRef SymLen As Double, ByRef YDist As Double, ByRef TSymID As Integer, ByRef StyOffset As Double, ByRef StyChars As Integer, ByRef CatType As Integer, ByRef RefUBSym As Integer, ByRef matid As Integer, ByRef Xoff As Double, ByRef DSta As Double, ByRef ESta As Double, ByRef EDSta As Double, Optional ByRef MatMinLen As Double = -1) As Integer

        Dim iRstn2 As ADODB.Recordset = New Recordset()
        Dim iRef As Integer
        Dim UBandSymsRst As ADODB.Recordset = New Recordset()
        Dim UBandSymsRst2 As ADODB.Recordset = New Recordset()
        Dim symid As Integer
        Dim slen As Double
        Dim bNoSheet As Boolean = False


        Try

            ' The shared globalDbs connection is opened only when it is closed, and this method
            ' leaves it open for later callers.
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)


            ' Exactly one MatBySheet row is expected for this span. With no match, reading SymID
            ' at EOF raises an error and the minimum length is taken from the material instead.
            Try
            ' The span is matched on alignment, sheet and exact begin and end stations. The keyset
            ' and optimistic cursor make the fields writable.
            UBandSymsRst2.Open("select * from [MatBySheet] where [AID] = " & Aid & " and [SID] = " & SheetIndx & " and [begsta] =" & DSta & " and EndSta= " & ESta, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' Pumps the Windows message queue before the row is read.
            System.Windows.Forms.Application.DoEvents()


            symid = UBandSymsRst2.Fields("SymID").Value
            slen = GetLSymLength(symid)
            UBandSymsRst2.Fields("SymID").Value = symid

            ' Only a non-zero symbol length replaces MatMinLen. With a zero length, the caller's
            ' value stays, which is -1 when the argument is omitted.
            If slen <> 0 Then
                symid = UBandSymsRst2.Fields("SymID").Value
                slen = GetLSymLength(symid)
                UBandSymsRst2.Fields("SymID").Value = symid
                MatMinLen = slen
            End If

            If UBandSymsRst2.EditMode <> EditModeEnum.adEditNone Then UBandSymsRst2.CancelUpdate()
            UBandSymsRst2.Close()
            Catch ex2 As Exception
                ' Any failure in the block above sets bNoSheet, including a missing span row,
                ' which makes the SymID read at EOF throw. That flag sends control to the
                ' material-based fallback below.
                bNoSheet = True
            End Try

            ' SF is ByRef, so forcing it to 1 here also changes the caller's variable.
            If bViewportScale = False Then
                SF = 1
            End If

            ' Takes MinLength from the first LSYMTable row linked to the material through MatDesc,
            ' limited to Class 0. If no row matches, reading Fields(0) at EOF throws, and the
            ' outer Catch returns 1.
            If Err().Number > 0 Or bNoSheet Then
                Err().Clear()

                iRstn2.Open("SELECT LSYMTable.MinLength, Material.MID FROM (MatDesc INNER JOIN Material ON MatDesc.MatKey = Material.MatKey) INNER JOIN LSYMTable ON MatDesc.SYMID = LSYMTable.LSYMID WHERE (((Material.MID)= " & matid & ")  and (Class = 0))", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                MatMinLen = iRstn2.Fields(0).Value
                iRstn2.Close()
            End If

            'now write material first
            UBandSymsRst.Open("select top 1 * from [UBANDSYMS]", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' Both rows are appended to the recordset opened on "top 1", so the whole table is not
            ' loaded just to add records.
            With UBandSymsRst
                .AddNew()
                .Fields("aid").Value = Aid
                .Fields("SID").Value = SheetIndx
                .Fields("station").Value = DSta
                .Fields("displaystation").Value = DSta
                If Desc <> "" Then .Fields("description").Value = Desc
                .Fields("SF").Value = SF
                .Fields("name").Value = Name
                .Fields("stylayer").Value = StyLayer
                .Fields("styname").Value = styname
                .Fields("Stycolor").Value = stycolor
                .Fields("Stywidth").Value = StyWidth
                .Fields("Styang").Value = StyAng
                .Fields("Styfont").Value = styfont
                .Fields("Styjust").Value = StyJust
                .Fields("StyHeight").Value = StyHeight
                If Symlayer <> "" Then .Fields("Symlayer").Value = Symlayer
                .Fields("Symname").Value = SymName

                ' A MatMinLen of zero or less, including the -1 default, is stored as 0.25.
                If MatMinLen > 0 Then
                    .Fields("matminlen").Value = MatMinLen
                Else
                    .Fields("matminlen").Value = 0.25
                End If


                ' The start row's length is an estimated text width, StyHeight*SF*Len(Desc)*0.85,
                ' raised to MatMinLen when that is larger. For example, height 0.1, SF 20 and a
                ' 10-character Desc give 17; a MatMinLen of 25 gives 25 instead. An empty Desc or
                ' the Event_Feature_Band layer uses a four-character width, 0.1*20*4 = 8, with the
                ' same floor.
                If Desc <> "" And StyLayer <> "Event_Feature_Band" Then
                    If MatMinLen < StyHeight * SF * Len(Desc) * 0.85 Then
                        .Fields("symlen").Value = StyHeight * SF * Len(Desc) * 0.85
                    Else
                        .Fields("symlen").Value = MatMinLen
                    End If

                Else
                    If MatMinLen < StyHeight * SF * 4 Then
                        .Fields("symlen").Value = StyHeight * SF * 4
                    Else
                        .Fields("symlen").Value = MatMinLen
                    End If
                End If

                .Fields("ydist").Value = YDist
                .Fields("tsymid").Value = TSymID
                .Fields("ytoff").Value = StyOffset
                .Fields("maxchars").Value = StyChars
                .Fields("cattype").Value = CatType
                .Fields("refubandsym").Value = 0
                .Fields("mid").Value = matid
                .Fields("xdist").Value = Xoff
                .Update()

                ' After Update, the last record is read as the row just added, and its UBandSyms
                ' key links the end row back to it.
                .MoveLast()
                iRef = .Fields("UBandSyms").Value


                ' The end row repeats the style fields but sits at EDSta.
                .AddNew()

                .Fields("aid").Value = Aid
                .Fields("SID").Value = SheetIndx
                .Fields("station").Value = EDSta
                .Fields("displaystation").Value = EDSta
                If Desc <> "" Then .Fields("description").Value = Desc
                .Fields("SF").Value = SF
                .Fields("name").Value = Name
                .Fields("stylayer").Value = StyLayer
                .Fields("styname").Value = styname
                .Fields("Stycolor").Value = stycolor
                .Fields("Stywidth").Value = StyWidth
                .Fields("Styang").Value = StyAng
                .Fields("Styfont").Value = styfont
                .Fields("Styjust").Value = StyJust
                .Fields("StyHeight").Value = StyHeight
                If Symlayer <> "" Then .Fields("Symlayer").Value = Symlayer
                .Fields("Symname").Value = SymName

                ' The end row's length has neither the 0.85 factor nor the MatMinLen floor. It
                ' uses the full Desc length only on the TXT_USER BANDS layer, and four characters
                ' otherwise.
                If Desc <> "" And StyLayer = "TXT_USER BANDS" Then
                    .Fields("symlen").Value = StyHeight * SF * Len(Desc)
                Else
                    .Fields("symlen").Value = StyHeight * SF * 4
                End If

                .Fields("ydist").Value = YDist
                .Fields("tsymid").Value = TSymID
                .Fields("ytoff").Value = StyOffset
                .Fields("maxchars").Value = StyChars
                .Fields("cattype").Value = CatType
                .Fields("refubandsym").Value = iRef
                ' The threshold here is -1, not 0, so a MatMinLen of exactly 0 is stored as 0 on
                ' the end row but as 0.25 on the start row.
                If MatMinLen > -1 Then
                    .Fields("matminlen").Value = MatMinLen
                Else
                    .Fields("matminlen").Value = 0.25
                End If

                .Fields("mid").Value = matid
                .Fields("xdist").Value = Xoff
                .Update()
            End With
            UBandSymsRst.Close()
            UBandSymsRst = Nothing

        Catch ex As Exception
            ' This Catch does not close the recordsets, so they may remain open after a failure.
            WriteUBANDSYM2 = 1
        End Try

    End Function
    ''' <summary>
    ''' Returns 1 when the row is written and 0 on any exception. Desc is ByRef and is replaced by
    ''' the composed label text.
    ''' </summary>
    Public Function WriteUBANDSYM(ByRef Aid As Integer, ByRef SheetIndx As Integer, ByRef Sta As Double, ByRef Desc As String, ByRef SF As Double, ByRef Name As String, ByRef StyLayer As String, ByRef styname As String, ByRef stycolor As Integer, ByRef StyWidth As Double, ByRef StyAng As Double, ByRef styfont As String, ByRef StyJust As String, ByRef StyHeight As Double, ByRef Symlayer As String, ByRef SymName As String, ByRef SymLen As Double, ByRef YDist As Double, ByRef TSymID As Integer, ByRef StyOffset As Double, ByRef StyChars As Integer, ByRef CatType As Integer, ByRef RefUBSym As Integer, ByRef matid As Integer, ByRef Xoff As Double, ByRef DSta As Double) As Integer

        Dim iRstn As ADODB.Recordset = New Recordset()
        Dim iConn As ADODB.Connection = New Connection()
        Dim iCmd As ADODB.Command = New ADODB.Command()
        Dim iKeyPrec As String
        Dim iStaPrec As String
        Dim iPrefix As String
        Dim iSuffix As String
        Dim i As Short
        Dim iLength As Short
        Dim ikey As String
        Dim UnitType As String


        Try

            ' Unlike WriteUBANDSYM2, this method opens a private connection on DwgDB and closes it
            ' before returning.
            If iConn.State = ObjectStateEnum.adStateClosed Then iConn.Open(DwgDB)


            'First Process the station precision and keyplate codes

            If US.GetSettings("AlignmentDB", "UserBands", "Usestationprec", False, "<DEFAULT>", "<NA>") = True Then
                ' The UserBands precision applies only when Usestationprec is set; otherwise the
                ' SheetExtract precision is used, defaulting to "1".
                iStaPrec = US.GetSettings("AlignmentDB", "UserBands", "Staprec", "0", "<DEFAULT>", "<NA>")
            Else
                iStaPrec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "1", "<DEFAULT>", "<NA>")
            End If
            iPrefix = US.GetSettings("AlignmentDB", "UserBands", "UseMPPrefix", "", "<DEFAULT>", "<NA>")
            iSuffix = US.GetSettings("AlignmentDB", "UserBands", "UseMPsuffix", "", "<DEFAULT>", "<NA>")

            If bViewportScale = False Then
                SF = 1
            End If
            ' ENGLISH_FEET and SI_Meters use a station mask with a plus sign; other units use a
            ' plain number mask. The decimal point is added only when the precision is non-zero.
            If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                If (CDbl(iStaPrec) = 0) Then
                    iKeyPrec = "##0+00"
                Else
                    iKeyPrec = "##0+00."
                End If
            Else
                If (CDbl(iStaPrec) = 0) Then
                    iKeyPrec = "0"
                Else
                    iKeyPrec = "0."
                End If
            End If
            ' One zero is appended per decimal place. For feet with precision 2 the mask becomes
            ' "##0+00.00", so Format(1234.5, mask) gives "12+34.50".
            iLength = CShort(iStaPrec)
            For i = 1 To iLength
                iKeyPrec = iKeyPrec & "0"
            Next i

            iCmd.ActiveConnection = iConn
            ' The style is looked up by styname through a command parameter. If no row matches,
            ' reading STYLE at EOF throws and the method returns 0.
            iCmd.CommandText = "select Style from TSYMTable Where Name = ?"
            iCmd.Parameters.Append(iCmd.CreateParameter("Name", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, styname))
            iRstn.Open(iCmd, Type.Missing, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' Upper-casing the style lets the comparisons below ignore case, but spacing must
            ' still match exactly, such as the three spaces in "STATION   DESC".
            ikey = UCase(iRstn.Fields("STYLE").Value)
            iRstn.Close()
            ' The unit keyword picks which style names match below. Values are divided by 1000 for
            ' feet or meter projects and by 5280 otherwise. For example, 10560 in other units with
            ' precision 1 gives "2.0".
            If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                UnitType = "KILOMETER"
            Else
                UnitType = "MILEPOST"
            End If


            If ikey = "STATION" Then
                ' The STATION style stores the raw station converted to text, without the
                ' precision mask.
                Desc = DSta           'station
            ElseIf ikey = "STATION   DESC" Then
                Desc = Format(DSta, iKeyPrec) & " " & Desc    'station desc
            ElseIf ikey = "STATION / DESC" Then
                Desc = Format(DSta, iKeyPrec) & " / " & Desc   'station desc
            ElseIf ikey = "DESC   STATION" Then
                Desc = Desc & " " & Format(DSta, iKeyPrec)    'desc station
            ElseIf ikey = "DESC / STATION" Then
                Desc = Desc & " / " & Format(DSta, iKeyPrec)      'desc station
            ElseIf ikey = UnitType Then
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    ' The prefix and suffix from settings wrap only the converted value, not the
                    ' description.
                    Desc = iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix
                Else
                    Desc = iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix  'Mile
                End If
            ElseIf ikey = "POST &   DESC" Then
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    Desc = iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix & "  " & Desc
                Else
                    Desc = iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix & "  " & Desc
                End If
            ElseIf ikey = UnitType & " / DESC" Then
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    Desc = iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix & " / " & Desc
                Else
                    Desc = iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix & " / " & Desc
                End If
            ElseIf ikey = "DESC / " & UnitType Then
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    Desc = Desc & " / " & iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix
                Else
                    Desc = Desc & " / " & iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix
                End If
            ElseIf ikey = UnitType & "/ STATION" Then
                ' This key has no space before the slash, for example "MILEPOST/ STATION", so the
                ' style name must be stored that way to match. A style matching none of these
                ' branches leaves Desc unchanged.
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    Desc = iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix & " / " & Format(DSta, iKeyPrec)
                Else
                    Desc = iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix & " / " & Format(DSta, iKeyPrec)
                End If
            ElseIf ikey = "STATION / " & UnitType Then
                If ProjUnits = UnitsType.ENGLISH_FEET Or ProjUnits = UnitsType.SI_Meters Then
                    Desc = Format(DSta, iKeyPrec) & " / " & iPrefix & Format(DSta / 1000, iKeyPrec) & iSuffix
                Else
                    Desc = Format(DSta, iKeyPrec) & " / " & iPrefix & Format(DSta / 5280, iKeyPrec) & iSuffix
                End If

            End If

            ' Unlike WriteUBANDSYM2, Symlayer is written even when empty, symlen comes directly
            ' from the caller, and refubandsym is always 0.
            iRstn.Open("select top 1 * from [UBANDSYMS] ", iConn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            With iRstn
                .AddNew()
                .Fields("aid").Value = Aid
                .Fields("SID").Value = SheetIndx
                .Fields("station").Value = DSta
                .Fields("displaystation").Value = DSta
                If Desc <> "" Then .Fields("description").Value = Desc
                .Fields("SF").Value = SF
                .Fields("name").Value = Name
                .Fields("stylayer").Value = StyLayer
                .Fields("styname").Value = styname
                .Fields("Stycolor").Value = stycolor
                .Fields("Stywidth").Value = StyWidth
                .Fields("Styang").Value = StyAng
                .Fields("Styfont").Value = styfont
                .Fields("Styjust").Value = StyJust
                .Fields("StyHeight").Value = StyHeight
                .Fields("Symlayer").Value = Symlayer
                .Fields("Symname").Value = SymName
                .Fields("symlen").Value = SymLen
                .Fields("ydist").Value = YDist
                .Fields("tsymid").Value = TSymID
                .Fields("ytoff").Value = StyOffset
                .Fields("maxchars").Value = StyChars
                .Fields("cattype").Value = CatType
                .Fields("refubandsym").Value = 0
                .Fields("mid").Value = matid
                .Fields("xdist").Value = Xoff
                .Update()
            End With
            iRstn.Close()
            iRstn = Nothing

            ' The connection is closed here on success; the Catch below closes it after a failure.
            If iConn.State = ObjectStateEnum.adStateOpen Then iConn.Close()
            iConn = Nothing


            WriteUBANDSYM = 1

        Catch ex As Exception
            ' Any pending AddNew is cancelled before closing, so a failed write leaves no partial
            ' row behind.
            If iRstn IsNot Nothing AndAlso iRstn.State = ObjectStateEnum.adStateOpen Then
                If iRstn.EditMode <> EditModeEnum.adEditNone Then iRstn.CancelUpdate()
                iRstn.Close()
            End If
            If iConn IsNot Nothing AndAlso iConn.State = ObjectStateEnum.adStateOpen Then iConn.Close()
            WriteUBANDSYM = 0
        End Try

    End Function
End Class
