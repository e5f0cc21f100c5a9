' Stand-in for the vendor's COM projection component MELVOVOProjectionLib.Projection (PROJ.4-style parameters), computed with ProjNET.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace MELVOVOProjectionLib
    Public Class Projection
        Private Const E_FAIL As Integer = &H80004005
        Private Const E_INVALIDARG As Integer = &H80070057
        Private _toProjected As MathTransform
        Private _toGeographic As MathTransform
        Private _toMeter As Double = 1
        Private _identity As Boolean

        ' initArray: the parameter tokens, e.g. {"+proj=tmerc", "+lat_0=30", "+lon_0=-87.5", "+k=0.99996", "+x_0=200000", "+datum=NAD83", "+units=us-ft"}.
        Public Sub Initialize(initArray As Object)
            Terminate()
            Dim p = ParseTokens(initArray)
            Try
                _toMeter = LinearUnitToMeter(p)
                Dim projName = Word(p, "proj")
                If projName = "longlat" OrElse projName = "latlong" OrElse projName = "lonlat" OrElse projName = "latlon" Then
                    _identity = True
                    Return
                End If
                Dim gcs = BuildGeographic(p)
                Dim proj = New CoordinateSystemFactory().CreateProjection(projName, ProjNetClass(projName, p), BuildParameters(projName, p))
                Dim pcs = New CoordinateSystemFactory().CreateProjectedCoordinateSystem(projName, gcs, proj, LinearUnit.Metre,
                    New AxisInfo("East", AxisOrientationEnum.East), New AxisInfo("North", AxisOrientationEnum.North))
                Dim ctf As New CoordinateTransformationFactory()
                _toProjected = ctf.CreateFromCoordinateSystems(gcs, pcs).MathTransform
                _toGeographic = ctf.CreateFromCoordinateSystems(pcs, gcs).MathTransform
            Catch ex As COMException
                Throw
            Catch ex As Exception
                Throw New COMException("Projection initialization failed: " & ex.Message, E_FAIL)
            End Try
        End Sub

        ' Longitude, latitude (degrees, or radians when inRadians) to X, Y in the projection's units.
        Public Sub Forward(lon As Double, lat As Double, inRadians As Boolean, ByRef X As Double, ByRef Y As Double)
            Ready()
            If inRadians Then lon *= 180 / Math.PI : lat *= 180 / Math.PI
            If Double.IsNaN(lon) OrElse Double.IsNaN(lat) OrElse Math.Abs(lat) > 90 Then Throw New COMException("Latitude or longitude out of range", E_INVALIDARG)
            If _identity Then
                X = lon : Y = lat
                Return
            End If
            Dim r = Run(_toProjected, lon, lat)
            X = r(0) / _toMeter
            Y = r(1) / _toMeter
        End Sub

        ' X, Y in the projection's units to longitude, latitude (degrees, or radians when inRadians).
        Public Sub Inverse(X As Double, Y As Double, inRadians As Boolean, ByRef lon As Double, ByRef lat As Double)
            Ready()
            Dim r As Double() = If(_identity, New Double() {X, Y}, Run(_toGeographic, X * _toMeter, Y * _toMeter))
            lon = r(0) : lat = r(1)
            If inRadians Then lon *= Math.PI / 180 : lat *= Math.PI / 180
        End Sub

        Public Sub Terminate()
            _toProjected = Nothing
            _toGeographic = Nothing
            _identity = False
            _toMeter = 1
        End Sub

        Private Sub Ready()
            If _toProjected Is Nothing AndAlso Not _identity Then Throw New COMException("Projection not initialized", E_FAIL)
        End Sub

        Private Shared Function Run(t As MathTransform, a As Double, b As Double) As Double()
            Dim r As Double()
            Try
                r = t.Transform(New Double() {a, b})
            Catch ex As Exception
                Throw New COMException("Projection failed: " & ex.Message, E_FAIL)
            End Try
            If Double.IsNaN(r(0)) OrElse Double.IsNaN(r(1)) OrElse Double.IsInfinity(r(0)) OrElse Double.IsInfinity(r(1)) Then
                Throw New COMException("Point cannot be projected", E_FAIL)
            End If
            Return r
        End Function

        Private Shared Function ParseTokens(initArray As Object) As Dictionary(Of String, String)
            Dim tokens As IEnumerable
            If initArray Is Nothing Then
                tokens = New String() {}
            ElseIf TypeOf initArray Is String Then
                tokens = CStr(initArray).Split(" "c)
            Else
                tokens = CType(initArray, IEnumerable)
            End If
            Dim p As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each t In tokens
                Dim s = If(t Is Nothing, "", CStr(t).Trim().TrimStart("+"c))
                If s = "" Then Continue For
                Dim i = s.IndexOf("="c)
                Dim key = If(i < 0, s, s.Substring(0, i)).ToLowerInvariant()
                If Not p.ContainsKey(key) Then p(key) = If(i < 0, "", s.Substring(i + 1))
            Next
            If Not p.ContainsKey("proj") Then Throw New COMException("No projection named (proj=)", E_INVALIDARG)
            If p.ContainsKey("init") Then Throw New COMException("Projection files (init=) are not supported", E_INVALIDARG)
            Return p
        End Function

        Private Shared Function Word(p As Dictionary(Of String, String), key As String) As String
            Return If(p.ContainsKey(key), p(key).ToLowerInvariant(), "")
        End Function

        ' A number, or an angle written as decimal degrees or D[dms], e.g. 30d30'N, -87d30.
        Private Shared Function Num(p As Dictionary(Of String, String), key As String, Optional def As Double = Double.NaN) As Double
            If Not p.ContainsKey(key) Then
                If Double.IsNaN(def) Then Throw New COMException("Missing parameter " & key, E_INVALIDARG)
                Return def
            End If
            Dim s = p(key).Trim()
            Dim v As Double
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return v
            Dim m = Text.RegularExpressions.Regex.Match(s, "^([+-]?)(\d+(?:\.\d*)?)d(?:(\d+(?:\.\d*)?)')?(?:(\d+(?:\.\d*)?)"")?([NSEWnsew]?)$")
            If Not m.Success Then Throw New COMException("Bad value for " & key & ": " & s, E_INVALIDARG)
            v = Double.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture)
            If m.Groups(3).Success Then v += Double.Parse(m.Groups(3).Value, CultureInfo.InvariantCulture) / 60
            If m.Groups(4).Success Then v += Double.Parse(m.Groups(4).Value, CultureInfo.InvariantCulture) / 3600
            If m.Groups(1).Value = "-" OrElse "SsWw".Contains(m.Groups(5).Value) AndAlso m.Groups(5).Value <> "" Then v = -v
            Return v
        End Function

        Private Shared Function LinearUnitToMeter(p As Dictionary(Of String, String)) As Double
            If p.ContainsKey("to_meter") Then Return Num(p, "to_meter")
            Select Case Word(p, "units")
                Case "", "m" : Return 1
                Case "km" : Return 1000
                Case "ft" : Return 0.3048
                Case "us-ft" : Return 1200.0 / 3937.0
                Case "yd" : Return 0.9144
                Case "us-yd" : Return 3600.0 / 3937.0
                Case "in" : Return 0.0254
                Case "us-in" : Return 100.0 / 3937.0
                Case "cm" : Return 0.01
                Case "dm" : Return 0.1
                Case "kmi" : Return 1852
                Case "fath" : Return 1.8288
                Case "us-ch" : Return 79200.0 / 3937.0
                Case "mm" : Return 0.001
                Case "mi" : Return 1609.344
                Case "us-mi" : Return 5280.0 * 1200.0 / 3937.0
                Case "ind-ft" : Return 0.30479841
                Case "ch" : Return 20.1168
                Case "link" : Return 0.201168
                Case Else : Throw New COMException("Unknown units " & p("units"), E_INVALIDARG)
            End Select
        End Function

        ' Semi-major axis and inverse flattening (0 for a sphere) of the named ellipsoids.
        Private Shared ReadOnly Ellipsoids As New Dictionary(Of String, Double())(StringComparer.OrdinalIgnoreCase) From {
            {"WGS84", {6378137.0, 298.257223563}}, {"GRS80", {6378137.0, 298.257222101}},
            {"WGS72", {6378135.0, 298.26}}, {"clrk66", {6378206.4, 294.978698213898}},
            {"clrk80", {6378249.145, 293.4663}}, {"intl", {6378388.0, 297.0}},
            {"bessel", {6377397.155, 299.1528128}}, {"airy", {6377563.396, 299.3249646}},
            {"mod_airy", {6377340.189, 299.3249646}}, {"krass", {6378245.0, 298.3}},
            {"evrst30", {6377276.345, 300.8017}}, {"aust_SA", {6378160.0, 298.25}},
            {"GRS67", {6378160.0, 298.247167427}}, {"helmert", {6378200.0, 298.3}},
            {"sphere", {6370997.0, 0.0}}}
        Private Shared ReadOnly Datums As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"WGS84", "WGS84"}, {"NAD83", "GRS80"}, {"NAD27", "clrk66"}, {"GGRS87", "GRS80"}, {"potsdam", "bessel"},
            {"carthage", "clrk80"}, {"hermannskogel", "bessel"}, {"ire65", "mod_airy"}, {"nzgd49", "intl"},
            {"OSGB36", "airy"}, {"ETRS89", "GRS80"}, {"NAD83_CSRS", "GRS80"}, {"NAD83_HARN", "GRS80"}}

        ' Semi-major axis and inverse flattening (0: sphere) from R, ellps, datum, a, b, rf, f or es (default WGS84).
        Private Shared Function Axes(p As Dictionary(Of String, String)) As Double()
            If p.ContainsKey("r") Then Return {Num(p, "r"), 0}
            Dim ell = If(p.ContainsKey("ellps"), p("ellps"), "")
            If ell = "" AndAlso p.ContainsKey("datum") Then
                If Not Datums.ContainsKey(p("datum")) Then Throw New COMException("Unknown datum " & p("datum"), E_INVALIDARG)
                ell = Datums(p("datum"))
            End If
            If ell = "" Then ell = "WGS84"
            If Not Ellipsoids.ContainsKey(ell) Then Throw New COMException("Unknown ellipsoid " & ell, E_INVALIDARG)
            Dim a = Num(p, "a", Ellipsoids(ell)(0))
            Dim invf = Ellipsoids(ell)(1)
            If p.ContainsKey("rf") Then
                invf = Num(p, "rf")
            ElseIf p.ContainsKey("f") Then
                invf = If(Num(p, "f") = 0, 0, 1 / Num(p, "f"))
            ElseIf p.ContainsKey("b") Then
                invf = If(Num(p, "b") = a, 0, a / (a - Num(p, "b")))
            ElseIf p.ContainsKey("es") Then
                invf = If(Num(p, "es") = 0, 0, 1 / (1 - Math.Sqrt(1 - Num(p, "es"))))
            End If
            Return {a, invf}
        End Function

        Private Shared Function Es(p As Dictionary(Of String, String)) As Double
            Dim invf = Axes(p)(1)
            Return If(invf = 0, 0, (2 - 1 / invf) / invf)
        End Function

        Private Shared Function BuildGeographic(p As Dictionary(Of String, String)) As GeographicCoordinateSystem
            Dim ax = Axes(p)
            Dim a = ax(0), invf = ax(1)
            Dim f As New CoordinateSystemFactory()
            Dim ellipsoid = If(invf = 0, f.CreateEllipsoid("ellipsoid", a, a, LinearUnit.Metre),
                                         f.CreateFlattenedSphere("ellipsoid", a, invf, LinearUnit.Metre))
            Dim datum = f.CreateHorizontalDatum("datum", DatumType.HD_Geocentric, ellipsoid, Nothing)
            Return f.CreateGeographicCoordinateSystem("geographic", AngularUnit.Degrees, datum, PrimeMeridian.Greenwich,
                New AxisInfo("Lon", AxisOrientationEnum.East), New AxisInfo("Lat", AxisOrientationEnum.North))
        End Function

        Private Shared Function ProjNetClass(projName As String, p As Dictionary(Of String, String)) As String
            Select Case projName
                Case "tmerc", "utm", "etmerc" : Return "Transverse_Mercator"
                Case "lcc" : Return "Lambert_Conformal_Conic_2SP"
                Case "merc" : Return "Mercator_1SP"
                Case "aea" : Return "Albers_Conic_Equal_Area"
                Case "cass" : Return "Cassini_Soldner"
                Case "poly" : Return "Polyconic"
                Case "laea" : Return "Lambert_Azimuthal_Equal_Area"
                Case "sterea" : Return "Oblique_Stereographic"
                Case "omerc" : Return If(p.ContainsKey("no_uoff"), "Oblique_Mercator", "Hotine_Oblique_Mercator")
                Case Else : Throw New COMException("Projection not supported: " & projName, E_INVALIDARG)
            End Select
        End Function

        Private Shared Function BuildParameters(projName As String, p As Dictionary(Of String, String)) As List(Of ProjectionParameter)
            Dim l As New List(Of ProjectionParameter)
            Dim add = Sub(n As String, v As Double) l.Add(New ProjectionParameter(n, v))
            Dim k = If(p.ContainsKey("k_0"), Num(p, "k_0"), Num(p, "k", 1))
            Select Case projName
                Case "utm"
                    Dim zone As Double
                    If p.ContainsKey("zone") Then
                        zone = Num(p, "zone")
                    Else
                        zone = Math.Floor((Num(p, "lon_0", 0) + 180) / 6) + 1
                    End If
                    If zone < 1 OrElse zone > 60 OrElse zone <> Math.Floor(zone) Then Throw New COMException("Bad UTM zone", E_INVALIDARG)
                    add("latitude_of_origin", 0) : add("central_meridian", zone * 6 - 183) : add("scale_factor", 0.9996)
                    add("false_easting", 500000) : add("false_northing", If(p.ContainsKey("south"), 10000000, 0))
                    Return l
                Case "lcc"
                    Dim lat1 = Num(p, "lat_1")
                    If k <> 1 AndAlso Not p.ContainsKey("lat_2") Then Throw New COMException("Scaled one-parallel lcc not supported", E_INVALIDARG)
                    add("standard_parallel_1", lat1) : add("standard_parallel_2", Num(p, "lat_2", lat1))
                    add("latitude_of_origin", Num(p, "lat_0", 0)) : add("central_meridian", Num(p, "lon_0", 0))
                Case "aea"
                    add("standard_parallel_1", Num(p, "lat_1")) : add("standard_parallel_2", Num(p, "lat_2"))
                    add("latitude_of_center", Num(p, "lat_0", 0)) : add("longitude_of_center", Num(p, "lon_0", 0))
                Case "merc"
                    If p.ContainsKey("lat_ts") Then
                        ' Scale on the equator that makes the latitude of true scale exact.
                        Dim ts = Num(p, "lat_ts") * Math.PI / 180, e2 = Es(p)
                        k = Math.Cos(ts) / Math.Sqrt(1 - e2 * Math.Sin(ts) ^ 2)
                    End If
                    add("scale_factor", k)
                    add("latitude_of_origin", 0) : add("central_meridian", Num(p, "lon_0", 0))
                Case "laea"
                    add("latitude_of_center", Num(p, "lat_0", 0)) : add("longitude_of_center", Num(p, "lon_0", 0))
                Case "omerc"
                    Dim alpha = Num(p, "alpha")
                    add("latitude_of_center", Num(p, "lat_0", 0)) : add("longitude_of_center", Num(p, "lonc", 0))
                    add("azimuth", alpha) : add("rectified_grid_angle", Num(p, "gamma", alpha)) : add("scale_factor", k)
                Case Else
                    add("latitude_of_origin", Num(p, "lat_0", 0)) : add("central_meridian", Num(p, "lon_0", 0)) : add("scale_factor", k)
            End Select
            add("false_easting", Num(p, "x_0", 0)) : add("false_northing", Num(p, "y_0", 0))
            Return l
        End Function
    End Class
End Namespace
