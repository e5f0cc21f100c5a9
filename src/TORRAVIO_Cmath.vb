Public Class TORRAVIO_Cmath
    Public Const PI As Double = 3.14159265358979
    Public Const Two_PI As Double = 6.28318530717958
    Public Const Half_PI As Double = PI / 2.0
    Public Shared Function Dis2D(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Double
        Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
    End Function
    Public Shared Function Dis3D(ByRef X1 As Double, ByRef Y1 As Double, ByRef Z1 As Double, ByRef X2 As Double, ByRef Y2 As Double, ByRef Z2 As Double) As Double
        Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2 + (Z2 - Z1) ^ 2)
    End Function
    ''' <summary>
    ''' The angle is normalised first, so D2R(370) equals D2R(10).
    ''' </summary>
    Public Shared Function D2R(ByRef Ang As Double) As Double
        Return FixAngle(Ang, 360.0) / 180.0 * PI
    End Function
    Public Shared Function R2D(ByRef Ang As Double) As Double
        Return FixAngle(Ang, Two_PI) * 180.0 / PI
    End Function
    ''' <summary>
    ''' Fix truncates toward zero, so the result keeps the sign of Ang and lies strictly between
    ''' -Radix and Radix. With Radix 360, 725 gives 5 and -370 gives -10.
    ''' </summary>
    Private Shared Function FixAngle(ByRef Ang As Double, ByRef Radix As Double) As Double
        Return Ang - Fix(Ang / Radix) * Radix
    End Function
    ''' <summary>
    ''' Returns Ang1 - Ang2, shifted by one full turn when its size exceeds half a turn. In degrees,
    ''' 350 and 10 give 340, which becomes -20.
    ''' </summary>
    Public Shared Function CalcDelta(ByVal Ang1 As Double, ByVal Ang2 As Double, Optional IsDegree As Boolean = False) As Double

        If IsDegree = True Then
            Return R2D(CalcDelta(D2R(Ang1), D2R(Ang2), False))
        Else
            Dim Delta As Double = FixAngle(FixAngle(Ang1, Two_PI) - FixAngle(Ang2, Two_PI), Two_PI)
            Return Delta - IIf(Math.Abs(Delta) > PI, Math.Sign(Delta) * Two_PI, 0.0)
        End If

    End Function


    ''' <summary>
    ''' Y is Y1 - Y2, so it is positive when the second point has the smaller Y. Results lie in
    ''' (-PI/2, PI/2) for Y &gt; 0 and in (PI/2, 3PI/2) for Y &lt; 0. (0,0) to (1,-1) gives Atan(1)
    ''' = PI/4. When Y1 = Y2 the result is PI/2 for X &gt; 0, 3PI/2 for X &lt; 0 and 0 when the points coincide.
    ''' </summary>
    Public Shared Function FindAngle(ByVal intX1 As Double, ByVal intY1 As Double, ByVal intX2 As Double, ByVal intY2 As Double) As Double
        Dim X As Double = intX2 - intX1
        Dim Y As Double = intY1 - intY2

        If Y > 0 Then
            FindAngle = Math.Atan(X / Y)
        End If

        If Y < 0 Then
            FindAngle = Math.Atan(X / Y) + PI
        End If

        If Y = 0 AndAlso X <> 0 Then
            FindAngle = If(X > 0, Half_PI, 3.0 * Half_PI)
        End If
    End Function

End Class
