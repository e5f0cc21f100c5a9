' Erases drawing entities carrying extended data for a given application name. One routine scans
' model space and matches a stored index against alignID, the other scans paper space and matches
' a caller-supplied index. Both walk from the last item down, so an erase never shifts positions
' still to visit.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw
    Dim glbu1 As New glbUtils
    Dim aligndir As Boolean = True
    Dim XDataType() As Short
    Dim XDataValue() As Object

    Sub DeleteTextLineInsertModelspace(ByRef appnm As String)
        Try
            Dim zData As Object
            Dim zType As Object
            Dim AcadObj As AcadObject
            Dim ModelSpace As AcadModelSpace
            ModelSpace = ThisDrawing.ModelSpace
            For k = (ModelSpace.Count - 1) To 0 Step -1
                AcadObj = ModelSpace.Item(k)
                Err.Clear()
                AcadObj.GetXData(appnm, zType, zData)
                If Not (zData Is Nothing) And Not (zType Is Nothing) Then
                    ' The third xdata value must equal alignID, and the first must be appnm or one
                    ' of two fixed names.
                    If CInt(zData(2)) = alignID And (zData(0) = appnm Or (zData(0) = "ALIGNDB_CLREP092703" Or zData(0) = "ALIGNDB_SYMBOL041015")) Then 'check for index
                        AcadObj.Erase()
                    End If
                End If
                AcadObj = Nothing
            Next k
        Catch ex As Exception
        End Try
    End Sub

    Function DeleteTextLineInsert(ByRef appnm As String, ByRef i As Integer) As Integer
        ' Failing calls, such as reading xdata from an untagged entity, are skipped.
        On Error Resume Next
        ' Rebinds ThisDrawing to the active document before reading paper space.
        ThisDrawing = Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()

        Dim zData As Object
        Dim zType As Object
        Dim AcadObj As AcadObject
        Dim PaperSpace As AcadPaperSpace
        PaperSpace = ThisDrawing.PaperSpace
        For k = (PaperSpace.Count - 1) To 0 Step -1
            AcadObj = PaperSpace.Item(k)
            Err.Clear()
            AcadObj.GetXData(appnm, zType, zData)
            If Not (zData Is Nothing) And Not (zType Is Nothing) Then
                Dim isMatch As Boolean = False
                ' With i = 3, an entity whose zData(3) is 3 and whose zData(0) is appnm is erased.
                isMatch = (CInt(zData(3)) = i And zData(0) = appnm)
                If isMatch Then 'check for index
                    AcadObj.Erase()
                End If
            End If
            AcadObj = Nothing
        Next k
    End Function
End Class
