' Creates AutoCAD dimensions and wipeouts, converts between 2D and 3D points, and turns old-style
' 2D polylines into lightweight polylines. Most routines work against the active document: they
' open their own transaction, append the new entity to paper space or the current space, and
' commit. DrawRadialDimensionLarge instead works inside a transaction the caller supplies. The
' dimension builders share the same text setup, which looks up a style in lstTextStyles and sizes
' text and arrows from it or from defaulttextsize. Failures are caught and reported as a null
' ObjectId or Nothing rather than thrown.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports preferences = Bsd.Controls.Preferences
Imports Autodesk.AutoCAD.Colors
Imports DevExpress.CodeParser
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils.Bars
Imports Bsd.UI
Imports Bsd.Database
Imports Bsd.Controls
Imports Bsd.UI.DialogManagers
Imports AcapDBApp
Imports Microsoft.Office
Imports BSE.Windows.Forms
Partial Public Module AcadUtil

  ''' <summary>
  ''' Builds a radial dimension in the current space (model or paper, whichever is active) from
  ''' centre cpt, chord point pt1 and leader length leg. If dimStyleName is not in the drawing,
  ''' nothing is created and a null ObjectId comes back.
  ''' </summary>
  Public Function DrawRadialDimension(ByVal cpt As Point3d, pt1 As Point3d, ByVal leg As Double, ByVal dimStyleName As String, Optional ByVal textoverride As String = "", Optional ByVal txtcolor As Integer = -1) As ObjectId
    Dim rtnvalue As ObjectId
    Try
      Dim ug As New clsDataBaseDefaultsUpdate
      Try
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acCurEd As Editor = acDoc.Editor
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()

          Dim acCurSpaceBlkTblRec As BlockTableRecord
          acCurSpaceBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)

          Dim acDimStyleTbl As DimStyleTable
          acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
          ' The jump skips Commit, so leaving the Using block disposes the transaction uncommitted
          ' and nothing is written.
          If acDimStyleTbl.Has(dimStyleName) = False Then
            rtnvalue = New ObjectId
            GoTo exitthefunction
          End If
          Dim acDimStyleTblRec As DimStyleTableRecord
          acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl(dimStyleName), OpenMode.ForRead)
          Dim rd = New Autodesk.AutoCAD.DatabaseServices.RadialDimension(cpt, pt1, leg, "", acDimStyleTblRec.ObjectId)
          rd.SetDatabaseDefaults()
          rd.Dimse1 = True
          rd.Dimse2 = True
          rd.Dimtih = False ' Text inside horizontal
          rd.Dimtix = True ' Force text inside extensions
          rd.Dimtad = 1 ' Text above
          rd.Dimtofl = True
          rd.Dimgap = defaulttextsize
          rd.Dimtad = 1 ' Text above dim
          ' An empty override keeps the measured value as the text; any other string replaces it.
          If textoverride <> "" Then rd.DimensionText = textoverride
          ' txtcolor is an AutoCAD Color Index; the default of -1 leaves the text colour to the
          ' dimension style.
          If txtcolor > -1 Then rd.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, CShort(txtcolor))
          ' The callout text style name comes from stored defaults and is matched against the
          ' loaded lstTextStyles; if nothing matches, text style and sizes stay as the dimension
          ' style has them.
          Dim acStyle As String = ug.GetDefaultValue("Style", "CalloutText")
          For i As Integer = 0 To lstTextStyles.Count - 1
            Dim dftTextstyle As TextStyle
            dftTextstyle = lstTextStyles(i)
            If dftTextstyle.TextStyleName = acStyle Then
              rd.TextStyleId = GetAcadTextStyle(acStyle)
              ' A FontSize of 0 falls back to defaulttextsize. For example, a FontSize of 0.2
              ' gives text height 0.2, arrow size 0.2 and vertical text offset 0.1.
              If dftTextstyle.FontSize = 0 Then
                rd.Dimtxt = defaulttextsize
                rd.Dimasz = defaulttextsize
                rd.Dimtvp = defaulttextsize / 2
              Else
                rd.Dimtxt = dftTextstyle.FontSize
                rd.Dimasz = dftTextstyle.FontSize
                rd.Dimtvp = dftTextstyle.FontSize / 2
              End If

              ' Only the first matching style entry is used.
              Exit For
            End If
          Next
          acCurSpaceBlkTblRec.AppendEntity(rd)
          acTrans.AddNewlyCreatedDBObject(rd, True)
          acTrans.Commit()
        End Using
      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        rtnvalue = New ObjectId
      End Try
    Catch ex As System.Exception
      rtnvalue = New ObjectId
    End Try
exitthefunction:
    Return rtnvalue
  End Function


  ''' <summary>
  ''' Adds a jogged (large) radial dimension to the current space using the caller's database and
  ''' transaction. It never commits, so the caller must commit tr for the dimension to persist. A
  ''' missing style or any exception ends the routine silently.
  ''' </summary>
  Public Sub DrawRadialDimensionLarge(ByVal db As Database, ByVal tr As Transaction, ByVal cpt As Point3d, ByVal pt1 As Point3d, pt2 As Point3d, pt3 As Point3d, ang As Double, ByVal dimStyleName As String)
    Try
      Try
        Dim acCurSpaceBlkTblRec As BlockTableRecord
        acCurSpaceBlkTblRec = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

        Dim acDimStyleTbl As DimStyleTable
        acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
        If acDimStyleTbl.Has(dimStyleName) = False Then
          Exit Sub
        End If
        Dim acDimStyleTblRec As DimStyleTableRecord
        acDimStyleTblRec = tr.GetObject(acDimStyleTbl(dimStyleName), OpenMode.ForRead)
        Dim rd = New Autodesk.AutoCAD.DatabaseServices.RadialDimensionLarge(cpt, pt1, pt2, pt3, ang, "", acDimStyleTblRec.ObjectId)
        rd.SetDatabaseDefaults()
        acCurSpaceBlkTblRec.AppendEntity(rd)
        tr.AddNewlyCreatedDBObject(rd, True)
      Catch ex As Autodesk.AutoCAD.Runtime.Exception
      End Try
    Catch ex As System.Exception
    End Try
  End Sub


  ''' <summary>
  ''' Builds a three-point angular dimension in paper space, using the database's current dimension
  ''' style, for the arc defined by centre, radius and start and end angles (radians, as the Arc
  ''' class expects).
  ''' </summary>
  Public Function DrawArcDimension(ByVal center As Point3d,
                                 ByVal StartAngle As Double,
                               ByVal EndAngle As Double,
                              ByVal ArcRadius As Double,
                              Optional ByVal textoverride As String = "",
                              Optional ByVal txtcolor As Integer = -1) As ObjectId
    Try
      Dim ug As New clsDataBaseDefaultsUpdate
      Try
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acCurEd As Editor = acDoc.Editor
        Dim etId As ObjectId
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()

          Dim acBlkTbl As BlockTable
          acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

          Dim acBlkTblRec As BlockTableRecord
          acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

          ' This Arc is never added to the database; it only serves to compute the arc's start and
          ' end points from the angles.
          Dim myArc As Arc = New Arc()
          myArc.Center = center
          myArc.Radius = ArcRadius
          myArc.StartAngle = StartAngle
          myArc.EndAngle = EndAngle

          'Add a dimension for the arc


          Dim arcCenter As Point3d
          ' Midpoint of the chord, (start + end) / 2. For example, start (10,0) and end (0,10)
          ' give (5,5). It is passed as the point that locates the dimension arc.
          arcCenter = myArc.StartPoint.Add(myArc.EndPoint.GetAsVector()).MultiplyBy(0.5)
          Dim ad As Autodesk.AutoCAD.DatabaseServices.Point3AngularDimension = New Point3AngularDimension(myArc.Center, myArc.StartPoint, myArc.EndPoint, arcCenter, "", acCurDb.Dimstyle)
          ad.Dimse1 = True
          ad.Dimse2 = True
          ad.Dimtih = False ' Text inside horizontal
          ad.Dimtix = True ' Force text inside extensions
          ad.Dimtad = 1 ' Text above
          ad.Dimtofl = True
          ad.Dimgap = defaulttextsize
          ad.Dimtad = 1 ' Text above dim
          If textoverride <> "" Then ad.DimensionText = textoverride
          If txtcolor > -1 Then ad.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, CShort(txtcolor))
          Dim acStyle As String = ug.GetDefaultValue("Style", "CalloutText")
          For i As Integer = 0 To lstTextStyles.Count - 1
            Dim dftTextstyle As TextStyle
            dftTextstyle = lstTextStyles(i)
            If dftTextstyle.TextStyleName = acStyle Then
              ad.TextStyleId = GetAcadTextStyle(acStyle)
              If dftTextstyle.FontSize = 0 Then
                ad.Dimtxt = defaulttextsize
                ad.Dimasz = defaulttextsize
                ad.Dimtvp = defaulttextsize / 2
              Else
                ad.Dimtxt = dftTextstyle.FontSize
                ad.Dimasz = dftTextstyle.FontSize
                ad.Dimtvp = dftTextstyle.FontSize / 2
              End If

              Exit For
            End If
          Next
          etId = acBlkTblRec.AppendEntity(ad)
          acTrans.AddNewlyCreatedDBObject(ad, True)
          acTrans.Commit()
        End Using

        ' On success the id of the appended dimension is returned; any caught exception returns a
        ' null ObjectId instead.
        Return etId
      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Return New ObjectId
      End Try
    Catch ex As System.Exception
      Return New ObjectId
    End Try

  End Function

  ''' <summary>
  ''' Builds a linear dimension in paper space between startpoint and endpoint, measured along
  ''' rotation (radians) and styled with the database's current dimension style. It returns the new
  ''' id, or a null ObjectId on any exception.
  ''' </summary>
  Public Function DrawRotatedDimension(ByVal startpoint As Point3d, ByVal endpoint As Point3d, ByVal rotation As Double, Optional ByVal txtplacement As Double = 0, Optional ByVal textoverride As String = "", Optional ByVal txtcolor As Integer = -1, Optional ByVal textstyle As String = "") As ObjectId

    Try
      Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      Dim acCurDb As Database = acDoc.Database
      Dim rotatedDim As New RotatedDimension
      Dim rtnid As ObjectId
      Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

        Using rotatedDim
          rotatedDim.DimensionStyle = acCurDb.Dimstyle
          rotatedDim.XLine1Point = startpoint
          rotatedDim.XLine2Point = endpoint
          rotatedDim.Rotation = rotation
          ' Placing the dimension line point on startpoint puts the dimension line through the
          ' first extension point, so extension lines have zero length and are suppressed just
          ' below.
          rotatedDim.DimLinePoint = startpoint
          rotatedDim.Dimtih = False ' Text inside horizontal
          rotatedDim.Dimtix = True 'Force text inside extensions
          rotatedDim.Dimse1 = True
          rotatedDim.Dimse2 = True
          rotatedDim.Dimtad = 1 ' Text above dim
          rotatedDim.Dimtofl = True
          rotatedDim.Dimgap = defaulttextsize
          rotatedDim.Dimtad = 1
          If textoverride <> "" Then rotatedDim.DimensionText = textoverride
          If txtcolor > -1 Then rotatedDim.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, CShort(txtcolor))

          ' Unlike the other dimension builders, the text style comes from the textstyle argument;
          ' with the default empty name it matches no entry and the style's text settings are
          ' kept.
          Dim stylename As String = textstyle

          For i As Integer = 0 To lstTextStyles.Count - 1
            Dim dftTextstyle As TextStyle
            dftTextstyle = lstTextStyles(i)
            If dftTextstyle.TextStyleName = stylename Then
              rotatedDim.TextStyleId = GetAcadTextStyle(stylename)
              If dftTextstyle.FontSize = 0 Then
                rotatedDim.Dimtxt = defaulttextsize
                rotatedDim.Dimasz = defaulttextsize
                rotatedDim.Dimtvp = defaulttextsize / 2
              Else
                rotatedDim.Dimtxt = dftTextstyle.FontSize
                rotatedDim.Dimasz = dftTextstyle.FontSize
                rotatedDim.Dimtvp = dftTextstyle.FontSize / 2
              End If

              Exit For
            End If
          Next
          rtnid = acBlkTblRec.AppendEntity(rotatedDim)
          acTrans.AddNewlyCreatedDBObject(rotatedDim, True)
          ' Runs after the entity is appended, so a nonzero txtplacement replaces the
          ' defaulttextsize gap set earlier.
          If txtplacement <> 0 Then
            rotatedDim.Dimgap = txtplacement
          End If
        End Using
        acTrans.Commit()
      End Using
      Return rtnid
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      Return New ObjectId
    Catch ex As System.Exception
      Return New ObjectId
    End Try

  End Function

  ''' <summary>
  ''' Creates a wipeout in paper space whose boundary is pts. It returns the new Wipeout, or Nothing
  ''' if any exception occurs.
  ''' </summary>
  Public Function DrawWipeout(ByVal pts As Point2dCollection) As Wipeout
    Dim rtnvalue As Wipeout
    Try
      Dim newWipeout As Wipeout = Nothing
      Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      Dim acCurDb As Database = acDoc.Database
      Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
        Dim BlkTbl As BlockTable = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim BlkTblRec As BlockTableRecord = acTrans.GetObject(BlkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
        Dim addedWipeout As New Wipeout
        addedWipeout.SetDatabaseDefaults(acCurDb)
        ' The vector is the boundary's normal; only its direction along +Z matters, not its
        ' length.
        addedWipeout.SetFrom(pts, New Vector3d(0, 0, 0.1))
        BlkTblRec.AppendEntity(addedWipeout)
        acTrans.AddNewlyCreatedDBObject(addedWipeout, True)
        ' The returned object comes from a transaction that is committed and disposed. Any change
        ' to it should be made by reopening it through its ObjectId in a new transaction.
        newWipeout = addedWipeout

        acTrans.Commit()
      End Using
      rtnvalue = newWipeout
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      rtnvalue = Nothing
    Catch ex As System.Exception
      rtnvalue = Nothing
    End Try
    Return rtnvalue
  End Function


  ''' <summary>
  ''' Lifts a 2D point onto the XY plane with Z = 0, e.g. (3,4) becomes (3,4,0).
  ''' </summary>
  Public Function Convert2DPointTo3D(ByVal pt As Point2d) As Point3d
    Dim rtnvalue As Autodesk.AutoCAD.Geometry.Point3d
    Try

      rtnvalue = New Autodesk.AutoCAD.Geometry.Point3d(pt.X, pt.Y, 0)

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      rtnvalue = New Point3d
    Catch ex As System.Exception
      rtnvalue = New Point3d
    End Try
    Return rtnvalue
  End Function

  ''' <summary>
  ''' Drops the Z coordinate without projecting along any other axis, e.g. (3,4,7) becomes (3,4).
  ''' </summary>
  Public Function Convert3DPointTo2D(ByVal pt As Point3d) As Point2d
    Dim rtnvalue As Autodesk.AutoCAD.Geometry.Point2d
    Try

      rtnvalue = New Autodesk.AutoCAD.Geometry.Point2d(pt.X, pt.Y)

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      rtnvalue = New Point2d
    Catch ex As System.Exception
      rtnvalue = New Point2d
    End Try
    Return rtnvalue
  End Function

  ''' <summary>
  ''' Replaces an old-style 2D polyline with an equivalent lightweight polyline in the same owning
  ''' block. For any other entity type it commits nothing and returns Nothing.
  ''' </summary>
  Public Function ConvertToLwPolyline(ByVal id As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.Polyline
    Try
      Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      Dim acDb As Database = acDoc.Database
      Using tr As Transaction = acDb.TransactionManager.StartTransaction()
      ' TryCast yields Nothing for entities that are not Polyline2d, so other entity types fall
      ' through untouched.
      Dim pl As Polyline2d = TryCast(tr.GetObject(id, OpenMode.ForWrite), Polyline2d)
      If Not pl Is Nothing Then

          Dim btr As BlockTableRecord = CType(tr.GetObject(pl.OwnerId, OpenMode.ForWrite), BlockTableRecord)

          Dim lwPl As New Polyline()

          ' With False the original's id is not transferred, so the new polyline gets its own id.
          ' That is why it must be appended and registered below while the original is erased. Any
          ' stored reference to the old id now points to an erased object.
          lwPl.ConvertFrom(pl, False)
          pl.Erase()

          btr.AppendEntity(lwPl)
          tr.AddNewlyCreatedDBObject(lwPl, True)

          ' The returned polyline is the in-memory object from this transaction; reopen it by its
          ' ObjectId before changing it after Commit.
          ConvertToLwPolyline = lwPl

          tr.Commit()

      End If
      End Using
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      ' Only AutoCAD runtime errors are caught and shown in a message box, leaving the function
      ' result as Nothing; other exceptions propagate to the caller.
      MsgBox(ex.Message)
    End Try

  End Function


End Module
