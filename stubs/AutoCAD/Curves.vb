' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.DatabaseServices curves (Curve, Line, Arc, Circle, Polyline, Polyline2d/3d) and their math.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>One straight or circular piece of a curve, in world coordinates (arcs lie in a plane parallel to XY).</summary>
    Friend Class Seg
        Public IsArc As Boolean
        Public P1, P2, C As Point3d
        Public R, A1, Sw As Double
        Public Shared Function Line(p1 As Point3d, p2 As Point3d) As Seg
            Return New Seg() With {.P1 = p1, .P2 = p2}
        End Function
        Public Shared Function Arc(c As Point3d, r As Double, a1 As Double, sweep As Double) As Seg
            Dim s As New Seg() With {.IsArc = True, .C = c, .R = r, .A1 = a1, .Sw = sweep}
            s.P1 = s.AtAngle(a1) : s.P2 = s.AtAngle(a1 + sweep)
            Return s
        End Function
        ''' <summary>Segment from p1 to p2 with a polyline bulge (tan of a quarter of the included angle, positive = counter-clockwise).</summary>
        Public Shared Function FromBulge(p1 As Point3d, p2 As Point3d, b As Double) As Seg
            Dim chord = New Vector2d(p2.X - p1.X, p2.Y - p1.Y)
            Dim c = chord.Length
            If b = 0 OrElse c < 0.000000000001 Then Return Line(p1, p2)
            Dim u = chord / c
            Dim n = New Vector2d(-u.Y, u.X)
            Dim off = (c / 2) * (1 - b * b) / (2 * b)
            Dim ctr = New Point3d((p1.X + p2.X) / 2 + n.X * off, (p1.Y + p2.Y) / 2 + n.Y * off, p1.Z)
            Dim theta = 4 * Math.Atan(b)
            Dim r = c / (2 * Math.Abs(Math.Sin(theta / 2)))
            Dim s = Arc(ctr, r, Math.Atan2(p1.Y - ctr.Y, p1.X - ctr.X), theta)
            s.P1 = p1 : s.P2 = p2
            Return s
        End Function
        Public Function AtAngle(a As Double) As Point3d
            Return New Point3d(C.X + R * Math.Cos(a), C.Y + R * Math.Sin(a), C.Z)
        End Function
        Public ReadOnly Property Length As Double
            Get
                Return If(IsArc, R * Math.Abs(Sw), P1.DistanceTo(P2))
            End Get
        End Property
        Public Function PointAt(d As Double) As Point3d
            Dim l = Length
            If l = 0 Then Return P1
            If IsArc Then
                Dim p = AtAngle(A1 + Math.Sign(Sw) * d / R)
                Return New Point3d(p.X, p.Y, P1.Z + (P2.Z - P1.Z) * d / l)
            End If
            Return P1 + (P2 - P1) * (d / l)
        End Function
        Public Function Tangent(d As Double) As Vector3d
            If IsArc Then
                Dim a = A1 + Math.Sign(Sw) * d / R
                Return New Vector3d(-Math.Sin(a) * Math.Sign(Sw), Math.Cos(a) * Math.Sign(Sw), 0)
            End If
            Return (P2 - P1).GetNormal()
        End Function
        ''' <summary>Angle offset of a direction from the arc start, measured along the sweep, in [0, 2pi).</summary>
        Private Function Along(a As Double) As Double
            Dim d = (a - A1) * Math.Sign(Sw)
            d = d Mod (2 * Math.PI)
            If d < 0 Then d += 2 * Math.PI
            Return d
        End Function
        ''' <summary>Distance along the segment of the point nearest p.</summary>
        Public Function ClosestDist(p As Point3d) As Double
            If IsArc Then
                Dim a = Math.Atan2(p.Y - C.Y, p.X - C.X)
                Dim d = Along(a)
                If d <= Math.Abs(Sw) Then Return d * R
                Return If(P1.DistanceTo(p) <= P2.DistanceTo(p), 0, Length)
            End If
            Dim v = P2 - P1
            Dim l2 = v.DotProduct(v)
            If l2 = 0 Then Return 0
            Dim t = Math.Max(0, Math.Min(1, (p - P1).DotProduct(v) / l2))
            Return t * Math.Sqrt(l2)
        End Function
        Public Function ExtremePoints() As IEnumerable(Of Point3d)
            Dim l As New List(Of Point3d) From {P1, P2}
            If IsArc Then
                For k = 0 To 3
                    Dim a = k * Math.PI / 2
                    If Along(a) <= Math.Abs(Sw) Then l.Add(AtAngle(a))
                Next
            End If
            Return l
        End Function
        Friend Function Transformed(m As Matrix3d) As Seg
            If Not IsArc Then Return Line(P1.TransformBy(m), P2.TransformBy(m))
            Dim mid = PointAt(Length / 2)
            Return Through(P1.TransformBy(m), mid.TransformBy(m), P2.TransformBy(m))
        End Function
        ''' <summary>The arc through three points.</summary>
        Friend Shared Function Through(a As Point3d, m As Point3d, b As Point3d) As Seg
            Dim ax = a.X, ay = a.Y, bx = m.X, by = m.Y, cx = b.X, cy = b.Y
            Dim d = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by))
            If Math.Abs(d) < 0.000000000001 Then Return Line(a, b)
            Dim ux = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / d
            Dim uy = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / d
            Dim ctr = New Point3d(ux, uy, a.Z)
            Dim r = Math.Sqrt((ax - ux) ^ 2 + (ay - uy) ^ 2)
            Dim a1 = Math.Atan2(ay - uy, ax - ux), am = Math.Atan2(by - uy, bx - ux), a2 = Math.Atan2(cy - uy, cx - ux)
            Dim ccw = ((bx - ax) * (cy - ay) - (by - ay) * (cx - ax)) > 0
            Dim sw = a2 - a1
            If ccw Then
                While sw <= 0 : sw += 2 * Math.PI : End While
            Else
                While sw >= 0 : sw -= 2 * Math.PI : End While
            End If
            Dim s = Arc(ctr, r, a1, sw)
            s.P1 = a : s.P2 = b
            Return s
        End Function

        ''' <summary>Intersections in the XY plane; ext makes a line infinite and an arc a full circle.</summary>
        Public Shared Function Intersect(s As Seg, extS As Boolean, t As Seg, extT As Boolean) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            If Not s.IsArc AndAlso Not t.IsArc Then
                Dim d1 = s.P2 - s.P1, d2 = t.P2 - t.P1
                Dim den = d1.X * d2.Y - d1.Y * d2.X
                If Math.Abs(den) < 0.000000000001 * Math.Max(1, d1.Length * d2.Length) Then Return res
                Dim w = t.P1 - s.P1
                Dim u = (w.X * d2.Y - w.Y * d2.X) / den
                Dim v = (w.X * d1.Y - w.Y * d1.X) / den
                Const e = 0.000000001
                If (extS OrElse (u >= -e AndAlso u <= 1 + e)) AndAlso (extT OrElse (v >= -e AndAlso v <= 1 + e)) Then res.Add(s.P1 + d1 * u)
                Return res
            End If
            If s.IsArc AndAlso Not t.IsArc Then Return Intersect(t, extT, s, extS)
            Dim cand As New List(Of Point3d)
            If Not s.IsArc Then
                ' line s against circle of t
                Dim d = s.P2 - s.P1
                Dim fx = s.P1.X - t.C.X, fy = s.P1.Y - t.C.Y
                Dim a = d.X * d.X + d.Y * d.Y, b = 2 * (fx * d.X + fy * d.Y), c = fx * fx + fy * fy - t.R * t.R
                Dim disc = b * b - 4 * a * c
                If a = 0 OrElse disc < -0.000000001 * Math.Max(1, t.R * t.R) * a Then Return res
                disc = Math.Sqrt(Math.Max(0, disc))
                For Each u In New Double() {(-b - disc) / (2 * a), (-b + disc) / (2 * a)}
                    If extS OrElse (u >= -0.000000001 AndAlso u <= 1.000000001) Then cand.Add(s.P1 + d * u)
                Next
            Else
                Dim dx = t.C.X - s.C.X, dy = t.C.Y - s.C.Y
                Dim dd = Math.Sqrt(dx * dx + dy * dy)
                If dd = 0 OrElse dd > s.R + t.R + 0.000000001 OrElse dd < Math.Abs(s.R - t.R) - 0.000000001 Then Return res
                Dim a = (s.R * s.R - t.R * t.R + dd * dd) / (2 * dd)
                Dim h = Math.Sqrt(Math.Max(0, s.R * s.R - a * a))
                Dim mx = s.C.X + a * dx / dd, my = s.C.Y + a * dy / dd
                cand.Add(New Point3d(mx + h * dy / dd, my - h * dx / dd, s.C.Z))
                If h > 0 Then cand.Add(New Point3d(mx - h * dy / dd, my + h * dx / dd, s.C.Z))
            End If
            For Each p In cand
                If (Not s.IsArc OrElse extS OrElse s.OnArc(p)) AndAlso (Not t.IsArc OrElse extT OrElse t.OnArc(p)) Then
                    If Not res.Any(Function(q) q.DistanceTo(p) < 0.000000001) Then res.Add(p)
                End If
            Next
            Return res
        End Function
        Private Function OnArc(p As Point3d) As Boolean
            Dim d = Along(Math.Atan2(p.Y - C.Y, p.X - C.X))
            Return d <= Math.Abs(Sw) + 0.000000001 OrElse d >= 2 * Math.PI - 0.000000001
        End Function
    End Class

    Public Enum SegmentType
        Line = 0
        Arc = 1
        Coincident = 2
        Point = 3
        Empty = 4
    End Enum

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum Vertex2dType
        Vertex = 0
        SplineCtlVertex = 1
        SplineFitVertex = 2
        CurveFitVertex = 3
    End Enum

    Public Enum Vertex3dType
        SimpleVertex = 0
        ControlVertex = 1
        FitVertex = 2
    End Enum

    ''' <summary>A curve measured along its pieces: distances from the start, parameters as each type defines them.</summary>
    Public MustInherit Class Curve
        Inherits Entity
        Friend MustOverride Function Segs() As List(Of Seg)
        Friend Overrides Function IntersectSegs() As List(Of Seg)
            Return Segs()
        End Function
        Public Overridable Property Closed As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property
        Public Overridable ReadOnly Property IsPeriodic As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overridable ReadOnly Property StartPoint As Point3d
            Get
                Dim s = Segs()
                Return If(s.Count = 0, Point3d.Origin, s(0).P1)
            End Get
        End Property
        Public Overridable ReadOnly Property EndPoint As Point3d
            Get
                Dim s = Segs()
                Return If(s.Count = 0, Point3d.Origin, s(s.Count - 1).P2)
            End Get
        End Property
        Friend Function TotalLength() As Double
            Return Segs().Sum(Function(s) s.Length)
        End Function
        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return Segs().Count
            End Get
        End Property
        ''' <summary>Default parameterisation: segment index plus the fraction of that segment's length.</summary>
        Friend Overridable Function ParamAtDist(d As Double) As Double
            Dim s = Segs()
            For i = 0 To s.Count - 1
                Dim l = s(i).Length
                If d <= l OrElse i = s.Count - 1 Then Return i + If(l = 0, 0, Math.Min(1, d / l))
                d -= l
            Next
            Return 0
        End Function
        Friend Overridable Function DistAtParam(p As Double) As Double
            Dim s = Segs()
            Dim i = CInt(Math.Floor(p))
            If i >= s.Count Then i = s.Count - 1
            If i < 0 Then i = 0
            Dim d = 0.0
            For k = 0 To i - 1
                d += s(k).Length
            Next
            Return d + (p - i) * s(i).Length
        End Function
        Private Function Tol() As Double
            Dim m = 1.0
            For Each s In Segs()
                m = Math.Max(m, Math.Max(Math.Abs(s.P1.X), Math.Abs(s.P1.Y)))
            Next
            Return Math.Max(0.000001, m * 0.0000000001)
        End Function
        ''' <summary>Nearest point on the curve: distance along and the point.</summary>
        Friend Function Nearest(p As Point3d, ByRef dist As Double) As Point3d
            Dim best = Double.MaxValue, acc = 0.0, bp = Point3d.Origin
            For Each s In Segs()
                Dim d = s.ClosestDist(p)
                Dim q = s.PointAt(d)
                Dim e = Gap(q, p)
                If e < best - 0.000000000001 Then best = e : bp = q : dist = acc + d
                acc += s.Length
            Next
            Return bp
        End Function
        ''' <summary>Planar curves (polylines, arcs, circles) are measured in their plane; lines and 3d polylines in space.</summary>
        Friend Function Gap(q As Point3d, p As Point3d) As Double
            If TypeOf Me Is Polyline3d OrElse TypeOf Me Is Line OrElse TypeOf Me Is Spline Then Return q.DistanceTo(p)
            Return New Point2d(q.X, q.Y).GetDistanceTo(New Point2d(p.X, p.Y))
        End Function
        Private Function DistOnCurve(p As Point3d) As Double
            Dim d As Double
            Dim q = Nearest(p, d)
            If Gap(q, p) > Tol() Then Throw New Exception(ErrorStatus.InvalidInput, "point not on curve")
            Return d
        End Function
        Public Function GetDistAtPoint(point As Point3d) As Double
            Return DistOnCurve(point)
        End Function
        Public Function GetParameterAtPoint(point As Point3d) As Double
            Return ParamAtDist(DistOnCurve(point))
        End Function
        Public Function GetPointAtDist(value As Double) As Point3d
            Dim total = TotalLength()
            If value < -Tol() OrElse value > total + Tol() Then Throw New Exception(ErrorStatus.InvalidInput, "distance beyond the curve")
            Return PointAtDist(Math.Max(0, Math.Min(total, value)))
        End Function
        Friend Function PointAtDist(value As Double) As Point3d
            Dim s = Segs()
            If s.Count = 0 Then Return Point3d.Origin
            For i = 0 To s.Count - 1
                If value <= s(i).Length OrElse i = s.Count - 1 Then Return s(i).PointAt(Math.Min(value, s(i).Length))
                value -= s(i).Length
            Next
            Return s(s.Count - 1).P2
        End Function
        Public Function GetPointAtParameter(value As Double) As Point3d
            If value < StartParam - 0.000000001 OrElse value > EndParam + 0.000000001 Then Throw New Exception(ErrorStatus.InvalidInput, "parameter beyond the curve")
            Return PointAtDist(DistAtParam(value))
        End Function
        Public Function GetDistanceAtParameter(value As Double) As Double
            If value < StartParam - 0.000000001 OrElse value > EndParam + 0.000000001 Then Throw New Exception(ErrorStatus.InvalidInput, "parameter beyond the curve")
            Return DistAtParam(value)
        End Function
        Public Function GetParameterAtDistance(dist As Double) As Double
            If dist < -Tol() OrElse dist > TotalLength() + Tol() Then Throw New Exception(ErrorStatus.InvalidInput, "distance beyond the curve")
            Return ParamAtDist(dist)
        End Function
        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim d As Double
            If extend Then
                Dim s = Segs()
                If s.Count > 0 AndAlso Not Closed Then
                    Dim first = s(0), last = s(s.Count - 1)
                    If Not first.IsArc Then
                        Dim v = (first.P2 - first.P1)
                        If v.Length > 0 AndAlso (givenPoint - first.P1).DotProduct(v) < 0 Then Return first.P1 + v * ((givenPoint - first.P1).DotProduct(v) / v.DotProduct(v))
                    End If
                    If Not last.IsArc Then
                        Dim v = (last.P2 - last.P1)
                        If v.Length > 0 AndAlso (givenPoint - last.P2).DotProduct(v) > 0 Then Return last.P1 + v * ((givenPoint - last.P1).DotProduct(v) / v.DotProduct(v))
                    End If
                End If
            End If
            Return Nearest(givenPoint, d)
        End Function
        ''' <summary>
        ''' The direction is ignored in this stub, so the result is the plain nearest point. AutoCAD
        ''' finds the nearest point as seen along the given direction.
        ''' </summary>
        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Return GetClosestPointTo(givenPoint, extend)
        End Function
        ''' <summary>
        ''' The result is the unit tangent of the piece scaled by that piece's length (at least 1).
        ''' AutoCAD returns the true derivative with respect to the curve's parameter. For example,
        ''' on a Line, whose parameter is distance, AutoCAD gives a unit-length vector, while this
        ''' stub gives one as long as the line.
        ''' </summary>
        Public Function GetFirstDerivative(parameter As Double) As Vector3d
            Dim d = DistAtParam(parameter)
            Dim s = Segs()
            For i = 0 To s.Count - 1
                If d <= s(i).Length OrElse i = s.Count - 1 Then Return s(i).Tangent(Math.Min(d, s(i).Length)) * Math.Max(s(i).Length, 1)
                d -= s(i).Length
            Next
            Return Vector3d.XAxis
        End Function
        Public Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(point))
        End Function
        ''' <summary>
        ''' The area is taken from a 64-chord polygon sampled along the curve, so curved outlines
        ''' come out approximate. AutoCAD computes the area exactly.
        ''' </summary>
        Public Overridable ReadOnly Property Area As Double
            Get
                Dim pts = Enumerable.Range(0, 65).Select(Function(i) PointAtDist(TotalLength() * i / 64)).ToList()
                Dim s = 0.0
                For i = 0 To pts.Count - 2
                    s += pts(i).X * pts(i + 1).Y - pts(i + 1).X * pts(i).Y
                Next
                Return Math.Abs(s) / 2
            End Get
        End Property
        ''' <summary>Offset copies: each straight piece moved sideways (positive = to the right for lines, outward for arcs).</summary>
        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim c As New DBObjectCollection()
            Dim pl As New Polyline()
            Dim k = 0
            For Each s In Segs()
                Dim t = s.Tangent(0)
                Dim n = New Vector3d(t.Y, -t.X, 0) * offsetDist
                If s.IsArc Then
                    Dim r2 = s.R + offsetDist * Math.Sign(s.Sw)
                    Dim p1 = s.C + (s.P1 - s.C).GetNormal() * r2
                    pl.AddVertexAt(k, New Point2d(p1.X, p1.Y), Math.Tan(s.Sw / 4), 0, 0)
                Else
                    pl.AddVertexAt(k, New Point2d(s.P1.X + n.X, s.P1.Y + n.Y), 0, 0, 0)
                End If
                k += 1
            Next
            Dim segsList = Segs()
            If segsList.Count > 0 AndAlso Not Closed Then
                Dim l = segsList(segsList.Count - 1)
                Dim p2 As Point3d
                If l.IsArc Then
                    p2 = l.C + (l.P2 - l.C).GetNormal() * (l.R + offsetDist * Math.Sign(l.Sw))
                Else
                    Dim t = l.Tangent(0)
                    p2 = l.P2 + New Vector3d(t.Y, -t.X, 0) * offsetDist
                End If
                pl.AddVertexAt(k, New Point2d(p2.X, p2.Y), 0, 0, 0)
            End If
            pl.Closed = Closed
            pl._layer = _layer
            c.Add(pl)
            Return c
        End Function
        ''' <summary>
        ''' Each part comes back as a Polyline of straight pieces with zero bulges, so arcs turn
        ''' into chords. AutoCAD splits a curve into curves of its own type.
        ''' </summary>
        Public Overridable Function GetSplitCurves(parameters As DoubleCollection) As DBObjectCollection
            Dim c As New DBObjectCollection()
            Dim cuts = parameters.Select(Function(p) DistAtParam(p)).Concat({0.0, TotalLength()}).Distinct().OrderBy(Function(x) x).ToList()
            For i = 0 To cuts.Count - 2
                Dim pts As New List(Of Point3d) From {PointAtDist(cuts(i))}
                Dim acc = 0.0
                For Each s In Segs()
                    acc += s.Length
                    If acc > cuts(i) AndAlso acc < cuts(i + 1) Then pts.Add(s.P2)
                Next
                pts.Add(PointAtDist(cuts(i + 1)))
                Dim l2d As New Polyline()
                For j = 0 To pts.Count - 1
                    l2d.AddVertexAt(j, New Point2d(pts(j).X, pts(j).Y), 0, 0, 0)
                Next
                c.Add(l2d)
            Next
            Return c
        End Function
        Public Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim d As New DoubleCollection()
            For Each p In points
                d.Add(GetParameterAtPoint(GetClosestPointTo(p, False)))
            Next
            Return GetSplitCurves(d)
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Segs().SelectMany(Function(s) s.ExtremePoints())
        End Function
        Friend Overrides Function PickDistance(p As Point3d) As Double
            Dim d As Double
            Dim q = Nearest(p, d)
            Return New Point2d(q.X, q.Y).GetDistanceTo(New Point2d(p.X, p.Y))
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Private _p1, _p2 As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            _p1 = pointer1 : _p2 = pointer2
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "LINE"
            End Get
        End Property
        Public Shadows Property StartPoint As Point3d
            Get
                Return _p1
            End Get
            Set(value As Point3d)
                _p1 = value
            End Set
        End Property
        Public Shadows Property EndPoint As Point3d
            Get
                Return _p2
            End Get
            Set(value As Point3d)
                _p2 = value
            End Set
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return _p2 - _p1
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return _p1.DistanceTo(_p2)
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Return New Vector2d(_p2.X - _p1.X, _p2.Y - _p1.Y).Angle
            End Get
        End Property
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(_p1, _p2)}
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return Length
            End Get
        End Property
        Friend Overrides Function ParamAtDist(d As Double) As Double
            Return d
        End Function
        Friend Overrides Function DistAtParam(p As Double) As Double
            Return p
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            _p1 = _p1.TransformBy(transform) : _p2 = _p2.TransformBy(transform)
        End Sub
        Friend Overrides Function Details() As String
            Return FmtP(_p1) & "-" & FmtP(_p2)
        End Function
    End Class

    Public Class Arc
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, radius, startAngle, endAngle)
            Me.Normal = normal
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "ARC"
            End Get
        End Property
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim s = EndAngle - StartAngle
                While s <= 0 : s += 2 * Math.PI : End While
                While s > 2 * Math.PI : s -= 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Radius * TotalAngle
            End Get
        End Property
        ''' <summary>
        ''' The arc is always laid out parallel to the XY plane, with angles measured from world X,
        ''' so Normal is stored but never used here. AutoCAD lays an arc out in the plane of its
        ''' Normal.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Arc(Center, Radius, StartAngle, TotalAngle)}
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return StartAngle
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return StartAngle + TotalAngle
            End Get
        End Property
        Friend Overrides Function ParamAtDist(d As Double) As Double
            Return StartAngle + d / Radius
        End Function
        Friend Overrides Function DistAtParam(p As Double) As Double
            Return (p - StartAngle) * Radius
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim s = Segs()(0).Transformed(transform)
            Center = s.C : Radius = s.R
            If s.Sw >= 0 Then
                StartAngle = s.A1 : EndAngle = s.A1 + s.Sw
            Else
                StartAngle = s.A1 + s.Sw : EndAngle = s.A1
            End If
        End Sub
        Friend Overrides Function Details() As String
            Return "center=" & FmtP(Center) & " r=" & N(Radius) & " start=" & N(StartAngle) & " end=" & N(EndAngle)
        End Function
    End Class

    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal : Me.Radius = radius
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "CIRCLE"
            End Get
        End Property
        Public Property Diameter As Double
            Get
                Return 2 * Radius
            End Get
            Set(value As Double)
                Radius = value / 2
            End Set
        End Property
        Public ReadOnly Property Circumference As Double
            Get
                Return 2 * Math.PI * Radius
            End Get
        End Property
        Public Overrides Property Closed As Boolean
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' As with Arc, the circle is always built parallel to XY and Normal plays no part. AutoCAD
        ''' places a circle in the plane of its Normal.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Arc(Center, Radius, 0, 2 * Math.PI)}
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property
        Friend Overrides Function ParamAtDist(d As Double) As Double
            Return d / Radius
        End Function
        Friend Overrides Function DistAtParam(p As Double) As Double
            Return p * Radius
        End Function
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * Radius * Radius
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim edge = (Center + Vector3d.XAxis * Radius).TransformBy(transform)
            Center = Center.TransformBy(transform)
            Radius = Center.DistanceTo(edge)
        End Sub
        Friend Overrides Function Details() As String
            Return "center=" & FmtP(Center) & " r=" & N(Radius)
        End Function
    End Class

    Public Class Spline
        Inherits Curve
        Friend _pts As New List(Of Point3d)
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Order and fit tolerance are ignored in this stub, and only the fit points are kept.
        ''' AutoCAD uses both to shape the spline.
        ''' </summary>
        Public Sub New(fitPoints As Point3dCollection, order As Integer, fitTolerance As Double)
            _pts.AddRange(fitPoints)
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "SPLINE"
            End Get
        End Property
        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return _pts.Count
            End Get
        End Property
        Public Function GetFitPointAt(index As Integer) As Point3d
            Return _pts(index)
        End Function
        ''' <summary>
        ''' Fit points are joined by straight pieces, so lengths, points and parameters all follow a
        ''' polygon, with parameter = piece index plus fraction. A real AutoCAD spline is a smooth
        ''' curve through its fit points, with knot-based parameters.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of Seg)
            Dim l As New List(Of Seg)
            For i = 0 To _pts.Count - 2
                l.Add(Seg.Line(_pts(i), _pts(i + 1)))
            Next
            Return l
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            _pts = _pts.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub
        Friend Overrides Sub CloneParts()
            _pts = New List(Of Point3d)(_pts)
        End Sub
    End Class

    ''' <summary>Lightweight polyline: 2d vertices with bulges and widths at an elevation.</summary>
    Public Class Polyline
        Inherits Curve
        Friend Class PVertex
            Public Pt As Point2d
            Public Bulge, SW, EW As Double
            Public Function Copy() As PVertex
                Return CType(MemberwiseClone(), PVertex)
            End Function
        End Class
        Friend _v As New List(Of PVertex)
        Private _closed As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Property Plinegen As Boolean
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property
        Public Overrides Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                _closed = value
            End Set
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength()
            End Get
        End Property
        Public Property ConstantWidth As Double
            Get
                Return If(_v.Count = 0, 0, _v(0).SW)
            End Get
            Set(value As Double)
                For Each v In _v
                    v.SW = value : v.EW = value
                Next
            End Set
        End Property
        Public ReadOnly Property HasBulges As Boolean
            Get
                Return _v.Any(Function(v) v.Bulge <> 0)
            End Get
        End Property
        Public ReadOnly Property IsOnlyLines As Boolean
            Get
                Return Not HasBulges
            End Get
        End Property
        Private Sub Check(index As Integer)
            If index < 0 OrElse index >= _v.Count Then Throw New Exception(ErrorStatus.InvalidIndex, "vertex index out of range")
        End Sub
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > _v.Count Then Throw New Exception(ErrorStatus.InvalidIndex, "vertex index out of range")
            _v.Insert(index, New PVertex() With {.Pt = pt, .Bulge = bulge, .SW = startWidth, .EW = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            Check(index)
            _v.RemoveAt(index)
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Check(index)
            Return _v(index).Pt
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Check(index)
            Return New Point3d(_v(index).Pt.X, _v(index).Pt.Y, Elevation)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            Check(index)
            _v(index).Pt = pt
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            Check(index)
            Return _v(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            Check(index)
            _v(index).Bulge = bulge
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            Check(index)
            Return _v(index).SW
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            Check(index)
            Return _v(index).EW
        End Function
        Public Sub SetStartWidthAt(index As Integer, startWidth As Double)
            Check(index)
            _v(index).SW = startWidth
        End Sub
        Public Sub SetEndWidthAt(index As Integer, endWidth As Double)
            Check(index)
            _v(index).EW = endWidth
        End Sub
        Private ReadOnly Property SegCount As Integer
            Get
                If _v.Count < 2 Then Return 0
                Return If(_closed, _v.Count, _v.Count - 1)
            End Get
        End Property
        Private Function SegAt(i As Integer) As Seg
            Dim a = _v(i), b = _v((i + 1) Mod _v.Count)
            Return Seg.FromBulge(New Point3d(a.Pt.X, a.Pt.Y, Elevation), New Point3d(b.Pt.X, b.Pt.Y, Elevation), a.Bulge)
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim l As New List(Of Seg)
            For i = 0 To SegCount - 1
                l.Add(SegAt(i))
            Next
            Return l
        End Function
        Public Function GetSegmentType(index As Integer) As SegmentType
            Check(index)
            If _v.Count = 1 Then Return SegmentType.Point
            If index >= SegCount Then Return SegmentType.Empty
            Dim a = _v(index).Pt, b = _v((index + 1) Mod _v.Count).Pt
            If a.GetDistanceTo(b) < 0.0000000001 Then Return SegmentType.Coincident
            Return If(_v(index).Bulge = 0, SegmentType.Line, SegmentType.Arc)
        End Function
        Public Function GetLineSegment2dAt(index As Integer) As LineSegment2d
            If GetSegmentType(index) <> SegmentType.Line Then Throw New Exception(ErrorStatus.InvalidInput, "segment is not a line")
            Return New LineSegment2d(_v(index).Pt, _v((index + 1) Mod _v.Count).Pt)
        End Function
        Public Function GetLineSegmentAt(index As Integer) As LineSegment3d
            Dim s = GetLineSegment2dAt(index)
            Return New LineSegment3d(New Point3d(s.StartPoint.X, s.StartPoint.Y, Elevation), New Point3d(s.EndPoint.X, s.EndPoint.Y, Elevation))
        End Function
        Public Function GetArcSegment2dAt(index As Integer) As CircularArc2d
            If GetSegmentType(index) <> SegmentType.Arc Then Throw New Exception(ErrorStatus.InvalidInput, "segment is not an arc")
            Dim s = SegAt(index)
            Dim a1 = s.A1, a2 = s.A1 + s.Sw
            If s.Sw < 0 Then
                Return New CircularArc2d(New Point2d(s.C.X, s.C.Y), s.R, a2, a1, Vector2d.XAxis, True)
            End If
            Return New CircularArc2d(New Point2d(s.C.X, s.C.Y), s.R, a1, a2, Vector2d.XAxis, False)
        End Function
        ''' <summary>
        ''' Only the center, normal and radius are passed, so the result is a full circle. AutoCAD's
        ''' arc segment keeps the start and end of the bulge arc.
        ''' </summary>
        Public Function GetArcSegmentAt(index As Integer) As CircularArc3d
            Dim a = GetArcSegment2dAt(index)
            Return New CircularArc3d(New Point3d(a.Center.X, a.Center.Y, Elevation), Normal, a.Radius)
        End Function
        Public Function OnSegmentAt(index As Integer, pt2d As Point2d, value As Double) As Boolean
            Dim s = SegAt(index)
            Dim p = New Point3d(pt2d.X, pt2d.Y, Elevation)
            Return s.PointAt(s.ClosestDist(p)).DistanceTo(p) < 0.000001
        End Function
        Public Overrides ReadOnly Property Area As Double
            Get
                If _v.Count < 3 AndAlso Not HasBulges Then Return 0
                Dim s = 0.0
                For i = 0 To _v.Count - 1
                    Dim a = _v(i).Pt, b = _v((i + 1) Mod _v.Count).Pt
                    s += a.X * b.Y - b.X * a.Y
                Next
                Dim area2 = s / 2
                For i = 0 To _v.Count - 1
                    If i >= _v.Count - 1 AndAlso Not _closed Then Exit For
                    Dim b = _v(i).Bulge
                    If b = 0 Then Continue For
                    Dim sg = SegAt(i)
                    Dim th = Math.Abs(sg.Sw)
                    area2 += Math.Sign(b) * sg.R * sg.R * (th - Math.Sin(th)) / 2
                Next
                Return Math.Abs(area2)
            End Get
        End Property
        ''' <summary>Takes over the vertices of a Polyline2d (or another lightweight polyline).</summary>
        Public Sub ConvertFrom(entity As Entity, transferId As Boolean)
            _v.Clear()
            If TypeOf entity Is Polyline2d Then
                Dim p = CType(entity, Polyline2d)
                For Each vx In p.VertexList()
                    _v.Add(New PVertex() With {.Pt = New Point2d(vx.Position.X, vx.Position.Y), .Bulge = vx.Bulge, .SW = vx.StartWidth, .EW = vx.EndWidth})
                Next
                _closed = p.Closed : Elevation = p.Elevation
            ElseIf TypeOf entity Is Polyline Then
                Dim p = CType(entity, Polyline)
                _v = p._v.Select(Function(x) x.Copy()).ToList() : _closed = p.Closed : Elevation = p.Elevation
            End If
            _layer = entity._layer : _colorIndex = entity._colorIndex
        End Sub
        ''' <summary>
        ''' transferId is ignored, and the new Polyline2d gets no database identity here. In
        ''' AutoCAD, passing true hands this polyline's ObjectId over to the result.
        ''' </summary>
        Public Function ConvertTo(transferId As Boolean) As Polyline2d
            Dim p As New Polyline2d()
            For Each v In _v
                p.AppendVertex(New Vertex2d(New Point3d(v.Pt.X, v.Pt.Y, Elevation), v.Bulge, v.SW, v.EW, 0))
            Next
            p.Closed = _closed
            Return p
        End Function
        Public Sub Reset(reuse As Boolean, vertices As Integer)
            If Not reuse Then _v.Clear() Else _v = _v.Take(vertices).ToList()
        End Sub
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim det = transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0)
            For Each v In _v
                Dim p = New Point3d(v.Pt.X, v.Pt.Y, Elevation).TransformBy(transform)
                v.Pt = New Point2d(p.X, p.Y)
                If det < 0 Then v.Bulge = -v.Bulge
            Next
            If _v.Count > 0 Then Elevation = New Point3d(0, 0, Elevation).TransformBy(transform).Z
        End Sub
        Friend Overrides Sub CloneParts()
            _v = _v.Select(Function(x) x.Copy()).ToList()
        End Sub
        Friend Overrides Function Details() As String
            Dim sb As New Global.System.Text.StringBuilder()
            For Each v In _v
                sb.Append(FmtP2(v.Pt))
                If v.Bulge <> 0 Then sb.Append("b=" & N(v.Bulge))
                sb.Append(" ")
            Next
            If _closed Then sb.Append("closed")
            Return sb.ToString().Trim()
        End Function
    End Class

    Public MustInherit Class Vertex
        Inherits Entity
        Public Property VertexIdentifier As Integer
    End Class

    Public Class Vertex2d
        Inherits Vertex
        Public Property Position As Point3d
        Public Property Bulge As Double
        Public Property StartWidth As Double
        Public Property EndWidth As Double
        Public Property Tangent As Double
        Public Property VertexType As Vertex2dType
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, bulge As Double, startWidth As Double, endWidth As Double, tangent As Double)
            Me.Position = position : Me.Bulge = bulge : Me.StartWidth = startWidth : Me.EndWidth = endWidth : Me.Tangent = tangent
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "VERTEX"
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Vertex
        Public Property Position As Point3d
        Public Property VertexType As Vertex3dType
        Public Sub New()
        End Sub
        Public Sub New(point As Point3d)
            Position = point
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "VERTEX"
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>Base of the old-style polylines whose vertices are objects of their own.</summary>
    Public MustInherit Class VertexPolyline
        Inherits Curve
        Implements IEnumerable
        Friend _vx As New List(Of Vertex)
        Private _closed As Boolean
        Public Overrides Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                _closed = value
            End Set
        End Property
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength()
            End Get
        End Property
        Protected Sub AddVertex(v As Vertex)
            If _db IsNot Nothing Then
                _db.NoteWrite(Me)
                _db.AddObject(v, ObjectId)
            End If
            _vx.Add(v)
        End Sub
        Public Function GetEnumerator() As IEnumerator
            Return _vx.Where(Function(v) Not v.IsErased).Select(Function(v) If(v._db Is Nothing, ObjectId.Null, v.ObjectId)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function OwnedObjects() As IEnumerable(Of DBObject)
            Return _vx
        End Function
        Friend Overrides Sub RemoveChild(id As ObjectId)
            _vx.RemoveAll(Function(v) v.ObjectId = id)
        End Sub
        Friend Overrides Sub CloneParts()
            _vx = _vx.Select(Function(v) CType(v.Clone(), Vertex)).ToList()
        End Sub
        Public Overrides Sub TransformBy(transform As Matrix3d)
            For Each v In _vx
                v.TransformBy(transform)
            Next
        End Sub
        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
            For Each v In _vx
                v._erased = erasing
            Next
        End Sub
    End Class

    Public Class Polyline2d
        Inherits VertexPolyline
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property PolyType As Poly2dType
        Public Property ConstantWidth As Double
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean, startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            PolyType = type : Me.Elevation = elevation : Me.Closed = closed
            For i = 0 To vertices.Count - 1
                Dim b = If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0)
                _vx.Add(New Vertex2d(vertices(i), b, startWidth, endWidth, 0))
            Next
        End Sub
        Public Function AppendVertex(vertexToAppend As Vertex2d) As ObjectId
            AddVertex(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        Friend Function VertexList() As List(Of Vertex2d)
            Return _vx.OfType(Of Vertex2d)().Where(Function(v) Not v.IsErased).ToList()
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim v = VertexList()
            Dim l As New List(Of Seg)
            Dim n = If(Closed, v.Count, v.Count - 1)
            If v.Count < 2 Then Return l
            For i = 0 To n - 1
                Dim a = v(i), b = v((i + 1) Mod v.Count)
                l.Add(Seg.FromBulge(New Point3d(a.Position.X, a.Position.Y, Elevation), New Point3d(b.Position.X, b.Position.Y, Elevation), a.Bulge))
            Next
            Return l
        End Function
        Friend Overrides Function Details() As String
            Return String.Join(" ", VertexList().Select(Function(v) FmtP(v.Position) & If(v.Bulge <> 0, "b=" & N(v.Bulge), ""))) & If(Closed, " closed", "")
        End Function
    End Class

    Public Class Polyline3d
        Inherits VertexPolyline
        Public Property PolyType As Poly3dType
        Public Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            PolyType = type : Me.Closed = closed
            For Each p In vertices
                _vx.Add(New PolylineVertex3d(p))
            Next
        End Sub
        Public Function AppendVertex(vertexToAppend As PolylineVertex3d) As ObjectId
            AddVertex(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        Friend Function Points() As List(Of Point3d)
            Return _vx.OfType(Of PolylineVertex3d)().Where(Function(v) Not v.IsErased).Select(Function(v) v.Position).ToList()
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim p = Points()
            Dim l As New List(Of Seg)
            For i = 0 To p.Count - 2
                l.Add(Seg.Line(p(i), p(i + 1)))
            Next
            If Closed AndAlso p.Count > 2 Then l.Add(Seg.Line(p(p.Count - 1), p(0)))
            Return l
        End Function
        Friend Overrides Function Details() As String
            Return String.Join(" ", Points().Select(Function(x) FmtP(x))) & If(Closed, " closed", "")
        End Function
    End Class

End Namespace
