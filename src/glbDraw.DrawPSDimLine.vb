' Draws a dimension marker in paper space for a pressure line on plan profile sheets: one
' lightweight polyline centred just below (X, Y), spanning dist, with a tapered arrowhead at each
' end. It first gets the active drawing, then works out the vertices around a lowered centre point
' and packs them into a single coordinate array. Finally it sets the polyline's layer, arrow
' widths and the caller's xdata.
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports PMLJson
Imports SkylineGlobals
Imports ADODB
Imports ZALVITRO_SHP
Imports ZALVITROLicenseManagement

Partial Public Class glbDraw
    Public Sub DrawPSDimLine(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef SF As Double, ByRef layr As String, ByRef xdataType As Object, ByRef xdata As Object, ByVal textHeight As Double)
        ' Draws Dimension line for pressure lines on Plan Profile drawings

        Dim Ppoint As Object
        Dim Pptandpt As Object
        Dim pptandpt2 As Object
        Dim pt5 As Object
        Dim pt6 As Object
        Dim pt7 As Object
        Dim X2(11) As Double
        Dim NoPNcent As Object

        Dim NorthOnTop As Boolean = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

        Dim arrowscale As Double = US.GetSettings("AlignmentDB", "MatTable1", "ArrowScale", 1, "<DEFAULT>", "<NA>")

        ' SF is ByRef, so forcing it to 1 here also changes the caller's variable when viewport
        ' scaling is off.
        If bViewportScale = False Then
            SF = 1
        End If

        Dim Factor As Double = SF

        Dim pt(2) As Double

        pt(0) = X
        pt(1) = Y
        pt(2) = 0

        Try
            ' With no active drawing the user is told and nothing is drawn.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Sub
        End Try

        ' The centre point is lowered by 0.1 or 0.02 times the factor, depending on project type.
        If ProjType = 1 Then
            Ppoint = BSD_Acad_Utilities.PolarPoint(pt, D2R(270), 0.1 * Factor)
        Else
            Ppoint = BSD_Acad_Utilities.PolarPoint(pt, D2R(270), 0.02 * Factor)
        End If

        ' Only the text-height offset is scaled by Factor, while dist is used as given. For
        ' example, with dist 10, textHeight 1 and Factor 1, the inner points sit 4 from the centre
        ' and the ends sit 5.
        Pptandpt = BSD_Acad_Utilities.PolarPoint(Ppoint, D2R(180), (dist * 0.5) - textHeight * Factor)
        NoPNcent = BSD_Acad_Utilities.PolarPoint(Ppoint, D2R(180), (dist * 0.5) - textHeight * Factor)
        pptandpt2 = BSD_Acad_Utilities.PolarPoint(Ppoint, D2R(180), dist * 0.5)
        pt5 = BSD_Acad_Utilities.PolarPoint(Ppoint, 0.0, (dist * 0.5) - textHeight * Factor)
        pt6 = BSD_Acad_Utilities.PolarPoint(Ppoint, 0.0, (dist * 0.5) - textHeight * Factor)
        pt7 = BSD_Acad_Utilities.PolarPoint(Ppoint, 0.0, dist * 0.5)

        Dim objLayer As Object
        objLayer = ThisDrawing.Layers.Add(Trim(layr))

        ' Vertices 0 and 1 coincide, as do vertices 3 and 4, so the outer ends are vertices 2 and
        ' 5.
        X2(0) = Pptandpt(0)
        X2(1) = Pptandpt(1)

        X2(2) = NoPNcent(0)
        X2(3) = NoPNcent(1)


        X2(4) = pptandpt2(0)
        X2(5) = pptandpt2(1)


        X2(6) = pt5(0)
        X2(7) = pt5(1)

        X2(8) = pt6(0)
        X2(9) = pt6(1)

        X2(10) = pt7(0)
        X2(11) = pt7(1)

        Dim objLWPolyline5 As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline
        objLWPolyline5 = ThisDrawing.PaperSpace.AddLightWeightPolyline(X2)
        objLWPolyline5.Layer = Trim(layr)
        ' Segments 1 and 4 run from an inner point to an outer end, narrowing from 0.3 × Factor ×
        ' textHeight to zero to form the arrowheads (0.3 in the example above).
        objLWPolyline5.SetWidth(1, 0.3 * Factor * textHeight, 0)
        objLWPolyline5.SetWidth(4, 0.3 * Factor * textHeight, 0)

        ' xdataType and xdata are passed straight through as the type-code and value arrays that
        ' SetXData takes.
        objLWPolyline5.SetXData(xdataType, xdata)
        objLWPolyline5.Update()
        objLWPolyline5 = Nothing

        Exit Sub
    End Sub
End Class
