' Draws an annotation leader and an alignment centerline into the active AutoCAD drawing.
' DrawPSAnnotationLeader uses the managed transaction API to build an MText multileader in paper
' space, and can first map a model-space point through the viewport. Draw3DAlign and DrawAlign use
' the COM document held in ThisDrawing. They draw the shared alignPTs vertices in model space as a
' 3D polyline or as a lightweight polyline with widths and bulges from alignBulg. Both tag the
' polyline with extended data built from DwgDB and alignID and place it on the layer read from the
' US settings.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Acaapp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class glbDraw
    ''' <summary>
    ''' Returns True unless the transaction block throws. The point arguments are read as indexed
    ''' arrays, and only elements 0 and 1 are used, so Z is always drawn as 0.
    ''' </summary>
    Public Function DrawPSAnnotationLeader(ByVal ptInsertion As Object, ByVal ptText As Object, ByVal strText As String, ByVal textStyle As Long, ByVal bDrawBox As Boolean, ByVal SF As Double, ByVal xdata As ResultBuffer, Optional bDrawViewPortAnnot As Boolean = False) As Boolean
        Dim bRes As Boolean = True
        ' With viewport scaling off, the text style uses the unscaled text height.
        If bViewportScale = False Then
            SF = 1
        End If
        Dim txtFormat As TORRAVIO_TextStyle = GetTextStyle(textStyle)
        ' For either US unit type, US.ChangeDefaults is called with Metric before the text style
        ' is built.
        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.USServey Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.USEngineering Then
            US.ChangeDefaults(TORRAVIO_DataTypes.ProjectUnitType.Metric)
        End If

        Dim id As ObjectId = BSD_Acad_Utilities.CreateTextStyle(txtFormat, SF, True)
        CreateLayer("ANNOTATIONS", txtFormat.Color, "Continuous")
        'Start a transaction with the TransactionManager
        Dim doc As Document = Acaapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ptvport As Object = Nothing

        Try
            Using t As Transaction = db.TransactionManager.StartTransaction()
                'Open the Block table record for read
                Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForRead)

                'Open the Block table record Paper space for write
                Dim btr As BlockTableRecord = t.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

                ' Model space must be active while ptInsertion is translated to paper space.
                ' ptText is then moved at angle 0 by the X gap to the translated point; for
                ' example, a viewport X of 4 and a text X of 10 pass a distance of -6.
                If bDrawViewPortAnnot = True Then
                    doc.Editor.SwitchToModelSpace()
                    ptvport = BSD_Acad_Utilities.TranslatePointToPaperSpace(ptInsertion, Nothing)
                    ptText = BSD_Acad_Utilities.PolarPoint(ptText, 0, ptvport(0) - ptText(0))
                End If

                'Create a multi-leader object
                Dim mldr As New MLeader()
                ' The database defaults are applied first so that the fixed landing, dogleg and
                ' arrow values set below override them; these values are not multiplied by SF.
                mldr.SetDatabaseDefaults()
                mldr.ContentType = ContentType.MTextContent
                mldr.Annotative = AnnotativeStates.NotApplicable
                mldr.EnableLanding = True
                mldr.LandingGap = 0.05
                mldr.DoglegLength = 0.5
                mldr.ArrowSize = 50

                'Create the text that will provide the MLeader's contents.
                Dim mtxt As New MText()
                mtxt.TextStyleId = id
                ' SetFromStyle copies the style's settings, so the explicit Height below must come
                ' after it to take effect.
                mtxt.SetFromStyle()
                mtxt.Contents = strText
                ' A missing text layer is created with color 0. This differs from the ANNOTATIONS
                ' layer above, which takes the format's color.
                If DoesLayerExist(txtFormat.Layer) = False Then CreateLayer(txtFormat.Layer, 0, "Continuous")
                mtxt.Layer = txtFormat.Layer
                mtxt.Height = txtFormat.Height
                mtxt.Attachment = AttachmentPoint.BottomLeft
                mtxt.BackgroundFill = True
                ' Because UseBackgroundColor is True, the mask shows the drawing background color
                ' rather than color index 1.
                mtxt.BackgroundFillColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
                mtxt.UseBackgroundColor = True
                If bDrawBox = True Then mtxt.ShowBorders = True
                ' The same xdata buffer is attached to both the MText and the multileader.
                mtxt.XData = xdata
                mtxt.Attachment = AttachmentPoint.BottomLeft

                'Create a leader and a leader line
                Dim leadID As Integer = mldr.AddLeader()
                Dim leadLineID As Integer = mldr.AddLeaderLine(leadID)

                'Define the leader line with 2 vertices
                If bDrawViewPortAnnot = True Then
                    mldr.AddFirstVertex(leadLineID, New Autodesk.AutoCAD.Geometry.Point3d(ptvport(0), ptvport(1), 0))
                Else
                    mldr.AddFirstVertex(leadLineID, New Autodesk.AutoCAD.Geometry.Point3d(ptInsertion(0), ptInsertion(1), 0))
                End If

                mldr.AddLastVertex(leadLineID, New Autodesk.AutoCAD.Geometry.Point3d(ptText(0), ptText(1), 0))
                ' Follows the line weight of the leader's layer.
                mldr.LeaderLineWeight = LineWeight.ByLayer
                mldr.Layer = txtFormat.Layer
                mldr.XData = xdata
                'Attach the MText contents
                mldr.MText = mtxt

                'Add the new object to the block table record and the transaction
                btr.AppendEntity(mldr)
                t.AddNewlyCreatedDBObject(mldr, True)

                ' If Commit is skipped, disposing the transaction aborts it and the leader is
                ' discarded.
                t.Commit()
            End Using
        Catch ex As System.Exception
            If Debugger.IsAttached = True Then
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Else
                System.Windows.Forms.MessageBox.Show("Error generating annotation leaders.")
            End If
            bRes = False
        Finally
            ' This runs after an error as well, so the editor always returns to paper space after
            ' viewport annotation.
            If bDrawViewPortAnnot = True Then doc.Editor.SwitchToPaperSpace()
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Returns the new polyline's EntityName. It returns Nothing when no document is open or any
    ''' step throws; the error is only shown in a message box.
    ''' </summary>
    Public Function Draw3DAlign(Optional ByRef zoomto As Boolean = False) As String
        Dim wa As AcadLayer
        Dim apline As Acad3DPolyline
        Dim alignlayer As String
        Dim alignwidth As Double
        Dim pminpoint As Object
        Dim pmaxpoint As Object

        ' The type codes and values are parallel arrays of equal length. Code 1001 names the xdata
        ' application, and the two 1000 entries hold DwgDB and alignID as strings.
        Dim alignxdata(2) As Short
        Dim alignxvalue(2) As Object


        Try

            'set up the information for the align vertices
            With US
                alignlayer = .GetSettings("AlignmentDB", "Regenerate", "PolyLayer", "ALIGNMENT_CL", , "<NA>")
                alignwidth = .GetSettings("AlignmentDB", "Regenerate", "PolyWidth", "1.00", , "<NA>")
            End With

            alignxdata(0) = 1001
            alignxvalue(0) = "ALIGNDB_CLREP092703"
            alignxdata(1) = 1000
            alignxvalue(1) = DwgDB
            alignxdata(2) = 1000
            alignxvalue(2) = alignID

            Try
                ThisDrawing = DocumentExtension.GetAcadDocument(Acaapp.DocumentManager.MdiActiveDocument)
            Catch ex As System.Exception
                MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
                Exit Function
            End Try

            ' The xdata application name is passed here before any new geometry is drawn.
            DeleteTextLineInsertModelspace(alignxvalue(0))
            ' The layer is added under the same trimmed name that is assigned to the polyline
            ' below, so the assignment refers to this layer.
            wa = ThisDrawing.Layers.Add(Trim(alignlayer))

            'add the alignment layer and draw a 3D Polyline

            plinepts = bsd_util.ConvertAll3D(alignPTs)
            ' Add3DPoly reads the converted array as consecutive x, y, z triples.
            apline = ThisDrawing.ModelSpace.Add3DPoly(plinepts)

            apline.SetXData(alignxdata, alignxvalue)
            apline.Layer = Trim(alignlayer)

            ' Update regenerates the entity before its bounding box is read for the zoom.
            apline.Update()


            If zoomto = True Then

                ' The corners come back through the two Object arrays. Model is made the active
                ' layout first because the polyline lives in model space.
                apline.GetBoundingBox(pminpoint, pmaxpoint)
                ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
                ThisDrawing.Application.ZoomWindow(pminpoint, pmaxpoint)

            End If


            wa = Nothing
            Return apline.EntityName

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Draws the same alignment as a lightweight polyline, applying the configured width and the
    ''' stored bulges to each vertex. Its return value and failure behavior match Draw3DAlign.
    ''' </summary>
    Public Function DrawAlign(Optional ByRef zoomto As Boolean = False) As String
        Dim wa As AcadLayer
        Dim i As Integer
        Dim apline As AcadLWPolyline
        Dim alignlayer As String
        Dim alignwidth As Double
        Dim pminpoint As Object
        Dim pmaxpoint As Object

        Dim alignxdata(2) As Short
        Dim alignxvalue(2) As Object


        Try

            'set up the information for the align vertices
            With US
                alignlayer = .GetSettings("AlignmentDB", "Regenerate", "PolyLayer", "ALIGNMENT_CL", , "<NA>")
                alignwidth = .GetSettings("AlignmentDB", "Regenerate", "PolyWidth", "1.00", , "<NA>")
            End With

            alignxdata(0) = 1001
            alignxvalue(0) = "ALIGNDB_CLREP092703"
            alignxdata(1) = 1000
            alignxvalue(1) = DwgDB
            alignxdata(2) = 1000
            alignxvalue(2) = alignID

            Try
                ThisDrawing = DocumentExtension.GetAcadDocument(Acaapp.DocumentManager.MdiActiveDocument)
            Catch ex As System.Exception
                MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
                Exit Function
            End Try

            DeleteTextLineInsertModelspace(alignxvalue(0))
            wa = ThisDrawing.Layers.Add(Trim(alignlayer))

            'add the alignment layer and draw a lightweight Polyline

            plinepts = bsd_util.ConvertAll(alignPTs)
            ' AddLightWeightPolyline reads the converted array as x, y pairs, so one vertex is
            ' made per alignPTs column.
            apline = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)

            ' Vertices are counted along the second dimension of alignPTs; for example,
            ' alignPTs(2, 4) gives indices 0 to 4. alignBulg must have at least that many entries.
            ' A bulge of 0 means a straight segment, so it is left unset.
            For i = 0 To UBound(alignPTs, 2)
                ' Start and end width are both set to the configured width, so every segment has a
                ' uniform width.
                apline.SetWidth(i, alignwidth, alignwidth)
                If alignBulg(i) <> 0 Then apline.SetBulge(i, alignBulg(i))
            Next

            apline.SetXData(alignxdata, alignxvalue)
            apline.Layer = Trim(alignlayer)

            apline.Update()


            If zoomto = True Then

                apline.GetBoundingBox(pminpoint, pmaxpoint)
                ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
                ThisDrawing.Application.ZoomWindow(pminpoint, pmaxpoint)

            End If


            wa = Nothing
            ' Any error is reported, a partly built polyline is removed, and the function returns Nothing.
            Return apline.EntityName

        Catch ex As System.Exception
            If apline IsNot Nothing Then apline.Delete()
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Function

End Class
