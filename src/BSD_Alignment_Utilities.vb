' Redraws an alignment as a lightweight polyline in model space of the active drawing, applies a
' bulge to each vertex that has one, and places the result on the named layer.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Public Class BSD_Alignment_Utilities

    Public Function RedrawAlignment(ByVal alignPTs(,) As Double, ByVal alignBulg() As Double, ByVal LayerName As String) As AcadLWPolyline
        Dim m_AcadDoc As AcadDocument
        m_AcadDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument
        Dim rtnAlignPline As AcadLWPolyline

        rtnAlignPline = m_AcadDoc.ModelSpace.AddLightWeightPolyline(plinepts)

        ' Bulge index i matches vertex column i of alignPTs, so alignBulg needs at least as many
        ' entries as alignPTs has columns. A zero bulge means a straight segment, which is left as
        ' created.
        For i = 0 To UBound(alignPTs, 2)
            If alignBulg(i) <> 0 Then
                rtnAlignPline.SetBulge(i, alignBulg(i))
            End If
        Next
        ' Any error from adding the layer is swallowed, so the layer assignment below still runs.
        Try
            m_AcadDoc.Layers.Add(LayerName)
        Catch ex As Exception

        End Try
        rtnAlignPline.Layer = LayerName
        rtnAlignPline.Update()
        Return rtnAlignPline
    End Function

End Class
