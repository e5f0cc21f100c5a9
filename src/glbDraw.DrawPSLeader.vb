' Draws a station leader in paper space from a model-space point to the middle of a text object.
' DrawPSLeader reads layer, vertex-count, gap and percentage settings through US.GetSettings. It
' maps the point into paper space through the active viewport and asks GetDbTextBoundingBox for
' the text extents. It then builds a three- or four-vertex polyline and adds it only if the point
' is far enough from the text. Model space is active around the coordinate mapping, and the
' polyline carries xdata and the configured layer.
Imports ADODB
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw
    ''' <summary>
    ''' vp is a world point, and SF scales every gap and the minimum length; a piflag of 1 sends the
    ''' leader to a layer named after the setting plus "_PI".
    ''' </summary>
    Public Sub DrawPSLeader(ByRef vp As Object, ByRef txt As AcadText, ByRef SF As Double, ByRef appname As String, ByRef ind As Integer, ByRef piflag As Integer)
        Dim resBType(3) As Short 'result buffer
        Dim resBVal(3) As Object 'result buffer
        ' Xdata layout: group 1001 holds the application name first, then three 1000 string
        ' entries hold DwgDB, alignID and ind, so ind is stored as text.
        resBType(0) = 1001
        resBVal(0) = appname
        resBType(1) = 1000
        resBVal(1) = DwgDB
        resBType(2) = 1000
        resBVal(2) = alignID
        resBType(3) = 1000
        resBVal(3) = ind

        Dim acadUt As AcadUtility
        Dim clgap As Double

        Dim ull(2) As Double
        Dim lrr(2) As Double

        ThisDrawing = Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        Dim clr() As Double
        Dim pvpt As AcadPolyline
        Dim clgp As String
        Dim DB As String = "AlignmentDB"
        Dim SCT As String = "SheetExtract"
        Dim PST As String = "StationLeaderLayer"
        Dim DF As String = "Station_Leader"
        Dim PS As String = "<DEFAULT>"
        Dim PN As String = "<NA>"

        clgp = US.GetSettings(DB, SCT, PST, DF, PS, PN)
        Dim llinecnt As String
        Dim DBL As String = "AlignmentDB"
        Dim SCL As String = "SheetExtract"
        Dim PSL As String = "StationLeaderPNTS"
        Dim DVL As String = "2"
        Dim PSS As String = "<DEFAULT>"
        Dim PNS As String = "<NA>"

        llinecnt = US.GetSettings(DBL, SCL, PSL, DVL, PSS, PNS)
        ' A value of "3" gives 12 coordinates (four vertices); any other value gives 9 coordinates
        ' (three vertices), with no elbow before the text.
        If llinecnt = "3" Then
            ReDim clr(11)
        Else
            ReDim clr(8)
        End If
        Dim cgp As String
        Dim txtgap As Double
        ' Units 1 and 4 use the first pair of defaults; the other units use the same lengths
        ' multiplied by 0.0254.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            cgp = "0.0625"
            txtgap = "0.25"
        Else
            cgp = "0.0015875"
            txtgap = "0.00635"
        End If

        Dim DBF As String = "AlignmentDB"
        Dim SCF As String = "SheetExtract"
        Dim PSCG As String = "StationLeaderClgap"
        Dim DVCG As String = cgp
        Dim PSCP As String = "<DEFAULT>"
        Dim PNCP As String = "<NA>"
        Dim clsgap As String

        clsgap = US.GetSettings(DBF, SCF, PSCG, DVCG, PSCP, PNCP)
        Dim DBT As String = "AlignmentDB"
        Dim SCT1 As String = "SheetExtract"
        Dim PSTF As String = "StationLeadertxtgap"
        Dim DVT As Object = txtgap
        Dim PSTP As String = "<DEFAULT>"
        Dim PNTP As String = "<NA>"
        Dim txtgp As String

        txtgp = US.GetSettings(DBT, SCT1, PSTF, DVT, PSTP, PNTP)
        Dim DBP As String = "AlignmentDB"
        Dim ACT As String = "SheetExtract"
        Dim PSP As String = "StationLeaderClpercent"
        Dim DVP As String = "25"
        Dim PSPs As String = "<DEFAULT>"
        Dim PNPs As String = "<NA>"
        Dim clgpc As String

        ' Both percentages come back as strings and are divided by 100 when used, so 25 places a
        ' vertex a quarter of the way along its span.
        clgpc = US.GetSettings(DBP, ACT, PSP, DVP, PSPs, PNPs)
        Dim DBTP As String = "AlignmentDB"
        Dim ACT2 As String = "SheetExtract"
        Dim PSPT As String = "StationLeaderTXTpercent"
        Dim DVPT As String = "25"
        Dim PSPTs As String = "<DEFAULT>"
        Dim PNPTs As String = "<NA>"
        Dim clbcpt As String

        clbcpt = US.GetSettings(DBTP, ACT2, PSPT, DVPT, PSPTs, PNPTs)
        If piflag = 1 Then
            clgp = clgp & "_PI"
        End If
        Dim pslayer As AcadLayer
        pslayer = ThisDrawing.Layers.Add(Trim(clgp))

        acadUt = ThisDrawing.Utility

        ' Model space must be active in the viewport for the display-to-paper coordinate
        ' translation below; it is switched off again after the polyline is added.
        ThisDrawing.MSpace = True
        Dim vport As AcadPViewport
        vport = ThisDrawing.ActivePViewport
        Dim oo
        Dim d0u As Double
        Dim d1u As Double
        ' The two-step translation maps the world point into the active viewport's display
        ' coordinates and then into paper space, so oo is in the same space as the text extents.
        oo = acadUt.TranslateCoordinates(vp, AcCoordinateSystem.acWorld, AcCoordinateSystem.acDisplayDCS, 0)
        oo = acadUt.TranslateCoordinates(oo, AcCoordinateSystem.acDisplayDCS, AcCoordinateSystem.acPaperSpaceDCS, 0)
        'convert varpoint to paper space coordinates
        'get bounding box of text

        GetDbTextBoundingBox(txt, ll:=ull, UR:=lrr)
        ' The setting strings are converted to Double here; the box grows by the text gap above
        ' and below, so the leader stops short of the glyphs.
        lrr(1) = lrr(1) + txtgp * SF
        ull(1) = ull(1) - txtgp * SF

        ' Sets both X values to the box midpoint; for example, left 4 and right 10 give 4 - (4 -
        ' 10)/2 = 7, so the leader ends at the text's horizontal centre.
        ull(0) = ull(0) - (ull(0) - lrr(0)) / 2
        lrr(0) = ull(0)


        ' A box bottom below the point means the text lies below, so the leader runs down to the
        ' box top; otherwise it runs up to the box bottom. d0u is the vertical distance checked
        ' later against the minimum.
        If ull(1) < oo(1) Then
            d0u = oo(1) - lrr(1)
            clr(0) = oo(0)
            clr(1) = oo(1) - clsgap * SF
            clr(2) = 0#
            clr(3) = oo(0)
            'compute perpendicular intersection point on leader line
            clr(4) = oo(1) - (clr(1) - lrr(1)) * (clgpc / 100)
            clr(5) = 0#

            If llinecnt = "3" Then
                clr(6) = lrr(0)
                ' The elbow vertex sits at the text centre X, the configured percentage of the way
                ' from the box top toward the point.
                clr(7) = lrr(1) + (oo(1) - lrr(1)) * (clbcpt / 100)
                clr(8) = 0.0#
                clr(9) = lrr(0)
                clr(10) = lrr(1)
                clr(11) = 0.0#
            Else
                clr(6) = lrr(0)
                clr(7) = lrr(1)
                clr(8) = 0.0#
            End If

        Else
            d0u = ull(1) - oo(1)
            clr(0) = oo(0)
            clr(1) = oo(1) + clsgap * SF
            clr(2) = 0#
            clr(3) = oo(0)
            'compute perpendicular intersection point on leader line
            clr(4) = oo(1) + (ull(1) - oo(1)) * (clgpc / 100)
            clr(5) = 0#

            If llinecnt = "3" Then
                clr(6) = ull(0)
                clr(7) = ull(1) - (ull(1) - oo(1)) * (clbcpt / 100) - clgap * SF

                clr(8) = 0.0#
                clr(9) = ull(0)
                clr(10) = ull(1)
                clr(11) = 0.0#
            Else
                clr(6) = ull(0)
                clr(7) = ull(1)
                clr(8) = 0.0#

            End If
        End If


        If ProjUnits = 1 Or ProjUnits = 4 Then
            d1u = 0.15
        Else
            d1u = 0.00381
        End If

        ' Leaders shorter than the scaled minimum are skipped; for example, with units 1 and SF 1
        ' the point must be more than 0.15 from the text edge.
        If d0u > d1u * SF Then
            pvpt = ThisDrawing.PaperSpace.AddPolyline(clr)
            pvpt.SetXData(resBType, resBVal)
            pvpt.Layer = pslayer.Name

            pvpt = Nothing
        End If
        ThisDrawing.MSpace = False
        vport = Nothing


        Err.Clear()


    End Sub
    ''' <summary>
    ''' ll and UR are passed ByVal but are arrays, so writing their elements fills the caller's
    ''' arrays; only indices 0 and 1 are set.
    ''' </summary>
    Public Sub GetDbTextBoundingBox(ByRef txt As AcadText, ByVal ll() As Double, ByVal UR() As Double)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim dbObjId As ObjectId
        ' The COM handle is a hexadecimal string; parsing it in base 16 builds a database Handle
        ' that resolves to the ObjectId of the same text.
        Dim hand As Long = Convert.ToInt64(txt.Handle, 16)
        Dim han As New Handle(hand)


        dbObjId = db.GetObjectId(False, han, 0)

        tr = db.TransactionManager.StartTransaction
        Using tr
            ' Open the text for read
            Dim dbtxt As DBText
            ' The transaction is used only to read GeometricExtents, so committing it leaves the
            ' drawing unchanged.
            dbtxt = TryCast(tr.GetObject(dbObjId, OpenMode.ForRead), DBText)
            Dim ext As Extents3d = dbtxt.GeometricExtents
            Dim minPt As Autodesk.AutoCAD.Geometry.Point3d = ext.MinPoint
            Dim maxPt As Autodesk.AutoCAD.Geometry.Point3d = ext.MaxPoint
            ll(0) = minPt.X
            ll(1) = minPt.Y
            UR(0) = maxPt.X
            UR(1) = maxPt.Y

            tr.Commit()
        End Using
    End Sub


End Class
