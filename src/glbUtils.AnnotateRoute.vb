' Loads symbol definitions from a database into a shared array, erases drawing entities of a given
' type that carry xdata under a named application, and draws text labels along an alignment.
' readCodes_Symbols joins the Code and Symbol tables at the path in DwgDB and fills AllSymbols
' with one column per code. DeleteSymbols works through the COM interop drawing in ThisDrawing and
' a temporary selection set named SS1. AnnotateRoute reads alignment points from the shared
' alignPTs array and label settings from US. It prepares a text style and layer, then draws one or
' two labels per segment, passing every DrawText call an xdata buffer holding DwgDB and alignID.
Imports ADODB
Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Security.Cryptography
Imports System.Drawing.Color
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.GraphicsInterface.Polyline
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class glbUtils
#Region "Symbol Save/Retreive"
#Region "Read Codes and Symbol Save"
    ''' <summary>
    ''' Returns 1 once AllSymbols holds every code row (SymID 1 excluded, ordered by Code), or 0
    ''' when any ADO call raises an error. Rows 0 to 8 of each column hold code, path, name, layer,
    ''' color, description, text, text layer and length.
    ''' </summary>
    Public Function readCodes_Symbols() As Integer
        On Error GoTo DbErrorHandler

        Dim sqlQuery As String
        Dim i As Object
        Dim DbaseConn As New ADODB.Connection
        Dim rs As New ADODB.Recordset

        sqlQuery = "select [Code].[Code], [Symbol].[Sym_Path], [Symbol].[Sym_Name], [Symbol].[Sym_Layer], " &
        "[Symbol].[Sym_Color], [Symbol].[Sym_Desc], [Symbol].[Sym_Text], [Symbol].[Sym_TextLay], [Symbol].[Sym_Len] " &
        " from [Symbol], [Code] where [Code].[SymID] = [Symbol].[SymID] and  [Code].[SymID] <> 1" &
        " order by [Code].[Code]"

        ' Resetting to a single empty column drops any table left by an earlier call before rows
        ' are added.
        ReDim AllSymbols(8, 0)

        'open the recodset
        If DbaseConn.State = ObjectStateEnum.adStateClosed Then DbaseConn.Open(DwgDB)
        ' ADO cursor type 1 is keyset and lock type 3 is optimistic.
        rs.Open(sqlQuery, DbaseConn, 1, 3)

        i = 0
        With rs
            ' MoveFirst raises an error on an empty result, so a query with no rows returns 0
            ' through the handler and leaves AllSymbols as one empty column.
            .MoveFirst()
            Do While Not .EOF

                ' ReDim Preserve can only grow the last dimension, which is why records are
                ' columns. The third row (i = 2) makes the array 9 by 3.
                ReDim Preserve AllSymbols(8, i)
                AllSymbols(0, i) = .Fields("Code").Value
                AllSymbols(1, i) = .Fields("Sym_Path").Value
                AllSymbols(2, i) = .Fields("Sym_Name").Value
                AllSymbols(3, i) = .Fields("Sym_Layer").Value
                AllSymbols(4, i) = .Fields("Sym_Color").Value
                AllSymbols(5, i) = .Fields("Sym_Desc").Value

                ' Null text becomes an empty string, while a null text layer or length below
                ' becomes the string "0".
                If Not IsDBNull(.Fields("Sym_Text").Value) Then
                    AllSymbols(6, i) = .Fields("Sym_Text").Value
                Else
                    AllSymbols(6, i) = ""
                End If
                If Not IsDBNull(.Fields("Sym_TextLay").Value) Then
                    AllSymbols(7, i) = .Fields("Sym_TextLay").Value
                Else
                    AllSymbols(7, i) = "0"
                End If
                If Not IsDBNull(.Fields("Sym_Len").Value) Then
                    AllSymbols(8, i) = .Fields("Sym_Len").Value
                Else
                    AllSymbols(8, i) = "0"
                End If

                .MoveNext()
                i = i + 1
            Loop
            .Close()
        End With

        If DbaseConn.State = ObjectStateEnum.adStateOpen Then DbaseConn.Close()
        rs = Nothing
        DbaseConn = Nothing

        Return 1
DbErrorHandler: 'error
        ' Rows read before the failure stay in AllSymbols.
        If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        If DbaseConn.State = ObjectStateEnum.adStateOpen Then DbaseConn.Close()
        Return 0
    End Function
#End Region
#End Region

#Region "Delete Symbols from Drawing"
    Public Function DeleteSymbols(ByRef appnm As String, Optional ByRef EntityType As String = "INSERT") As Integer
        Dim SaveObj, SetObj
        Dim SelectObjType(0) As Short
        Dim SelectObjValue(0) As Object
        Dim selSet
        Dim ent
        Dim tmppath, tmpcode As Object

        'build the drawing object
        Try
            ' Throws when no document is active; the user is told and the function ends without
            ' selecting anything.
            ThisDrawing = CType(Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)
        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbInformation, "Information")
            GoTo changeError
        End Try

        Try

            ' Add throws when a set named SS1 is left over; that set is deleted and added again.
            Try
                selSet = ThisDrawing.SelectionSets.Add("SS1")
            Catch
                ThisDrawing.SelectionSets.Item("SS1").Delete()
                selSet = ThisDrawing.SelectionSets.Add("SS1")
            End Try

            ' DXF group code 0 filters on entity type, so the default "INSERT" selects only block
            ' references.
            SelectObjType(0) = 0
            SelectObjValue(0) = EntityType

            SaveObj = SelectObjType
            SetObj = SelectObjValue
            ' acSelectionSetAll takes matching entities from the whole drawing rather than asking
            ' the user to pick.
            selSet.Select(AcSelect.acSelectionSetAll, , , SaveObj, SetObj)

            For Each ent In selSet
                ' An entity with no xdata under appnm leaves tmppath Nothing, so it is kept; only
                ' tagged entities are erased.
                ent.GetXData(appnm, tmppath, tmpcode)

                If tmppath IsNot Nothing Then
                    ent.Erase()
                End If
            Next
        Catch ex As System.Exception
        Finally
            ' Deleting SS1 on every path lets the next call's Add succeed without reaching the
            ' fallback branch.
            ThisDrawing.SelectionSets.Item("SS1").Delete()
        End Try
changeError:
    End Function
#End Region

#Region "AnnotateRoute"

    ''' <summary>
    ''' Returns False when there are no segments or when style or layer setup fails or is declined,
    ''' and also when an exception is raised. alignPTs rows 0 and 1 hold X and Y, and row 3 is a
    ''' flag tested when only displayed PIs are wanted.
    ''' </summary>
    Public Function AnnotateRoute() As Boolean
        Dim maxPoint As Integer = UBound(alignPTs, 2)
        ' An upper bound of 0 means a single point and so no segment to label.
        If maxPoint = 0 Then
            Write_Error_Log("No alignment information retrieved - cannot annotate.", 0, 0)
            Return False
        End If
        Dim Success As Boolean = True

        Dim xrecData As New ResultBuffer
        ' The application name must be registered before xdata using it is written, which the call
        ' inside the lock does.
        xrecData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "ALIGNDB_ANNO092703"))
        xrecData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DwgDB)) ' db path
        xrecData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, alignID))
        Try
            ' An early Return False inside this Using still runs the Finally below, so the xdata
            ' buffer is disposed on those paths too.
            Using lock As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                AddRegAppTableRec("ALIGNDB_ANNO092703")
                Dim annoType = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "AnnoType", AnnotationType.BearingOverDistance, "<DEFAULT>", "<NA>"), AnnotationType)
                Dim dP = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "BearingPrec", 0, "<DEFAULT>", "<NA>"), Integer)
                Dim distP = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "DistancePrec", 0, "<DEFAULT>", "<NA>"), Integer)
                Dim distFrmt As String = "####0"
                If distP > 0 Then
                    ' With distP = 2 the format becomes "####0.00", and for feet (ProjUnits 0)
                    ' "####0.00'", so 123.456 prints as 123.46'.
                    distFrmt = distFrmt & "." & "".PadRight(distP, "0"c)
                End If
                If ProjUnits = 0 Then 'feet
                    distFrmt = distFrmt & "'"
                End If

                Dim incSpaces = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "IncBearingSpaces", True, "<DEFAULT>", "<NA>"), Boolean)
                Dim leftToRightText = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "LeftToRight", True, "<DEFAULT>", "<NA>"), Boolean)
                Dim onlyDisplayPIs = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "OnlyDisplayedPIs", False, "<DEFAULT>", "<NA>"), Boolean)
                Dim piPrefix As String = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "PIprefix", "PI", "<DEFAULT>", "<NA>"), String)
                Dim sF As Double = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "ScaleFactor", 20, "<DEFAULT>", "<NA>"), Double)
                Dim tsID = CType(US.GetSettings("AlignmentDB", "RouteAnnot", "TextStyleID", -1, "<DEFAULT>", "<NA>"), Integer)

                Dim txtS = GetTextStyle(tsID)
                ' A Nothing result from style creation aborts before any text is drawn.
                If BSD_Acad_Utilities.CreateTextStyle(txtS, sF, True) = Nothing Then
                    Write_Error_Log("Error creating text style for Annotation. TextStyleName: " & txtS.Name, 0, 0)
                    Return False
                End If
                Dim tl = CreateLayer(txtS.Layer, txtS.Color, "Continuous")
                If tl Is Nothing Then
                    Write_Error_Log("Error creating text layer '" & txtS.Layer & "' for Annotation. TextStyleName: " & txtS.Name, 0, 0)
                    Return False
                End If
                ' The user decides whether the layer is made editable. Declining, or a failed
                ' state change, ends the run with nothing drawn.
                If tl.IsFrozen OrElse tl.IsLocked OrElse tl.IsOff Then
                    Dim rslt As DialogResult = MessageBox.Show("Layer '" & txtS.Layer & "' is frozen, locked, or off." & vbCrLf & vbCrLf &
                                                               "Would you like to make it editable now?", "Layer unavailable...",
                                                               MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If rslt = DialogResult.Yes Then
                        If Not EditLayerState(tl.ObjectId, LayerLockType.None) Then
                            Write_Error_Log("Unable to unlock/unfreeze/turn on layer '" & txtS.Layer & "'.", 0, 0)
                            Return False
                        End If
                    Else 'no
                        Return False
                    End If
                End If
                ' Offset plus height, scaled, is the distance of each label from the segment.
                ' Offset 0.05 and height 0.1 with sF 20 give 3 drawing units.
                Dim offS = (CType(txtS.Offset, Double) + CType(txtS.Height, Double)) * sF
                Dim angle As Double = 0
                Dim angle2 As Double = 0
                Dim dis As Double = 0
                Dim bsln As Point3d, ctr As Point3d, eP1 As Point3d, p1 As Point3d, p2 As Point3d
                Dim bStr As String = ""
                Dim dStr As String = ""
                Dim just As AttachmentPoint = GetAcadTextAlignment(txtS.Just, AttachmentPoint.BottomLeft)
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' The loop stops one short of the last point because each label spans point n and
                ' point n + 1.
                For n = 0 To maxPoint - 1
                    ' Number labels skip n = 0, so the first point never gets a number. With the
                    ' PI filter on, points whose row 3 flag is 0 are skipped.
                    If (onlyDisplayPIs AndAlso alignPTs(3, n) = 0) OrElse (annoType = AnnotationType.Number AndAlso n = 0) Then GoTo nextNum
                    bsln = New Point3d(alignPTs(0, n), alignPTs(1, n), 0)
                    eP1 = New Point3d(alignPTs(0, n + 1), alignPTs(1, n + 1), 0)
                    dis = Dis2D(bsln.X, bsln.Y, eP1.X, eP1.Y)
                    ' The angle comes back in degrees, which the 90/270 test relies on before
                    ' conversion to radians.
                    angle = BSD_Acad_Utilities.AngleFromXAxis(bsln, eP1, True)
                    angle2 = angle
                    ' Directions in (90, 270] are turned by 180 degrees so text does not read
                    ' upside down. For example, 135 becomes 315. The unflipped angle is kept for
                    ' the midpoint and the bearing text.
                    If angle > 90 AndAlso angle <= 270 Then
                        angle2 = angle + 180
                    End If
                    angle = D2R(angle)
                    angle2 = D2R(angle2)
                    ' ctr is the segment midpoint, half the length along the true direction.
                    ctr = BSD_Acad_Utilities.PolarPoint(bsln, angle, 0.5 * dis)
                    ' p1 and p2 sit on opposite sides of the segment at offS, perpendicular to the
                    ' text direction. The setting chooses which side gets the first line.
                    If leftToRightText Then
                        p1 = BSD_Acad_Utilities.PolarPoint(ctr, angle2 + D2R(90), offS)
                        p2 = BSD_Acad_Utilities.PolarPoint(ctr, angle2 - D2R(90), offS)
                    Else 'right to left
                        p1 = BSD_Acad_Utilities.PolarPoint(ctr, angle2 - D2R(90), offS)
                        p2 = BSD_Acad_Utilities.PolarPoint(ctr, angle2 + D2R(90), offS)
                    End If
                    ' The bearing uses the true segment direction, not the flipped text angle.
                    bStr = FormatSurveyAngletoStr(angle, dP, incSpaces)
                    dStr = Format(dis, distFrmt)
                    Select Case annoType
                        Case AnnotationType.BearingOverDistance
                            BSD_Acad_Utilities.DrawText(p1, bStr, True, txtS, sF, xrecData, angle2, just)
                            BSD_Acad_Utilities.DrawText(p2, dStr, True, txtS, sF, xrecData, angle2, just)
                        Case AnnotationType.DistanceOverBearing
                            BSD_Acad_Utilities.DrawText(p1, dStr, True, txtS, sF, xrecData, angle2, just)
                            BSD_Acad_Utilities.DrawText(p2, bStr, True, txtS, sF, xrecData, angle2, just)
                        Case AnnotationType.BearingThenDistance
                            ' Single-line types use only p1, so p2 is unused for them.
                            BSD_Acad_Utilities.DrawText(p1, bStr & " " & dStr, True, txtS, sF, xrecData, angle2, just)
                        Case AnnotationType.DistanceThenBearing
                            BSD_Acad_Utilities.DrawText(p1, dStr & " " & bStr, True, txtS, sF, xrecData, angle2, just)
                        Case AnnotationType.BearingOnly
                            BSD_Acad_Utilities.DrawText(p1, bStr, True, txtS, sF, xrecData, angle2, just)
                        Case AnnotationType.Number
                            ' Number labels sit offS straight up (+Y) from the segment's start
                            ' point, unrotated, reading as the prefix plus index, such as "PI3".
                            bsln = BSD_Acad_Utilities.PolarPoint(bsln, D2R(90), offS)
                            BSD_Acad_Utilities.DrawText(bsln, piPrefix & CType(n, String), True, txtS, sF, xrecData, 0, just)
                        Case Else
                            'nothing
                    End Select
nextNum:
                Next
            End Using
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Update Annotate Route labels sucessfully!", MsgBoxStyle.ApplicationModal, "Annotate Alignment")
        Catch ex As System.Exception
            Success = False
            ' Under a debugger the error breaks into it instead of being logged.
            If System.Diagnostics.Debugger.IsAttached() Then System.Diagnostics.Debugger.Break Else Write_Error_Log("Error annotating alignment. Error info: " & ex.Message, 0, 0)
        Finally
            xrecData.Dispose()
            xrecData = Nothing
            ' The shared globalDbs connection is closed, if open, whatever the outcome, although
            ' this function never opens it.
            If globalDbs.State = ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
        End Try

        Return Success

    End Function
#End Region


End Class
