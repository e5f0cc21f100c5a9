' Reads rows of a named point-attribute table that are linked to the current alignment's points,
' keeps only those whose station falls inside a caller-given window, and formats a station as a
' distance in larger units. Both readers build an SQL join of [Point], [defpoints] and the given
' table, filtered by the shared ProjectID and alignID. Results go into shared class-level arrays
' (WeldStasLst, WeldEqStasLst, WeldData, WeldHyperlinkData, WeldTblData) and the Weldfields list
' rather than being returned. Callers read those arrays up to the returned row count. The shared
' ADO connection globalDbs is opened on first use from DwgDB and is left open afterwards.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports ADODB
Imports System.Drawing
Imports DevExpress.XtraEditors.Controls
Imports System.Collections.Generic
Imports System.Linq
Imports System.Net.NetworkInformation
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Security.Principal
Imports System.Diagnostics.Eventing
Partial Public Class glbUtils

    ''' <summary>
    ''' Fills WeldStasLst, WeldEqStasLst, WeldData and WeldHyperlinkData in parallel, one slot per
    ''' kept row, and returns how many rows were kept. Only the station window bounds are used for
    ''' filtering.
    ''' </summary>
    Public Function readWeldData(ByRef TableName As String, ByRef WeldField As String, ByRef bHyperlink As Boolean, ByRef FieldHyperlink As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer
        Dim SQLs As String
        Dim DefString As String
        Dim rs As New ADODB.Recordset
        Dim DefStringTemp As String
        Dim StationPrecision As Double = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        ' The station arrays are reset to a single element before any query runs, so a caller that
        ' gets 0 back still finds one-element arrays rather than the previous call's data.
        ReDim WeldStasLst(0)
        ReDim WeldEqStasLst(0)
        ' The hyperlink column is selected only when hyperlinks are enabled and the field name is
        ' neither empty nor the literal "<Blank>". Otherwise the query returns just the weld field
        ' after the two station columns.
        If bHyperlink = True Then
            If FieldHyperlink <> "<Blank>" And FieldHyperlink <> "" Then
                DefStringTemp = "[" & TableName & "].[" & WeldField & "]" & ", [" & TableName & "].[" & FieldHyperlink & "]"
            Else
                DefStringTemp = "[" & TableName & "].[" & WeldField & "]"
            End If
        Else
            DefStringTemp = "[" & TableName & "].[" & WeldField & "]"
        End If
        ReDim WeldData(0)
        ' GroupStaType 0 selects and sorts by [Station]; any other value uses [SlopeStation].
        ' Either way column 0 of the recordset is the value tested against the window below, and
        ' column 1 is always [EQStation].
        If GroupStaType = 0 Then
            DefString = "select [Point].[Station], [Point].[EQStation], " & DefStringTemp & " from ([Point] INNER Join [defpoints] ON [Point].[PID] = [defpoints].[PID]) inner join [" & TableName & "] on [defpoints].[pnt] = [" & TableName & "].[POINT_NO] and [defpoints].[Layer] = [" & TableName & "].[Code] where [" & TableName & "].[ProjId] = " & ProjectID & " and [defpoints].[ProjID] = " & ProjectID & " and [Point].[AID] = " & alignID & " order by [Point].[Station]"
        Else
            DefString = "select [Point].[SlopeStation], [Point].[EQStation], " & DefStringTemp & " from ([Point] INNER Join [defpoints] ON [Point].[PID] = [defpoints].[PID]) inner join [" & TableName & "] on [defpoints].[pnt] = [" & TableName & "].[POINT_NO] and [defpoints].[Layer] = [" & TableName & "].[Code] where [" & TableName & "].[ProjId] = " & ProjectID & " and [defpoints].[ProjID] = " & ProjectID & " and [Point].[AID] = " & alignID & " order by [Point].[SlopeStation]"
        End If

        On Error GoTo ErrHandler
        ' A State of 0 means the connection is closed, so it is opened once here and reused by
        ' later calls.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If
        ' The recordset uses a keyset cursor; only forward reads happen below.
        rs.Open(DefString, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        rs.MoveFirst()
        Dim c As Integer = 0
        While Not rs.EOF
            ' The effective window is half-open: rows at or past endsta are skipped, as are rows
            ' before stSta. For example, with stSta 100 and endsta 500, a row at 100 is kept and a
            ' row at 500 is dropped.
            If rs(0).value >= endsta Then

            Else
                If rs(0).value < stSta Then

                Else
                    If rs(0).value >= stSta And endsta >= rs(0).value Then
                        ' Each kept row grows all four arrays to index c with Preserve, so after
                        ' the loop every array holds exactly c entries when c is greater than 0.
                        ReDim Preserve WeldStasLst(c)
                        ReDim Preserve WeldEqStasLst(c)
                        ReDim Preserve WeldData(c)
                        ReDim Preserve WeldHyperlinkData(c)
                        WeldStasLst(c) = rs(0).value
                        WeldEqStasLst(c) = rs(1).value
                        ' Null weld values are stored as empty strings so callers never meet
                        ' DBNull in WeldData.
                        If IsDBNull(rs(2).value) Then
                            WeldData(c) = ""
                        Else
                            WeldData(c) = rs(2).value
                        End If
                        ' More than three fields means the hyperlink column was added to the
                        ' select list. Without it the hyperlink slot is filled with an empty
                        ' string to keep the arrays aligned.
                        If rs.Fields.Count > 3 Then
                            If IsDBNull(rs(3).value) Then
                                WeldHyperlinkData(c) = ""
                            Else
                                WeldHyperlinkData(c) = rs(3).value
                            End If
                        Else
                            WeldHyperlinkData(c) = ""
                        End If
                        ' c is both the number of rows kept so far and the index the next kept row
                        ' will use.
                        c = c + 1
                    ElseIf rs(0).value >= stSta And endsta < rs(0).value Then
                        If rs(0).value <= endsta Then
                            ReDim Preserve WeldStasLst(c)
                            ReDim Preserve WeldEqStasLst(c)
                            ReDim Preserve WeldData(c)
                            ReDim Preserve WeldHyperlinkData(c)
                            WeldStasLst(c) = endsta
                            WeldEqStasLst(c) = endeqsta
                            If IsDBNull(rs(2).value) Then
                                WeldData(c) = ""
                            Else
                                WeldData(c) = rs(2).value
                            End If
                            If rs.Fields.Count > 3 Then
                                If IsDBNull(rs(3).value) Then
                                    WeldHyperlinkData(c) = ""
                                Else
                                    WeldHyperlinkData(c) = rs(3).value
                                End If
                            Else
                                WeldHyperlinkData(c) = ""
                            End If
                            c = c + 1
                        End If
                    ElseIf rs(0).value < stSta And endsta >= rs(0).value Then
                        If stSta <= rs(0).value Then
                            ReDim Preserve WeldStasLst(c)
                            ReDim Preserve WeldEqStasLst(c)
                            ReDim Preserve WeldData(c)
                            ReDim Preserve WeldHyperlinkData(c)
                            WeldStasLst(c) = stSta
                            WeldEqStasLst(c) = StEqSta
                            If IsDBNull(rs(2).value) Then
                                WeldData(c) = ""
                            Else
                                WeldData(c) = rs(2).value
                            End If
                            If rs.Fields.Count > 3 Then
                                If IsDBNull(rs(3).value) Then
                                    WeldHyperlinkData(c) = ""
                                Else
                                    WeldHyperlinkData(c) = rs(3).value
                                End If
                            Else
                                WeldHyperlinkData(c) = ""
                            End If
                            c = c + 1
                        End If
                    ElseIf rs(0).value < stSta And endsta <= rs(0).value Then
                        ReDim Preserve WeldStasLst(c)
                        ReDim Preserve WeldEqStasLst(c)
                        ReDim Preserve WeldData(c)
                        ReDim Preserve WeldHyperlinkData(c)
                        WeldStasLst(c) = stSta
                        WeldEqStasLst(c) = StEqSta
                        If IsDBNull(rs(2).value) Then
                            WeldData(c) = ""
                        Else
                            WeldData(c) = rs(2).value
                        End If
                        If rs.Fields.Count > 3 Then
                            If IsDBNull(rs(3).value) Then
                                WeldHyperlinkData(c) = ""
                            Else
                                WeldHyperlinkData(c) = rs(3).value
                            End If
                        Else
                            WeldHyperlinkData(c) = ""
                        End If
                        c = c + 1
                    End If
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        ' Returning here skips the error handler, so the recordset is closed exactly once on the
        ' normal path.
        Return c
' Any error lands here and falls through to End Function. The function then returns 0 after
' closing the recordset if it is still open.
ErrHandler:
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
    End Function
    ''' <summary>
    ''' Works like readWeldData but returns every attribute column of the table instead of one
    ''' field. Column names come from the [Attribute] table and are recorded in Weldfields. Values
    ''' go into the two-dimensional WeldTblData, indexed by field position and then by kept-row
    ''' index.
    ''' </summary>
    Public Function readWeldTableData(ByRef TableName As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer
        Dim SQLs As String
        Dim DefString As String
        Dim rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset
        Dim fn As String
        Dim Found As Boolean
        Dim TableStr As String
        Dim fldcnt As Integer
        Dim p As Integer


        On Error GoTo ErrHandler
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        Dim StationPrecision As Double = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        ReDim WeldStasLst(0)
        ReDim WeldEqStasLst(0)

        ' Weldfields is replaced with a new list on each call, so its order always matches the
        ' column order of the query built below.
        Weldfields = New List(Of String)

        TableStr = "[" & TableName & "]"

        ' The attribute code is the table name without its first three characters, with single
        ' quotes doubled for the SQL literal. A name shorter than three characters makes Substring
        ' throw, which lands in the error handler and returns 0.
        DefString = "Select [Attribute] from [Attribute] where [Code] = '" & TableName.Substring(3).Replace("'", "''") & "' and [Column] > 7"
        rs1.Open(DefString, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If rs1.RecordCount > 0 Then
            Weldfields.Clear()
            fldcnt = rs1.RecordCount
            rs1.MoveFirst()
            While rs1.EOF = False
                ' Each attribute becomes a qualified column followed by ", ". For table T with
                ' attributes A and B this gives "[T].[A], [T].[B], ".
                fn = fn & TableStr & ".[" & rs1(0).Value & "], "
                Weldfields.Add(rs1(0).Value)
                rs1.MoveNext()
            End While
        End If
        rs1.Close()
        ' Only the last comma is removed, so the example becomes "[T].[A], [T].[B] " and the
        ' trailing space is harmless in SQL. If no attribute rows were found, fn is still Nothing,
        ' Remove raises an error, and the function returns 0.
        fn = fn.Remove(fn.LastIndexOf(","), 1)

        If GroupStaType = 0 Then
            DefString = "select [Point].[Station], [Point].[EQStation], " & fn & " from ([Point] INNER Join [defpoints] ON [Point].[PID] = [defpoints].[PID]) inner join [" & TableName & "] on [defpoints].[pnt] = [" & TableName & "].[POINT_NO] and [defpoints].[Layer] = [" & TableName & "].[Code] where [" & TableName & "].[ProjId] = " & ProjectID & " and [defpoints].[ProjID] = " & ProjectID & " and [Point].[AID] = " & alignID & " order by [Point].[Station]"
        Else
            DefString = "select [Point].[SlopeStation], [Point].[EQStation], " & fn & " from ([Point] INNER Join [defpoints] ON [Point].[PID] = [defpoints].[PID]) inner join [" & TableName & "] on [defpoints].[pnt] = [" & TableName & "].[POINT_NO] and [defpoints].[Layer] = [" & TableName & "].[Code] where [" & TableName & "].[ProjId] = " & ProjectID & " and [defpoints].[ProjID] = " & ProjectID & " and [Point].[AID] = " & alignID & " order by [Point].[SlopeStation]"
        End If
        rs.Open(DefString, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' The first dimension holds one slot per attribute. The second is sized to every row
        ' returned by the query, not just the kept rows, so c can never run past it; slots beyond
        ' c stay at their default values.
        ReDim WeldTblData(fldcnt - 1, rs.RecordCount - 1)
        rs.MoveFirst()
        Dim c As Integer = 0
        While Not rs.EOF
            ' The same half-open window as in readWeldData applies: stSta is inclusive and endsta
            ' is exclusive.
            If rs(0).value >= endsta Then

            Else
                If rs(0).value < stSta Then

                Else
                    If rs(0).value >= stSta And endsta >= rs(0).value Then
                        ReDim Preserve WeldStasLst(c)
                        ReDim Preserve WeldEqStasLst(c)
                        WeldStasLst(c) = rs(0).value
                        WeldEqStasLst(c) = rs(1).value
                        ' Recordset columns 2 through fldcnt+1 are the attributes, so p-2 maps
                        ' each one back to its position in Weldfields. With two attributes, p runs
                        ' 2 to 3 and fills WeldTblData(0, c) and WeldTblData(1, c).
                        For p = 2 To fldcnt - 1 + 2
                            If IsDBNull(rs(p).value) = True Then
                                WeldTblData(p - 2, c) = ""
                            Else
                                WeldTblData(p - 2, c) = rs(p).value
                            End If
                        Next p
                        c = c + 1
                    ElseIf rs(0).value >= stSta And endsta < rs(0).value Then
                        If rs(0).value <= endsta Then
                            ReDim Preserve WeldStasLst(c)
                            ReDim Preserve WeldEqStasLst(c)
                            ReDim Preserve WeldData(c)
                            WeldStasLst(c) = endsta
                            WeldEqStasLst(c) = endeqsta
                            For p = 2 To fldcnt - 1 + 2
                                If IsDBNull(rs(p).value) = True Then
                                    WeldTblData(p - 2, c) = ""
                                Else
                                    WeldTblData(p - 2, c) = rs(p).value
                                End If
                            Next p
                            c = c + 1
                        End If
                    ElseIf rs(0).value < stSta And endsta >= rs(0).value Then
                        If stSta <= rs(0).value Then
                            ReDim Preserve WeldStasLst(c)
                            ReDim Preserve WeldEqStasLst(c)
                            ReDim Preserve WeldData(c)
                            WeldStasLst(c) = stSta
                            WeldEqStasLst(c) = StEqSta
                            For p = 2 To fldcnt - 1 + 2
                                If IsDBNull(rs(p).value) = True Then
                                    WeldTblData(p - 2, c) = ""
                                Else
                                    WeldTblData(p - 2, c) = rs(p).value
                                End If
                            Next p
                            c = c + 1
                        End If
                    ElseIf rs(0).value < stSta And endsta <= rs(0).value Then
                        ReDim Preserve WeldStasLst(c)
                        ReDim Preserve WeldEqStasLst(c)
                        ReDim Preserve WeldData(c)
                        WeldStasLst(c) = stSta
                        WeldEqStasLst(c) = StEqSta
                        For p = 2 To fldcnt - 1 + 2
                            If IsDBNull(rs(p).value) = True Then
                                WeldTblData(p - 2, c) = ""
                            Else
                                WeldTblData(p - 2, c) = rs(p).value
                            End If
                        Next p
                        c = c + 1
                    End If
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        ' The returned count tells callers how many columns of WeldTblData and entries of the
        ' station arrays are filled.
        Return c
ErrHandler:
        ' Either recordset may still be open depending on where the error occurred, so each is
        ' closed only if its state is open.
        If rs1.State = ADODB.ObjectStateEnum.adStateOpen Then rs1.Close()
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
    End Function
    ''' <summary>
    ''' Turns a station value into a larger-unit distance string, optionally combined with the
    ''' station itself, using the shared ProjUnits setting.
    ''' </summary>
    Public Function FormatStrMP(ByRef station As Double, ByRef staformat As String, Optional ByRef StationAndMP As Boolean = False, Optional ByRef Seperator As String = "", Optional ByRef MPFirst As Boolean = False) As String
        Dim strMP As String = ""
        Dim strTemp As String = ""
        ' The divisor is 1000 when ProjUnits is 1 or 4 and 5280 for any other value. For example,
        ' station 10560 with ProjUnits 2 and format "0.00" gives "2.00".
        If ProjUnits = 1 Or ProjUnits = 4 Then
            strTemp = Format((station / 1000), staformat)
        Else
            strTemp = Format((station / 5280), staformat)
        End If
        strMP = strTemp
        ' With StationAndMP set, the station and the converted value are joined by Seperator.
        ' Using the example above and " / ", MPFirst False gives "10560.00 / 2.00", while MPFirst
        ' True gives "2.00 / 10560", because the station is appended with its default text and not
        ' passed through staformat.
        If StationAndMP = True Then
            If MPFirst = True Then
                strMP = strTemp & Seperator & station
            Else
                strMP = Format(station, staformat) & Seperator & strTemp
            End If
        End If
        FormatStrMP = strMP
    End Function
End Class
