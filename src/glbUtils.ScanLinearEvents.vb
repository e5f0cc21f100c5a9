' Holds three routines of a shared partial class: one turns a point table into a flat coordinate
' list, one formats decimal-degree angles as degree-minute-second text, and one re-scans linear
' events for the current alignment. ConvertEntDef3D reads the class-level table EntDefPTs and
' writes the class-level array plinepts, so EntDefPTs must be filled first. ScanLinearEvents reads
' the alignment row for alignID through the shared ADODB connection globalDbs. For each material
' key in the given category, it clears the old material, reloads layers and runs the scan again.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class glbUtils

#Region "General Routines - Commands"


    Function ConvertEntDef3D() As Long
        'Purpose:   Converts EntDefPts table to 3D
        Dim j As Long = UBound(EntDefPTs, 2)
        Dim d2 As Long = 0
        ' A table with only one point (j = 0) is skipped, and plinepts keeps whatever it held
        ' before; with two points (j = 1) plinepts ends as x0, y0, z0, x1, y1, z1.
        If j > 0 Then
            For i = 0 To j

                ' Each ReDim Preserve grows the array by one slot and keeps earlier values; d2
                ' always holds the next free index.
                ReDim Preserve plinepts(d2)
                plinepts(d2) = EntDefPTs(0, i)
                d2 = d2 + 1

                ReDim Preserve plinepts(d2)
                plinepts(d2) = EntDefPTs(1, i)
                d2 = d2 + 1

                ReDim Preserve plinepts(d2)
                plinepts(d2) = EntDefPTs(2, i)
                d2 = d2 + 1

            Next i
        End If
        ' Returns 1 on every path, so the result carries no status.
        Return 1
    End Function

#End Region

#Region "General Routines - Formatters"


    Function Format2DMS(ByRef dbAng As Double, ByRef iPrec As Integer) As String
        'Purpose:   Formats dbAng into string ddmmss.sss
        'Input:     dbAng = angle in decimal degrees
        '           iPrec = units precision
        'Output:    Returns formatted string    
        Dim dbDec As String
        Dim dbEnc As String
        Dim dbD As Short
        Dim dbM As Short
        Dim dbS As Double
        Dim Dms As String

        ' The sign is saved here because dbAng is made absolute below; since dbAng is ByRef, the
        ' caller's variable is also left positive.
        If dbAng < 0.0 Then
            Dms = "-"
        Else
            Dms = ""
        End If

        dbDec = """"
        dbEnc = "'"

        ' Any error jumps to L0, which returns the plain decimal value with one decimal place.
        On Error GoTo L0

        'cut away minus sign if present
        dbAng = System.Math.Abs(dbAng)
        'convert decimal degrees to ddmmss.sss format
        dbD = CShort(Fix(dbAng))
        ' Example: 30.5125 gives D = 30, M = Fix(30.75) = 30, S = (30.75 - 30) * 60 = 45.
        dbM = CShort(Fix((dbAng - dbD) * 60))
        dbS = ((dbAng - dbD) * 60 - dbM) * 60
        'An Enhancement? to 004a. This will deal with instances where seconds are > 60 and up 0 minutes
        'example 179.99999999469677
        If CDbl(Format(dbM, "0#")) > 59.0# Then
            dbD = dbD + CDbl(1)
            dbM = CDbl(0)
        End If
        ' Seconds that round to 60, such as 59.7, are reset to 0 and carried into minutes. Minutes
        ' are checked again below because this carry can push them to 60.
        If CDbl(Format(dbS, "0#")) > 59.0# Then
            dbM = dbM + CDbl(1)
            dbS = CDbl(0)
        End If
        If CDbl(Format(dbM, "0#")) > 59.0# Then
            dbD = dbD + CDbl(1)
            dbM = CDbl(0)
        End If

        'end of 004

        'format output as ddmmss.sss
        'dbD and dbM are short and have to be converted to integers
        Select Case iPrec
            ' Precision 0 shows degrees only, 1 adds minutes and 2 adds whole seconds. Precisions
            ' 3, 4 and 5 give one, two and three second decimals, 6 gives five, and any other
            ' value gives four.
            Case 0
                Format2DMS = Dms & CInt(dbD) & Chr(176)
            Case 1
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc
            Case 2
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(Fix(dbS), "00") & dbDec
            Case 3
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(dbS, "00.0") & dbDec
            Case 4
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(dbS, "00.00") & dbDec
            Case 5
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(dbS, "00.000") & dbDec
            Case 6
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(dbS, "00.00000") & dbDec
            Case Else
                Format2DMS = Dms & CInt(dbD) & Chr(176) & Format(dbM, "00") & dbEnc & Format(dbS, "00.0000") & dbDec
        End Select
        Exit Function

L0:
        Format2DMS = Format(dbAng, "00.0")

    End Function

    Public Function ScanLinearEvents(matCat As String)
        Dim RSet As New Recordset
        Dim RSet2 As New Recordset
        Dim qstring As String
        Dim handle As String
        Dim EType As String
        Dim retBool As Boolean

        Dim myUser As New ClsUserInput

        Try
            ' A State of 0 means closed, so the connection is opened only when needed.
            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB) 'open connection
            End If

            'open the current alignment record
            qstring = "select [handle], [EType], [useSlope] from [alignment] WHERE [aid] = " & alignID
            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB) 'open connection
            End If
            RSet.Open(qstring, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' Reads the first matching row; if no alignment has this aid, the access fails and
            ' control goes to the Catch block.
            handle = RSet("Handle").Value

            ' A null EType falls back to "AcDb2dPolyline".
            If IsDBNull(RSet.Fields("EType").Value) Then
                EType = "AcDb2dPolyline"
            Else
                EType = RSet.Fields("EType").Value
            End If

            retBool = RSet.Fields("UseSlope").Value
            RSet.Close()

            Dim qstring2 As String
            ' Single quotes are doubled so the category fits inside the SQL string literal.
            qstring2 = "Select [MatKey] from [MatDesc] where [MatCategory] = '" & Replace(matCat, "'", "''") & "'"
            RSet2.Open(qstring2, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If RSet2.RecordCount > 0 Then
                RSet2.MoveFirst()
                Do While Not RSet2.EOF
                    ' Old material data for this key is deleted before layers are reloaded and the
                    ' scan runs, and the alignment's UseSlope flag picks the scan mode.
                    DeleteXMaterial(alignID, RSet2.Fields(0).Value)
                    readXLayers(False, False)

                    If retBool = True Then
                        ScanXLinear(handle, RSet2.Fields(0).Value, True)
                    Else
                        ScanXLinear(handle, RSet2.Fields(0).Value, False)
                    End If
                    RSet2.MoveNext()
                Loop
            End If
            RSet2.Close()
            Dim retval As Boolean
            retval = True

            MsgBox("Scan successful!", MsgBoxStyle.Information, "Scan Linear Events")
        Catch ex As Exception
            ' Recordsets are closed only when their state has the open bit set, so closing one
            ' that never opened raises no error.
            If (RSet.State And ObjectStateEnum.adStateOpen) <> 0 Then RSet.Close()
            If (RSet2.State And ObjectStateEnum.adStateOpen) <> 0 Then RSet2.Close()
            MsgBox("Error in Scan Linear Events!", MsgBoxStyle.Critical, "Scan Linear Events")
        End Try

    End Function

#End Region

End Class
