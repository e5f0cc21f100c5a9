''' <summary>
''' Helpers for connection strings and point arrays. The two name getters split on semicolons and
''' return the value of the first SERVER= or DATABASE= part, upper-cased, or an empty string if
''' there is none. The Convert functions read a 2-D array whose first index picks the coordinate and
''' whose second picks the point, append the coordinates in order into plinepts, and return it.
''' </summary>
Public Class Bsd_Utilities
    ''' <summary>
    ''' The match ignores case but the whole result is upper-cased, so "Server=abc;Database=x" gives
    ''' "ABC".
    ''' </summary>
    Public Shared Function GetServerName(ByVal constr As String) As String
        Dim arr As String() = constr.Split(";")
        For Each i As String In arr
            If i.ToUpper.Contains("SERVER=") Then Return i.ToUpper.Replace("SERVER=", "")
        Next
        Return ""
    End Function
    Public Shared Function GetDataBaseName(ByVal constr As String) As String
        Dim arr As String() = constr.Split(";")
        For Each i As String In arr
            If i.ToUpper.Contains("DATABASE=") Then Return i.ToUpper.Replace("DATABASE=", "")
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Points become flat x,y pairs: three points give six values, x0,y0,x1,y1,x2,y2. With an upper
    ''' bound of 0 (a single point) the loop is skipped and plinepts is returned as it stands.
    ''' </summary>
    Function ConvertAll(ByVal alignPTs(,) As Double)
        Dim UAlign As Long = 0
        Dim k As Long = 0
        Dim j As Long = 0
        UAlign = UBound(alignPTs, 2) 'total pts
        k = 0 '1st pt

        If UAlign > 0 Then
            For j = 0 To UAlign
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(0, j) 'x coord
                k = k + 1
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(1, j) 'y coord
                k = k + 1
            Next
        End If
        Return plinepts
    End Function
    ''' <summary>
    ''' Same walk as ConvertAll but emits x,y,z triples, so three points give nine values.
    ''' </summary>
    Function ConvertAll3D(ByVal alignPTs(,) As Double)
        Dim UAlign As Long = UBound(alignPTs, 2) 'total pts
        Dim k As Long = 0 '1st pt
        Dim j As Long
        If UAlign > 0 Then
            For j = 0 To UAlign
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(0, j) 'x coord
                k = k + 1
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(1, j) 'y coord
                k = k + 1
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(2, j) 'z coord
                k = k + 1
            Next
        End If
        Return plinepts
    End Function
    ''' <summary>
    ''' Returns x,y pairs exactly like ConvertAll, leaving the z coordinates out of plinepts.
    ''' </summary>
    Function ConvertAll3DTo2D(ByVal alignPTs(,) As Double)
        Dim UAlign As Long = UBound(alignPTs, 2) 'total pts
        Dim k As Long = 0 '1st pt
        Dim j As Long
        Dim zarr() As Double
        Dim l As Long = 0
        If UAlign > 0 Then
            For j = 0 To UAlign
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(0, j) 'x coord
                k = k + 1
                ReDim Preserve plinepts(k)
                plinepts(k) = alignPTs(1, j) 'y coord
                k = k + 1
                ReDim Preserve zarr(l)
                zarr(l) = alignPTs(2, j) 'z coord
                l = l + 1
            Next
        End If
        Return plinepts
    End Function
End Class
