' Reads and writes drawing-database records through the shared ADODB connection globalDbs, and
' each routine reopens it from DwgDB if it is closed. Graph-view definitions and profile points
' are read for the current alignID. Profile results go into the shared arrays ProfStas and
' ProfElev, with their elevation bounds in ProfMnEl and ProfMxEl. Other routines map a material
' category to its code, append band-symbol rows, load per-sheet material rows and count manhole
' points in a station range. Errors are caught inside each routine and turned into a 0, -1 or
' empty-string result instead of being raised.
Imports ADODB
Imports System.Math
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Security.Cryptography

Partial Public Class glbUtils
#Region "Root_Functions"

    ''' <summary>
    ''' Loads every GVTable row for GVID into GVLst, one array column per row, with field slots 0 to
    ''' 29 in the first dimension. Returns the number of rows loaded. It returns 0 both when no row
    ''' matches and when any exception occurs, and GVLst is then a 30-by-1 array with empty slots.
    ''' </summary>
    Function ReadGVDef(ByRef GVID As Integer, ByRef GVLst As Object) As Integer
        Dim rst As New ADODB.Recordset
        Dim sSQL As String
        Dim idx As Integer

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            idx = 0
            ' The row index must be the last dimension because ReDim Preserve can only resize the
            ' last dimension of an array.
            ReDim GVLst(29, 0)

            sSQL = "select * from [GVTable] where ([GVID] = " & GVID & ")"
            rst.Open(sSQL, globalDbs, 1, 3)

            With rst
                Do Until rst.EOF = True
                    ReDim Preserve GVLst(29, idx)
                    GVLst(0, idx) = rst.Fields("GVID").Value
                    GVLst(1, idx) = rst.Fields("Name").Value
                    GVLst(2, idx) = rst.Fields("GVType").Value
                    GVLst(3, idx) = rst.Fields("Feature").Value
                    GVLst(4, idx) = rst.Fields("StationCol").Value
                    GVLst(5, idx) = rst.Fields("DataCol").Value

                    ' A Null filter column or filter value is stored as an empty string, so a
                    ' caller reading these slots never receives DBNull.
                    If IsDBNull(rst.Fields("FilterCol").Value) Then
                        GVLst(6, idx) = ""
                    Else
                        GVLst(6, idx) = rst.Fields("FilterCol").Value
                    End If

                    If IsDBNull(rst.Fields("Value").Value) Then
                        GVLst(7, idx) = ""
                    Else
                        GVLst(7, idx) = rst.Fields("Value").Value
                    End If

                    GVLst(8, idx) = rst.Fields("RangeMin").Value
                    GVLst(9, idx) = rst.Fields("RangeMax").Value
                    GVLst(10, idx) = rst.Fields("ObjSize").Value
                    GVLst(11, idx) = rst.Fields("ObjLayer").Value
                    GVLst(12, idx) = rst.Fields("ObjType").Value
                    GVLst(13, idx) = rst.Fields("MLSize").Value
                    GVLst(14, idx) = rst.Fields("VScale").Value
                    GVLst(15, idx) = rst.Fields("DrawGrid").Value
                    GVLst(16, idx) = rst.Fields("MNGridLnsNo").Value
                    GVLst(17, idx) = rst.Fields("StationFont").Value
                    GVLst(18, idx) = rst.Fields("StationLayer").Value
                    GVLst(19, idx) = rst.Fields("StationSize").Value
                    GVLst(20, idx) = rst.Fields("StationAngle").Value
                    GVLst(21, idx) = rst.Fields("GridVertSpcMJ").Value
                    GVLst(22, idx) = rst.Fields("GridHorSpcMN").Value
                    GVLst(23, idx) = rst.Fields("GridLayerMJ").Value
                    GVLst(24, idx) = rst.Fields("GridLayerMN").Value
                    GVLst(25, idx) = rst.Fields("ShowStations").Value
                    GVLst(26, idx) = rst.Fields("togUserDatum").Value
                    GVLst(27, idx) = rst.Fields("InvertY").Value

                    ' Null UserDatum and YAxis fall back to the strings "-10000.0" and "Left", so
                    ' slots 28 and 29 always hold a value.
                    If Not IsDBNull(rst.Fields("UserDatum").Value) Then
                        GVLst(28, idx) = rst.Fields("UserDatum").Value
                    Else
                        GVLst(28, idx) = "-10000.0"
                    End If

                    If Not IsDBNull(rst.Fields("YAxis").Value) Then
                        GVLst(29, idx) = rst.Fields("YAxis").Value
                    Else
                        GVLst(29, idx) = "Left"
                    End If

                    idx = idx + 1
                    .MoveNext()
                Loop
            End With
            rst.Close()
            rst = Nothing
            ' idx equals the number of rows read; for example, two matching rows fill columns 0
            ' and 1 and return 2.
            ReadGVDef = idx
        Catch ex As System.Exception

            ReadGVDef = 0
        End Try
    End Function
    ''' <summary>
    ''' Selects the station and data columns of table Cat for the current alignID, ordered by
    ''' station, and keeps only rows whose data value lies within RangeMin to RangeMax inclusive.
    ''' Kept rows go into ProfStas and ProfElev and update ProfMnEl and ProfMxEl. Returns 1 on
    ''' success and 0 on any exception.
    ''' </summary>
    Function readGVProfile(ByRef Cat As String, ByRef StationCol As String, _
                ByRef DataCol As String, ByRef Filter As String, _
                ByRef value As String, ByRef Vscale As Double, ByRef RangeMin As Double, _
                ByRef RangeMax As Double, Optional ByRef begstation As Double = -9999999, Optional ByRef endstation As Double = 9999999) As Integer

        Dim rst As New ADODB.Recordset
        Dim sSQL As String
        Dim idx As Object
        Dim usScale As Object
        Dim ScaleFactor As Double

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            ' With the setting's default of 400 and a Vscale of 40, ScaleFactor becomes 10. A
            ' Vscale of zero or less leaves ScaleFactor at 0, which the next line turns into 1.
            usScale = US.GetSettings("AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")
            If Vscale > 0 Then ScaleFactor = CDbl(usScale) / Vscale
            If ScaleFactor <= 0 Then ScaleFactor = 1

            ' The station window is applied only when both bounds differ from their sentinel
            ' defaults. The lower bound is padded by 3000, and the upper bound is extended by half
            ' of endstation. For example, begstation 1000 and endstation 2000 select stations from
            ' -2000 through 3000.
            If begstation <> -9999999 And endstation <> 9999999 Then
                ' An empty Filter, or "Not Selected" in either Filter or value, turns the filter off.
                If Filter <> "" And Filter <> "Not Selected" And value <> "Not Selected" Then
                    ' Only the filter value is quote-escaped; the table and column names are
                    ' placed inside brackets exactly as given.
                    sSQL = "select [" & StationCol & "], [" & DataCol & "] from [" & Cat & "] WHERE [AID] = " & alignID & _
                            " and [" & StationCol & "] >= " & begstation - 3000 & " and [" & StationCol & "] <= " & endstation + (endstation * 0.5) & " and [" & Filter & "] = '" & Replace(value, "'", "''") & "' order by [" & StationCol & "]"
                Else
                    sSQL = "select [" & StationCol & "], [" & DataCol & "] from [" & Cat & "] WHERE [AID] = " & alignID & _
                            " and [" & StationCol & "] >= " & begstation - 3000 & " and [" & StationCol & "] <= " & endstation + (endstation * 0.5) & " order by [" & StationCol & "]"
                End If
            Else
                If Filter <> "" And Filter <> "Not Selected" And value <> "Not Selected" Then
                    sSQL = "select [" & StationCol & "], [" & DataCol & "] from [" & Cat & "] WHERE [AID] = " & alignID & _
                            " and [" & Filter & "] = '" & Replace(value, "'", "''") & "' order by [" & StationCol & "]"
                Else
                    sSQL = "select [" & StationCol & "], [" & DataCol & "] from [" & Cat & "] WHERE [AID] = " & alignID & _
                            " order by [" & StationCol & "]"

                End If
            End If

            ' The bounds start at opposite extremes so the first kept row sets both of them. If no
            ' row passes the range test, they stay at 100000 and -100000.
            ProfMnEl = 100000
            ProfMxEl = -100000
            rst.Open(sSQL, globalDbs, 1, 3)
            idx = 0

            With rst
                ' On an empty recordset MoveLast raises an error, so the function returns 0 and
                ' ProfStas and ProfElev keep their previous contents.
                .MoveLast()
                ' The arrays are reset to one element before filling. If rows exist but none
                ' passes the range test, the function still returns 1 with a single default
                ' element in each array.
                ReDim ProfStas(0)
                ReDim ProfElev(0)
                .MoveFirst()

                Do Until rst.EOF = True
                    If rst.Fields(1).Value >= RangeMin And rst.Fields(1).Value <= RangeMax Then
                        ReDim Preserve ProfStas(idx)
                        ReDim Preserve ProfElev(idx)

                        ProfStas(idx) = rst.Fields(0).Value
                        ProfElev(idx) = rst.Fields(1).Value

                        If rst.Fields(1).Value < ProfMnEl Then
                            ProfMnEl = rst.Fields(1).Value
                        End If

                        If rst.Fields(1).Value > ProfMxEl Then
                            ProfMxEl = rst.Fields(1).Value
                        End If

                        idx = idx + 1
                    End If
                    .MoveNext()
                Loop
            End With
            rst.Close()
            rst = Nothing
            readGVProfile = 1
        Catch ex As System.Exception
            ' The recordset is closed only if the error happened after it was opened, so the catch
            ' block does not raise a second error of its own.
            If rst IsNot Nothing AndAlso rst.State = ObjectStateEnum.adStateOpen Then rst.Close()

            readGVProfile = 0

        End Try
    End Function
    ''' <summary>
    ''' Returns the MATCode of the first MatCategory row whose category equals Cat, or an empty
    ''' string if the code is Null. When no row matches, reading a field at EOF raises an error and
    ''' jumps to Err_.
    ''' </summary>
    Function findCatTable(ByRef Cat As String) As String
        Dim rst As New ADODB.Recordset
        Dim sSQL As String

        On Error GoTo Err_
        sSQL = "select [MATCode] from [MatCategory] WHERE [MatCategory] = '" & Replace(Cat, "'", "''") & "'"

        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        rst.Open(sSQL, globalDbs, 1, 3)

        If IsDBNull(rst.Fields("MATCode").Value) Then
            findCatTable = ""
        Else
            findCatTable = rst.Fields("MATCode").Value
        End If

        rst.Close()
        Exit Function

