' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Geometry (points, vectors, matrices, curves in 2d).
Namespace Autodesk.AutoCAD.Geometry

    Public Class Tolerance
        Public Shared ReadOnly Property [Global] As New Tolerance(0.0000000001, 0.0000000001)
        Public ReadOnly Property EqualPoint As Double
        Public ReadOnly Property EqualVector As Double
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector : Me.EqualPoint = equalPoint
        End Sub
    End Class

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared ReadOnly Property XAxis As Vector2d = New Vector2d(1, 0)
        Public Shared ReadOnly Property YAxis As Vector2d = New Vector2d(0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property
        ''' <summary>Angle from the X axis, 0..2pi.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(Y, X)
                If a < 0 Then a += 2 * Math.PI
                Return a
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector2d(X / l, Y / l)
        End Function
        Public Function GetAngleTo(v As Vector2d) As Double
            Dim d = (X * v.X + Y * v.Y) / (Length * v.Length)
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, d)))
        End Function
        Public Function DotProduct(v As Vector2d) As Double
            Return X * v.X + Y * v.Y
        End Function
        Public Function GetPerpendicularVector() As Vector2d
            Return New Vector2d(-Y, X)
        End Function
        Public Function RotateBy(angle As Double) As Vector2d
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            Return New Vector2d(X * c - Y * s, X * s + Y * c)
        End Function
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function
        Public Function Negate() As Vector2d
            Return New Vector2d(-X, -Y)
        End Function
        Public Shared Operator *(v As Vector2d, d As Double) As Vector2d
            Return New Vector2d(v.X * d, v.Y * d)
        End Operator
        Public Shared Operator *(d As Double, v As Vector2d) As Vector2d
            Return New Vector2d(v.X * d, v.Y * d)
        End Operator
        Public Shared Operator /(v As Vector2d, d As Double) As Vector2d
            Return New Vector2d(v.X / d, v.Y / d)
        End Operator
        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X + b.X, a.Y + b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d) As Vector2d
            Return New Vector2d(-a.X, -a.Y)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Fmt(X) & "," & Fmt(Y) & ")"
        End Function
        Friend Shared Function Fmt(d As Double) As String
            Return d.ToString("0.########", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Sub New(xy As Double())
            Me.X = xy(0) : Me.Y = xy(1)
        End Sub
        Public Shared ReadOnly Property Origin As Point2d = New Point2d(0, 0)
        Default Public ReadOnly Property Item(i As Integer) As Double
            Get
                Return If(i = 0, X, Y)
            End Get
        End Property
        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.X - X, p.Y - Y)
        End Function
        Public Function GetDistanceTo(p As Point2d) As Double
            Return GetVectorTo(p).Length
        End Function
        Public Function GetAsVector() As Vector2d
            Return New Vector2d(X, Y)
        End Function
        Public Function DivideBy(d As Double) As Point2d
            Return New Point2d(X / d, Y / d)
        End Function
        Public Function MultiplyBy(d As Double) As Point2d
            Return New Point2d(X * d, Y * d)
        End Function
        Public Function Add(v As Vector2d) As Point2d
            Return Me + v
        End Function
        Public Function RotateBy(angle As Double, center As Point2d) As Point2d
            Return center + center.GetVectorTo(Me).RotateBy(angle)
        End Function
        Public Function IsEqualTo(p As Point2d) As Boolean
            Return GetDistanceTo(p) <= Tolerance.Global.EqualPoint
        End Function
        Public Function IsEqualTo(p As Point2d, tol As Tolerance) As Boolean
            Return GetDistanceTo(p) <= tol.EqualPoint
        End Function
        Public Function ToArray() As Double()
            Return {X, Y}
        End Function
        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X + v.X, p.Y + v.Y)
        End Operator
        Public Shared Operator -(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X - v.X, p.Y - v.Y)
        End Operator
        Public Shared Operator -(a As Point2d, b As Point2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator *(p As Point2d, d As Double) As Point2d
            Return New Point2d(p.X * d, p.Y * d)
        End Operator
        Public Shared Operator *(d As Double, p As Point2d) As Point2d
            Return New Point2d(p.X * d, p.Y * d)
        End Operator
        Public Shared Operator /(p As Point2d, d As Double) As Point2d
            Return New Point2d(p.X / d, p.Y / d)
        End Operator
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Vector2d.Fmt(X) & "," & Vector2d.Fmt(Y) & ")"
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.X = xyz(0) : Me.Y = xyz(1) : Me.Z = If(xyz.Length > 2, xyz(2), 0)
        End Sub
        Public Shared ReadOnly Property XAxis As Vector3d = New Vector3d(1, 0, 0)
        Public Shared ReadOnly Property YAxis As Vector3d = New Vector3d(0, 1, 0)
        Public Shared ReadOnly Property ZAxis As Vector3d = New Vector3d(0, 0, 1)
        Default Public ReadOnly Property Item(i As Integer) As Double
            Get
                Return If(i = 0, X, If(i = 1, Y, Z))
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector3d(X / l, Y / l, Z / l)
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function GetAngleTo(v As Vector3d) As Double
            Dim d = DotProduct(v) / (Length * v.Length)
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, d)))
        End Function
        Public Function GetAngleTo(v As Vector3d, reference As Vector3d) As Double
            Dim a = GetAngleTo(v)
            If CrossProduct(v).DotProduct(reference) < 0 Then a = 2 * Math.PI - a
            Return a
        End Function
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function
        Public Function IsParallelTo(v As Vector3d) As Boolean
            Return CrossProduct(v).Length <= 0.000000001 * Length * v.Length
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-X, -Y, -Z)
        End Function
        Public Function MultiplyBy(d As Double) As Vector3d
            Return Me * d
        End Function
        Public Function DivideBy(d As Double) As Vector3d
            Return New Vector3d(X / d, Y / d, Z / d)
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return m.ApplyVector(Me)
        End Function
        Public Function GetPerpendicularVector() As Vector3d
            If Math.Abs(X) < 1.0 / 64 AndAlso Math.Abs(Y) < 1.0 / 64 Then Return YAxis.CrossProduct(Me).GetNormal()
            Return ZAxis.CrossProduct(Me).GetNormal()
        End Function
        ''' <summary>
        ''' The plane argument is ignored and Z is dropped, so the result is always the world X and
        ''' Y components. AutoCAD's Convert2d instead expresses the vector in the plane's own
        ''' coordinate system.
        ''' </summary>
        Public Function Convert2d(p As Plane) As Vector2d
            Return New Vector2d(X, Y)
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        Public Shared Operator *(v As Vector3d, d As Double) As Vector3d
            Return New Vector3d(v.X * d, v.Y * d, v.Z * d)
        End Operator
        Public Shared Operator *(d As Double, v As Vector3d) As Vector3d
            Return New Vector3d(v.X * d, v.Y * d, v.Z * d)
        End Operator
        Public Shared Operator /(v As Vector3d, d As Double) As Vector3d
            Return New Vector3d(v.X / d, v.Y / d, v.Z / d)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a.X, -a.Y, -a.Z)
        End Operator
        Public Shared Operator *(m As Matrix3d, v As Vector3d) As Vector3d
            Return m.ApplyVector(v)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Vector2d.Fmt(X) & "," & Vector2d.Fmt(Y) & "," & Vector2d.Fmt(Z) & ")"
        End Function
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.X = xyz(0) : Me.Y = xyz(1) : Me.Z = If(xyz.Length > 2, xyz(2), 0)
        End Sub
        Public Shared ReadOnly Property Origin As Point3d = New Point3d(0, 0, 0)
        Default Public ReadOnly Property Item(i As Integer) As Double
            Get
                Return If(i = 0, X, If(i = 1, Y, Z))
            End Get
        End Property
        Public ReadOnly Property Coordinate(i As Integer) As Double
            Get
                Return Item(i)
            End Get
        End Property
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function
        Public Function DistanceTo(p As Point3d) As Double
            Return GetVectorTo(p).Length
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return Me + v
        End Function
        Public Function Subtract(v As Vector3d) As Point3d
            Return Me - v
        End Function
        Public Function MultiplyBy(d As Double) As Point3d
            Return New Point3d(X * d, Y * d, Z * d)
        End Function
        Public Function DivideBy(d As Double) As Point3d
            Return New Point3d(X / d, Y / d, Z / d)
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.ApplyPoint(Me)
        End Function
        Public Function RotateBy(angle As Double, axis As Vector3d, center As Point3d) As Point3d
            Return TransformBy(Matrix3d.Rotation(angle, axis, center))
        End Function
        ''' <summary>
        ''' The plane argument is ignored and Z is dropped, so the result is always the world X and
        ''' Y of the point. AutoCAD's Convert2d instead gives the point's coordinates in the plane's
        ''' own coordinate system.
        ''' </summary>
        Public Function Convert2d(p As Plane) As Point2d
            Return New Point2d(X, Y)
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return DistanceTo(p) <= Tolerance.Global.EqualPoint
        End Function
        Public Function IsEqualTo(p As Point3d, tol As Tolerance) As Boolean
            Return DistanceTo(p) <= tol.EqualPoint
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator *(p As Point3d, d As Double) As Point3d
            Return New Point3d(p.X * d, p.Y * d, p.Z * d)
        End Operator
        Public Shared Operator *(d As Double, p As Point3d) As Point3d
            Return New Point3d(p.X * d, p.Y * d, p.Z * d)
        End Operator
        Public Shared Operator /(p As Point3d, d As Double) As Point3d
            Return New Point3d(p.X / d, p.Y / d, p.Z / d)
        End Operator
        Public Shared Operator *(m As Matrix3d, p As Point3d) As Point3d
            Return m.ApplyPoint(p)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Vector2d.Fmt(X) & "," & Vector2d.Fmt(Y) & "," & Vector2d.Fmt(Z) & ")"
        End Function
    End Structure

    Public Structure CoordinateSystem3d
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Xaxis As Vector3d
        Public ReadOnly Property Yaxis As Vector3d
        Public ReadOnly Property Zaxis As Vector3d
        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin : Me.Xaxis = xAxis : Me.Yaxis = yAxis
            Me.Zaxis = xAxis.CrossProduct(yAxis).GetNormal()
        End Sub
    End Structure

    ''' <summary>4x4 affine matrix, row-major, applied to column vectors.</summary>
    Public Structure Matrix3d
        Private _m As Double()
        Public Sub New(data As Double())
            _m = CType(data.Clone(), Double())
        End Sub
        Private ReadOnly Property M As Double()
            Get
                If _m Is Nothing Then _m = New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
                Return _m
            End Get
        End Property
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Double
            Get
                Return M(row * 4 + col)
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property
        Public Function ToArray() As Double()
            Return CType(M.Clone(), Double())
        End Function
        Friend Function ApplyPoint(p As Point3d) As Point3d
            Dim a = M
            Dim w = a(12) * p.X + a(13) * p.Y + a(14) * p.Z + a(15)
            If w = 0 Then w = 1
            Return New Point3d((a(0) * p.X + a(1) * p.Y + a(2) * p.Z + a(3)) / w,
                               (a(4) * p.X + a(5) * p.Y + a(6) * p.Z + a(7)) / w,
                               (a(8) * p.X + a(9) * p.Y + a(10) * p.Z + a(11)) / w)
        End Function
        Friend Function ApplyVector(v As Vector3d) As Vector3d
            Dim a = M
            Return New Vector3d(a(0) * v.X + a(1) * v.Y + a(2) * v.Z, a(4) * v.X + a(5) * v.Y + a(6) * v.Z, a(8) * v.X + a(9) * v.Y + a(10) * v.Z)
        End Function
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim x = a.M, y = b.M, r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    Dim s = 0.0
                    For k = 0 To 3
                        s += x(i * 4 + k) * y(k * 4 + j)
                    Next
                    r(i * 4 + j) = s
                Next
            Next
            Return New Matrix3d(r)
        End Operator
        ''' <summary>Returns leftSide * this.</summary>
        Public Function PreMultiplyBy(leftSide As Matrix3d) As Matrix3d
            Return leftSide * Me
        End Function
        ''' <summary>Returns this * rightSide.</summary>
        Public Function PostMultiplyBy(rightSide As Matrix3d) As Matrix3d
            Return Me * rightSide
        End Function
        Public Function Transpose() As Matrix3d
            Dim r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    r(i * 4 + j) = M(j * 4 + i)
                Next
            Next
            Return New Matrix3d(r)
        End Function
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For i = 0 To 3
                For j = 0 To 3
                    a(i, j) = M(i * 4 + j)
                Next
                a(i, i + 4) = 1
            Next
            For c = 0 To 3
                Dim piv = c
                For r = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(piv, c)) Then piv = r
                Next
                If Math.Abs(a(piv, c)) < 1.0E-300 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "singular matrix")
                If piv <> c Then
                    For j = 0 To 7
                        Dim t = a(c, j) : a(c, j) = a(piv, j) : a(piv, j) = t
                    Next
                End If
                Dim d = a(c, c)
                For j = 0 To 7
                    a(c, j) /= d
                Next
                For r = 0 To 3
                    If r <> c AndAlso a(r, c) <> 0 Then
                        Dim f = a(r, c)
                        For j = 0 To 7
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    res(i * 4 + j) = a(i, j + 4)
                Next
            Next
            Return New Matrix3d(res)
        End Function
        Public ReadOnly Property CoordinateSystem3d As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(ApplyPoint(Point3d.Origin), ApplyVector(Vector3d.XAxis), ApplyVector(Vector3d.YAxis))
            End Get
        End Property
        Public ReadOnly Property Translation As Vector3d
            Get
                Return New Vector3d(M(3), M(7), M(11))
            End Get
        End Property
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim s = scaleAll
            Return New Matrix3d(New Double() {s, 0, 0, center.X * (1 - s), 0, s, 0, center.Y * (1 - s), 0, 0, s, center.Z * (1 - s), 0, 0, 0, 1})
        End Function
        ''' <summary>Right-handed rotation by angle about axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal()
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r = New Double() {
                t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
                0, 0, 0, 1}
            Return Displacement(center.GetAsVector()) * New Matrix3d(r) * Displacement(-center.GetAsVector())
        End Function
        Public Shared Function Mirroring(line As Line3d) As Matrix3d
            Dim p = line.PointOnLine, d = line.Direction.GetNormal()
            Dim n = New Vector3d(-d.Y, d.X, 0)
            Dim r = New Double() {1 - 2 * n.X * n.X, -2 * n.X * n.Y, 0, 0, -2 * n.X * n.Y, 1 - 2 * n.Y * n.Y, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
            Return Displacement(p.GetAsVector()) * New Matrix3d(r) * Displacement(-p.GetAsVector())
        End Function
        ''' <summary>Maps plane coordinates (arbitrary axis algorithm) to world coordinates.</summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim n = normal.GetNormal()
            Dim ax = n.GetPerpendicularVector()
            Dim ay = n.CrossProduct(ax).GetNormal()
            Return New Matrix3d(New Double() {ax.X, ay.X, n.X, 0, ax.Y, ay.Y, n.Y, 0, ax.Z, ay.Z, n.Z, 0, 0, 0, 0, 1})
        End Function
        Public Shared Function PlaneToWorld(plane As Plane) As Matrix3d
            Return Displacement(plane.PointOnPlane.GetAsVector()) * PlaneToWorld(plane.Normal)
        End Function
        Public Shared Function WorldToPlane(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(normal).Inverse()
        End Function
        Public Shared Function WorldToPlane(plane As Plane) As Matrix3d
            Return PlaneToWorld(plane).Inverse()
        End Function
        Private Shared Function Frame(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return Frame(toOrigin, toXAxis, toYAxis, toZAxis) * Frame(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function
        Public Function IsEqualTo(other As Matrix3d) As Boolean
            For i = 0 To 15
                If Math.Abs(M(i) - other.M(i)) > 0.000000001 Then Return False
            Next
            Return True
        End Function
    End Structure

    Public Class Point3dCollection
        Inherits Collections.ObjectModel.Collection(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(capacity As Integer)
        End Sub
        Public Sub New(points As Point3d())
            For Each p In points
                Add(p)
            Next
        End Sub
        Public Shadows Function Add(p As Point3d) As Integer
            MyBase.Add(p)
            Return Count - 1
        End Function
        Public Function ToArray() As Point3d()
            Return Me.Items.ToArray()
        End Function
    End Class

    Public Class Point2dCollection
        Inherits Collections.ObjectModel.Collection(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(capacity As Integer)
        End Sub
        Public Sub New(points As Point2d())
            For Each p In points
                Add(p)
            Next
        End Sub
        Public Shadows Function Add(p As Point2d) As Integer
            MyBase.Add(p)
            Return Count - 1
        End Function
        Public Function ToArray() As Point2d()
            Return Me.Items.ToArray()
        End Function
    End Class

    Public Class DoubleCollection
        Inherits Collections.ObjectModel.Collection(Of Double)
        Public Sub New()
        End Sub
        Public Sub New(values As Double())
            For Each d In values
                Add(d)
            Next
        End Sub
    End Class

    Public Class Vector3dCollection
        Inherits Collections.ObjectModel.Collection(Of Vector3d)
    End Class

    Public MustInherit Class Entity3d
    End Class

    Public MustInherit Class Entity2d
    End Class

    Public Class Plane
        Inherits Entity3d
        Public ReadOnly Property PointOnPlane As Point3d
        Public ReadOnly Property Normal As Vector3d
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        Public Sub New(origin As Point3d, normal As Vector3d)
            PointOnPlane = origin : Me.Normal = normal.GetNormal()
        End Sub
        Public Sub New(origin As Point3d, uAxis As Vector3d, vAxis As Vector3d)
            Me.New(origin, uAxis.CrossProduct(vAxis))
        End Sub
    End Class

    Public Class Line3d
        Inherits Entity3d
        Public ReadOnly Property PointOnLine As Point3d
        Public ReadOnly Property Direction As Vector3d
        Public Sub New(p1 As Point3d, p2 As Point3d)
            PointOnLine = p1 : Direction = p1.GetVectorTo(p2)
        End Sub
        Public Sub New(p As Point3d, dir As Vector3d)
            PointOnLine = p : Direction = dir
        End Sub
    End Class

    Public MustInherit Class Curve2d
        Inherits Entity2d
        Public MustOverride Function GetClosestPointTo(p As Point2d) As Point2d
        ''' <summary>
        ''' This overload compares against a fixed 1e-6, not Tolerance.Global. AutoCAD's overload
        ''' without a tolerance uses the global tolerance.
        ''' </summary>
        Public Function IsOn(p As Point2d) As Boolean
            Return GetClosestPointTo(p).GetDistanceTo(p) <= 0.000001
        End Function
        Public Function IsOn(p As Point2d, tol As Tolerance) As Boolean
            Return GetClosestPointTo(p).GetDistanceTo(p) <= tol.EqualPoint
        End Function
    End Class

    Public MustInherit Class LinearEntity2d
        Inherits Curve2d
    End Class

    Public Class LineSegment2d
        Inherits LinearEntity2d
        Public ReadOnly Property StartPoint As Point2d
        Public ReadOnly Property EndPoint As Point2d
        Public Sub New(p1 As Point2d, p2 As Point2d)
            StartPoint = p1 : EndPoint = p2
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return StartPoint.GetDistanceTo(EndPoint)
            End Get
        End Property
        Public ReadOnly Property MidPoint As Point2d
            Get
                Return New Point2d((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2)
            End Get
        End Property
        Public ReadOnly Property Direction As Vector2d
            Get
                Return StartPoint.GetVectorTo(EndPoint).GetNormal()
            End Get
        End Property
        Public Overrides Function GetClosestPointTo(p As Point2d) As Point2d
            Dim v = StartPoint.GetVectorTo(EndPoint)
            Dim l2 = v.DotProduct(v)
            If l2 = 0 Then Return StartPoint
            Dim t = Math.Max(0, Math.Min(1, StartPoint.GetVectorTo(p).DotProduct(v) / l2))
            Return StartPoint + v * t
        End Function
    End Class

    Public Class LineSegment3d
        Inherits Entity3d
        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d
        Public Sub New(p1 As Point3d, p2 As Point3d)
            StartPoint = p1 : EndPoint = p2
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return StartPoint.DistanceTo(EndPoint)
            End Get
        End Property
    End Class

    Public Class CircularArc2d
        Inherits Curve2d
        Public ReadOnly Property Center As Point2d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double
        Public ReadOnly Property IsClockWise As Boolean
        ''' <summary>Arc from startAngle sweeping to endAngle (counter-clockwise unless isClockWise).</summary>
        Public Sub New(center As Point2d, radius As Double, startAngle As Double, endAngle As Double, refVec As Vector2d, isClockWise As Boolean)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle : Me.IsClockWise = isClockWise
        End Sub
        Public Sub New(center As Point2d, radius As Double)
            Me.New(center, radius, 0, 2 * Math.PI, Vector2d.XAxis, False)
        End Sub
        Private ReadOnly Property Sweep As Double
            Get
                Dim s = EndAngle - StartAngle
                While s < 0 : s += 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Private Function PointAt(a As Double) As Point2d
            Return New Point2d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a))
        End Function
        Public ReadOnly Property StartPoint As Point2d
            Get
                Return If(IsClockWise, PointAt(EndAngle), PointAt(StartAngle))
            End Get
        End Property
        Public ReadOnly Property EndPoint As Point2d
            Get
                Return If(IsClockWise, PointAt(StartAngle), PointAt(EndAngle))
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Radius * Sweep
            End Get
        End Property
        Public Overrides Function GetClosestPointTo(p As Point2d) As Point2d
            Dim a = Math.Atan2(p.Y - Center.Y, p.X - Center.X) - StartAngle
            While a < 0 : a += 2 * Math.PI : End While
            While a >= 2 * Math.PI : a -= 2 * Math.PI : End While
            If a <= Sweep Then Return PointAt(StartAngle + a)
            Dim p1 = PointAt(StartAngle), p2 = PointAt(EndAngle)
            Return If(p1.GetDistanceTo(p) <= p2.GetDistanceTo(p), p1, p2)
        End Function
    End Class

    Public Class CircularArc3d
        Inherits Entity3d
        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double
        ''' <summary>
        ''' The normal argument is ignored, and only the center and radius are kept. AutoCAD's
        ''' CircularArc3d keeps this normal as the plane of the circle.
        ''' </summary>
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Radius = radius
        End Sub
    End Class

End Namespace
