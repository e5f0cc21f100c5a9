Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autocad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Windows.Data
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports Autodesk.AutoCAD.Colors

Imports System.Drawing.Text
Imports System.Security.Permissions
Imports System.Linq
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices.Application


Partial Public Module AcadUtil
    ''' <summary>
    ''' The layout called lytname is made current, and the first floating Viewport found in its block record
    ''' gets a custom scale of 1/scale. That viewport then becomes the active one. If no layout has
    ''' that name, nothing changes, but the transaction still commits. The scale must be non-zero.
    ''' </summary>
    Public Sub ZoomVPToScale(ByVal scale As Double, ByVal lytname As String)

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Using dictlayout As DBDictionary =
          TryCast(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                For Each item As System.Collections.DictionaryEntry In dictlayout
                    Using lay As Layout = TryCast(tr.GetObject(DirectCast(item.Value, ObjectId), _
                                                        OpenMode.ForRead), Layout)
                        If lay.LayoutName = lytname Then
                            ' The layout has to be current so that the CVPORT value set below
                            ' refers to one of its viewports.
                            Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current.CurrentLayout = lay.LayoutName
                            Dim spacerec As BlockTableRecord = TryCast(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                            ' Only the first floating Viewport entity met in this record is changed,
                            ' because Exit For leaves the loop after it.
                            For Each objid As ObjectId In spacerec
                                Dim vp As Viewport = TryCast(tr.GetObject(objid, OpenMode.ForRead), Viewport)

                                If vp IsNot Nothing AndAlso vp.Number <> 1 Then
                                    ' The viewport was opened ForRead, so it must be upgraded
                                    ' before its properties can be written.
                                    vp.UpgradeOpen()
                                    ' A scale of 50 gives CustomScale = 1 / 50 = 0.02.
                                    vp.CustomScale = 1 / scale
                                    vp.Visible = True
                                    vp.On = True
                                    vp.UpdateDisplay()
                                    ' Switching to model space activates a viewport. CVPORT then
                                    ' chooses which one by its number.
                                    ed.SwitchToModelSpace()

                                    Autocad.SetSystemVariable("CVPORT", vp.Number)
                                    Exit For
                                End If
                            Next
                        End If
                    End Using
                Next
            End Using
            ' The viewport changes only last if the transaction commits.
            tr.Commit()
        End Using
    End Sub
    Public Class AutoCadColors
        Public Property Colornum As Integer
        Public Property color As System.Drawing.Color

    End Class
    Public Class AutoCadHatchPatterrns
        Public Property HatchName As String
        Public Property HatchImage As Object
    End Class
    ''' <summary>
    ''' The area-weighted centroid of a lightweight polyline. It fans triangles out from vertex 0
    ''' and adds a circular segment for every bulged segment.
    ''' </summary>
    Public Class Centroid
        ''' <summary>
        ''' ptArc sums area times centroid and dArcArea sums signed area, then one divides the
        ''' other. Signed areas let concave parts and inward arcs subtract. The polyline needs at
        ''' least one vertex, and the result is undefined when the total area is zero.
        ''' </summary>
        Public Function GetCentroid(ByVal poly As Polyline) As Point3d
            ' Reference for get centroid
            ' http://www.mathwords.com/c/centroid_polygon.htm

            Dim ptRef, ptArc As Point2d
            Dim dArcArea As Double
            Dim tmpBulge As Double
            Dim tmpArea As Double
            Dim tmpCen As Point2d

            ' Initializing ptRef as first vertex coordinates
            ptRef = poly.GetPoint2dAt(0)

            ' Initializing ptArc as origin point
            ptArc = New Point2d(0.0, 0.0)

            ' Initializing dArcArea as 0
            dArcArea = 0.0

            ' The loop below starts at vertex 1, so the bulge of segment 0 to 1 is handled here.
            tmpBulge = poly.GetBulgeAt(0)

            ' Get the number of vertex
            Dim vertexNumber As Integer = poly.NumberOfVertices - 1

            If tmpBulge <> 0.0 Then
                ' Calculate the area and centroid location for the arc
                ' Area = area
                ' Centroid.X = cenPt.X
                ' Centroid.Y = cenPt.Y
                Dim arcGeom() As Double = GetArcGeom(poly, tmpBulge, 0, 1)
                dArcArea = arcGeom(0)       ' calculate the algebric area of the arc
                ' This is a moment, centroid times area, not a point. It becomes a point only
                ' after the final division.
                ptArc = New Point2d(arcGeom(1) * arcGeom(0), arcGeom(2) * arcGeom(0))
            End If

            ' Create a loop for get all the triangle segment area and centroid
            For i As Integer = 1 To vertexNumber - 1
                ' Get area
                tmpArea = TriangleAlgebricArea(ptRef, poly.GetPoint2dAt(i), poly.GetPoint2dAt(i + 1))

                ' Get triangle centroid
                tmpCen = TriangleCentroid(ptRef, poly.GetPoint2dAt(i), poly.GetPoint2dAt(i + 1))
                ' The triangle centroid is weighted by its signed area.
                ptArc += (tmpCen * tmpArea).GetAsVector

                ' Add area to total area
                dArcArea += tmpArea

                ' Add the arc area
                tmpBulge = poly.GetBulgeAt(i)
                If tmpBulge <> 0.0 Then
                    Dim arcGeom() As Double = GetArcGeom(poly, tmpBulge, i, i + 1)
                    dArcArea += arcGeom(0)
                    ptArc += New Vector2d(arcGeom(1) * arcGeom(0), arcGeom(2) * arcGeom(0))
                End If
            Next

            ' Add arc compenents from last arc
            tmpBulge = poly.GetBulgeAt(vertexNumber)
            ' The closing segment, from the last vertex back to vertex 0, is included.
            If tmpBulge <> 0.0 Then
                Dim arcGeom() As Double = GetArcGeom(poly, tmpBulge, vertexNumber, 0)
                dArcArea += arcGeom(0)
                ptArc += New Vector2d(arcGeom(1) * arcGeom(0), arcGeom(2) * arcGeom(0))
            End If

            ' Calculate centroid of the polyline
            ptArc = ptArc.DivideBy(dArcArea)

            ' The 2D coordinates are in the polyline's plane. Elevation supplies Z, and
            ' PlaneToWorld maps the point to world coordinates.
            Dim outputPt As Point3d = New Point3d(ptArc.X, ptArc.Y, poly.Elevation)

            ' Return centroid point
            Return outputPt.TransformBy(Matrix3d.PlaneToWorld(poly.Normal))

        End Function

        ''' <summary>
        ''' Returns {signed area, centroid X, centroid Y} of the region between the chord and the
        ''' arc from index1 to index2.
        ''' </summary>
        Public Function GetArcGeom(ByVal pl As Polyline, ByVal bulge As Double, ByVal index1 As Integer, ByVal index2 As Integer) As Double()

            Dim arc As CircularArc2d = pl.GetArcSegment2dAt(index1)

            Dim dRad As Double = arc.Radius
            Dim cenPt As Point2d = arc.Center

            ' Bulge = tan(angle / 4), so a bulge of 1 gives π, a semicircle. A negative bulge
            ' gives a negative angle and a negative area.
            Dim dAngle As Double = 4 * Math.Atan(bulge)

            ' Segment area is r²(θ − sin θ) / 2. For r = 1 and θ = π this is π/2.
            Dim dArea As Double = ArcAlgebricArea(dRad, dAngle)

            Dim dCOG As Point2d = ArcCentroid(pl.GetPoint2dAt(index1), pl.GetPoint2dAt(index2), cenPt, dArea)

            Return New Double() {dArea, dCOG.X, dCOG.Y}

        End Function

        Function TriangleCentroid(ByVal p0 As Point2d, ByVal p1 As Point2d, ByVal p2 As Point2d) As Point2d
            ' Reference for get centroid
            ' http://www.mathwords.com/c/centroid_polygon.htm
            Return (p0 + p1.GetAsVector + p2.GetAsVector) / 3
        End Function

        ''' <summary>
        ''' The area is positive for counterclockwise order. For (0,0), (1,0), (0,1) it is 0.5.
        ''' </summary>
        Function TriangleAlgebricArea(ByVal p0 As Point2d, ByVal p1 As Point2d, ByVal p2 As Point2d) As Double
            ' Reference for get centroid
            ' http://www.mathwords.com/c/centroid_polygon.htm

            Return ((p1.X - p0.X) * (p2.Y - p0.Y) - (p2.X - p0.X) * (p1.Y - p0.Y)) / 2

        End Function

        Function ArcCentroid(ByVal start As Point2d, ByVal endpt As Point2d, ByVal cen As Point2d, ByVal tmpArea As Double) As Point2d
            ' Reference for get centroid
            ' http://www.mathwords.com/c/centroid_polygon.htm

            Dim Clength As Double = start.GetDistanceTo(endpt)
            Dim ang1 As Double = AngleFromTo(start, endpt)

            ' The centroid sits c³ / (12A) from the centre, perpendicular to the chord. For a unit
            ' semicircle, c = 2 and A = π/2, giving 8 / (6π) ≈ 0.424.
            Return Polar2d(cen, ang1 - Math.PI / 2, Clength * Clength * Clength / (12 * tmpArea))

        End Function

        Function ArcAlgebricArea(ByVal rad As Double, ByVal ang As Double) As Double
            Return rad * rad * (ang - Math.Sin(ang)) / 2
        End Function

        Function AngleFromTo(ByVal p1 As Point2d, ByVal p2 As Point2d) As Double
            Return (p2 - p1).Angle
        End Function

        Function Polar2d(ByVal org As Point2d, ByVal angle As Double, ByVal distance As Double) As Point2d
            ' Moves distance along X from org, then rotates about org by angle.
            Return New Point2d(org.X + distance, org.Y).RotateBy(angle, org)
        End Function
    End Class

End Module