Err_:
        ' The error path closes the shared connection itself, not just the recordset. Later calls
        ' reopen it because each routine checks the connection state first.
        If globalDbs.State = ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If

        findCatTable = ""
    End Function
    ''' <summary>
    ''' Appends one row to UBANDSYMS and returns 1 on success or 0 on any exception. The "top 1"
    ''' query is opened with a keyset cursor and optimistic locking only to get an updatable
    ''' recordset for AddNew.
    ''' </summary>
    Function WriteUBANDSYMS(ByRef Aid As Integer, ByRef SheetIndx As Integer, ByRef Sta As Double, _
                            ByRef Desc As String, ByRef SF As Double, ByRef Name As String, ByRef StyLayer As String, _
                            ByRef styname As String, ByRef stycolor As Integer, ByRef StyWidth As Double, _
                            ByRef StyAng As Double, ByRef styfont As String, ByRef StyJust As String, _
                            ByRef StyHeight As Double, ByRef Symlayer As String, ByRef SymName As String, _
                            ByRef SymLen As Double, ByRef YDist As Double, ByRef TSymID As Integer, ByRef StyOffset As Double, _
                            ByRef StyChars As Integer) As Integer
        Dim rst As New ADODB.Recordset

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            ' SF is passed ByRef, so forcing it to 1 when bViewportScale is False also changes the
            ' caller's variable.
            If bViewportScale = False Then SF = 1

            rst.Open("select top 1 * from [UBANDSYMS]", globalDbs, 1, 3)

            With rst
                .AddNew()
                .Fields("AID").Value = Aid
                .Fields("SID").Value = SheetIndx
                .Fields("Station").Value = Sta
                ' An empty Desc leaves that column at whatever the table supplies for a new row.
                If Desc <> "" Then .Fields("Desc").Value = Desc
                .Fields("SF").Value = SF
                .Fields("Name").Value = Name
                .Fields("StyLayer").Value = StyLayer
                .Fields("StyName").Value = styname
                .Fields("StyColor").Value = stycolor
                .Fields("StyWidth").Value = StyWidth
                .Fields("StyAng").Value = StyAng
                .Fields("StyFont").Value = styfont
                .Fields("StyJust").Value = StyJust
                .Fields("StyHeight").Value = StyHeight
                .Fields("SymLayer").Value = Symlayer
                .Fields("SymName").Value = SymName
                .Fields("SymLen").Value = SymLen
                .Fields("Ydist").Value = YDist
                .Fields("TsymID").Value = TSymID
                .Fields("YToff").Value = StyOffset
                .Fields("MaxChars").Value = StyChars
                .Update()
            End With
            rst.Close()
            WriteUBANDSYMS = 1

        Catch ex As System.Exception
            If rst.State = ObjectStateEnum.adStateOpen Then
                ' A pending AddNew is cancelled before closing, so a failed write does not leave a
                ' partly filled row being saved.
                If rst.EditMode <> EditModeEnum.adEditNone Then rst.CancelUpdate()
                rst.Close()
            End If

            WriteUBANDSYMS = 0

        End Try
    End Function
    ''' <summary>
    ''' Loads the MatBySheet rows for sheet SID and category MatCat into MatLst, with slots 0 to 10
    ''' in the first dimension. Type 0 orders rows by BegSta and any other type orders them by
    ''' BegEQSta. Returns the last column index, which is the row count minus 1, so no rows gives
    ''' -1. Under On Error Resume Next, a failing statement is skipped without stopping the loop.
    ''' </summary>
    Function ReadMatBySheet(ByRef MatCat As String, ByRef SID As Integer, ByRef MatLst As Object, Optional ByVal type As Integer = 0) As Integer
        Dim rst As New ADODB.Recordset
        Dim sSQL As String
        Dim idx As Integer

        On Error Resume Next
        idx = 0
        ReDim MatLst(10, 0)

        If type = 0 Then
            sSQL = "select * from [MatBySheet] where ([SID] = " & SID & ") and ([MatCat] = '" & Replace(MatCat, "'", "''") & "') order by [BegSta]"
        Else
            sSQL = "select * from [MatBySheet] where ([SID] = " & SID & ") and ([MatCat] = '" & Replace(MatCat, "'", "''") & "') order by [BegEQSta]"
        End If

        If globalDbs.State = ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        rst.Open(sSQL, globalDbs, 1, 3)
        ' A failed Open leaves the recordset closed, and this check turns that into -1 instead of
        ' reading fields from it.
        If rst.State <> ObjectStateEnum.adStateOpen Then
            ReadMatBySheet = -1
            Exit Function
        End If

        With rst
            Do Until rst.EOF = True
                ReDim Preserve MatLst(10, idx)
                MatLst(0, idx) = rst.Fields("BegSta").Value                                 'begsta
                MatLst(1, idx) = rst.Fields("EndSta").Value                                 'endsta
                ' Lengths are absolute differences, so reversed stations still give a positive
                ' value. For example, BegSta 1500 and EndSta 1200 give 300. Slot 10 holds the
                ' equation-station length even though it is assigned among the lower slots.
                MatLst(2, idx) = Math.Abs(rst.Fields("EndSta").Value - rst.Fields("BegSta").Value)  'len
                MatLst(3, idx) = rst.Fields("BegEQSta").Value                                 'begEQsta
                MatLst(4, idx) = rst.Fields("EndEQSta").Value                                 'endEQsta
                MatLst(10, idx) = Math.Abs(rst.Fields("EndEQSta").Value - rst.Fields("BegEQSta").Value)         'EQlen
                MatLst(5, idx) = rst.Fields("MatItem").Value                                'mat
                ' Null MatNum and SYMID become the string "0", and a Null MATDESC becomes an empty
                ' string.
                If Not IsDBNull(rst.Fields("MatNum").Value) Then
                    MatLst(6, idx) = rst.Fields("MatNum").Value
                Else
                    MatLst(6, idx) = "0"
                End If
                MatLst(7, idx) = rst.Fields("MatEvent").Value                               'event
                If Not IsDBNull(rst.Fields("SYMID").Value) Then
                    MatLst(8, idx) = rst.Fields("SYMID").Value
                Else
                    MatLst(8, idx) = "0"
                End If
                If Not IsDBNull(rst.Fields("MATDESC").Value) Then
                    MatLst(9, idx) = rst.Fields("MATDESC").Value
                Else
                    MatLst(9, idx) = ""
                End If
                idx = idx + 1
                .MoveNext()
            Loop
        End With
        rst.Close()
        ' With three rows idx ends at 3 and the function returns 2, the highest valid column of
        ' MatLst.
        ReadMatBySheet = idx - 1

    End Function
    ''' <summary>
    ''' Counts point rows on the current alignID whose Desc equals the ManholeSS setting (default
    ''' "MH") and whose station lies within startsta to endsta inclusive. MoveFirst on an empty
    ''' result raises an error, so both no matches and a real failure return 0.
    ''' </summary>
    Function CountMHs(ByRef startsta As Double, ByRef endsta As Double) As Integer
        Dim rst As New ADODB.Recordset
        Dim sSQL As Object
        Dim type As String
        Dim cnt As Object

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            type = US.GetSettings("AlignmentDB", "MaterialBand", "ManholeSS", "MH", "<DEFAULT>", "<NA>")

            sSQL = "select [Desc] from [point] where [Desc] = '" & Replace(type, "'", "''") & "' and [aid] = " & alignID & " and [Station] >= " & startsta & " and [Station] <= " & endsta & " order by [Station]"
            rst.Open(sSQL, globalDbs, 1, 3)
            cnt = 0

            With rst
                .MoveFirst()
                Do Until rst.EOF = True

                    cnt = cnt + 1
                    .MoveNext()
                Loop
            End With
            rst.Close()
            CountMHs = cnt

        Catch ex As Exception
            If rst.State = ObjectStateEnum.adStateOpen Then rst.Close()
            CountMHs = 0
        End Try
    End Function
#End Region


End Class
