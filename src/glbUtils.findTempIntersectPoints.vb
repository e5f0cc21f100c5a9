' Intersection points are found between two polylines held as COM objects, and a 2-row point array
' is flattened into a coordinate list. findTempIntersectPoints maps each COM polyline to a
' database ObjectId through its handle. It then opens both in one transaction and fills the
' caller's collection with their crossings. Convert3Dto2D reads the class-level alignPTs and
' writes plinepts, with z always 0.
Imports System.Data.OleDb
Imports System.IO.Pipes
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DevExpress.XtraEditors.LookUpEdit
Imports Skyline.DataMigrator.idGEOPAK
Imports bsd_database_updates


Partial Public Class glbUtils
    Public Sub findTempIntersectPoints(ByRef lwPoly As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline,
                                       ByVal tempobj As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline,
                                       ByRef poly As Polyline, ByRef points As Point3dCollection)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim objid1 As ObjectId  ' for the temp polyline
        Dim objid2 As ObjectId  ' for the big polyline

        Try
            ' get ObjectId of temp polyline so it can be opened 
            Dim handlestring As Int64 = Convert.ToInt64(DirectCast(tempobj, Autodesk.AutoCAD.Interop.Common.IAcadLWPolyline).Handle, 16)
            Dim tempHandle As New Handle(handlestring)
            objid1 = db.GetObjectId(False, tempHandle, 0)

            ' IntersectWith projects both curves onto this plane, which passes through the current
            ' UCS origin and is normal to its Z axis.
            Dim plane As New Plane(ed.CurrentUserCoordinateSystem.CoordinateSystem3d.Origin,
                                   ed.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)

            Dim poly2 As Polyline

            ' get ObjectId of the polyline to be intersected
            Dim handlestring1 As Int64 = Convert.ToInt64(DirectCast(lwPoly, Autodesk.AutoCAD.Interop.Common.IAcadLWPolyline).Handle, 16)
            Dim lwepHandle As New Handle(handlestring1)
            objid2 = db.GetObjectId(False, lwepHandle, 0)

            Using myTrans As Transaction = db.TransactionManager.StartTransaction
                poly = DirectCast(myTrans.GetObject(objid1, OpenMode.ForRead), Polyline)
                poly2 = DirectCast(myTrans.GetObject(objid2, OpenMode.ForRead), Polyline)

                ' find intersection points of polyline to be divided and divider polyline
                poly.IntersectWith(poly2, Intersect.OnBothOperands, plane, points, IntPtr.Zero, IntPtr.Zero)
                myTrans.Commit()
            End Using

        Catch ex As System.Exception
            ' Failures show a message and are then passed on to the caller.
            MsgBox(ex.Message)
            Throw
        End Try
    End Sub

    Public Function Convert3Dto2D() As Long
        Dim i As Long
        Dim k As Long

        Try
            i = 0
            ' j is the last column index of alignPTs, so with a single point (j = 0) nothing is
            ' copied.
            Dim j As Long = UBound(alignPTs, 2)
            If j > 0 Then
                ' Each column fills three slots, so with j = 2 plinepts ends with nine values: x,
                ' y, 0 for each point.
                For k = 0 To j
                    'add x
                    ReDim Preserve plinepts(i)
                    plinepts(i) = alignPTs(0, k)
                    i = i + 1

                    'add y
                    ReDim Preserve plinepts(i)
                    plinepts(i) = alignPTs(1, k)
                    i = i + 1

                    'add z
                    ReDim Preserve plinepts(i)
                    plinepts(i) = 0
                    i = i + 1
                Next
            End If
            ' An exception skips this line, leaving the default return value 0, so 1 signals
            ' success.
            Convert3Dto2D = 1
        Catch ex As System.Exception
        End Try
    End Function


End Class
