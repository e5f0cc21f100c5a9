' Helpers for AutoCAD drawing work: picking a normalized selection window, looking up space,
' viewport and text-style data, reading xdata, toggling highlight and layer visibility, bringing
' in block definitions and linetypes, and testing whether a 2D point lies inside a polyline. Most
' routines act on the active document and open their own transaction, so they can be called in any
' order. Text-style routines share module-level state (lstTextStyles, defaulttextsize,
' DrawingTextStyles). The point-in-polyline test builds a closed vertex array and hands it to a
' winding-number routine, which uses a signed cross product. Many routines swallow exceptions and
' return a default value instead.
Imports System.IO
Imports System.Collections.ObjectModel

Imports Autodesk.AutoCAD.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices.TypedValue
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal


Partial Public Module AcadUtil

    ''' <summary>
    ''' Asks for two corners and returns them reordered so element 0 is the lower-left and element 1
    ''' the upper-right. For example, picks (10,2) then (4,8) give (4,2) and (10,8). Each Z is kept
    ''' from its own pick, not sorted. An AutoCAD exception during picking returns Nothing, so
    ''' callers must check before indexing.
    ''' </summary>
    Public Function GetSelectionWindow(ByVal selectitem As String) As Autodesk.AutoCAD.Geometry.Point3d()
        Dim rtnPoint(1) As Point3d
        Try
            Dim p1, p3 As Point3d
            p1 = GetPointFromUser("Select Corner of " & selectitem)
            ' The first pick is passed as the base point for the opposite-corner prompt.
            p3 = GetCornerFromUser("Select Opposite Corner of " & selectitem, p1)

            Dim p10x As Double
            Dim p31x As Double
            ' X and Y are sorted independently, so any pair of opposite corners yields the same
            ' normalized window.
            If p1.X < p3.X Then
                p10x = p1.X
                p31x = p3.X
            Else
                p10x = p3.X
                p31x = p1.X
            End If
            Dim p10y As Double
            Dim p31y As Double
            If p1.Y < p3.Y Then
                p10y = p1.Y
                p31y = p3.Y
            Else
                p10y = p3.Y
                p31y = p1.Y
            End If

            rtnPoint(0) = New Point3d(p10x, p10y, p1.Z)
            rtnPoint(1) = New Point3d(p31x, p31y, p3.Z)

            Return rtnPoint
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the block table record id for "PAPERSPACE" or "MODELSPACE", matched without regard
    ''' to case. Any other name, or an exception, returns the default null ObjectId.
    ''' </summary>
    Public Function GetSpaceID(ByVal spacename As String) As ObjectId
        Dim rtnObjID As ObjectId
        Try
            Dim mydwg = Application.DocumentManager.MdiActiveDocument
            Dim dbextract = mydwg.Database

            Using myTrans As Transaction = mydwg.TransactionManager.StartTransaction
                Try
                    Dim blTable As BlockTable = TryCast(myTrans.GetObject(dbextract.BlockTableId, OpenMode.ForRead), BlockTable)
                    ' Upper-casing the argument lets "ModelSpace" and "modelspace" both match.
                    Select Case spacename.ToUpper
                        Case "PAPERSPACE"
                            rtnObjID = CType(blTable(BlockTableRecord.PaperSpace), ObjectId)
                            Return rtnObjID
                        Case "MODELSPACE"
                            rtnObjID = CType(blTable(BlockTableRecord.ModelSpace), ObjectId)
                            Return rtnObjID
                    End Select
                    myTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End Using
        Catch ex As System.Exception
        End Try
        Return rtnObjID
    End Function

    ''' <summary>
    ''' Reads the ACAD support path list from the General section of the current profile. It returns
    ''' the entry whose text ends with lookforstring, compared without regard to case. Returns an
    ''' empty string if the section or property is missing or nothing matches.
    ''' </summary>
    Public Function GetSupportPath(ByVal lookforstring As String) As String
        GetSupportPath = ""
        Try
            Dim UserConfigurationManager As UserConfigurationManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.UserConfigurationManager
            Dim MySection As IConfigurationSection = UserConfigurationManager.OpenCurrentProfile()
            Dim SupportPaths() As String

            ' Each missing level exits with the empty string already assigned.
            If MySection.ContainsSubsection("General") = False Then Exit Function

            Using BaseConfigurationSection As IConfigurationSection = MySection.OpenSubsection("General")

                If BaseConfigurationSection.Contains("ACAD") = False Then Exit Function

                Dim SupString As String = TryCast(BaseConfigurationSection.ReadProperty("ACAD", String.Empty), String)
                ' Entries are split on semicolons with empty entries kept, so a trailing semicolon
                ' adds an empty entry that cannot match a non-empty suffix.
                SupportPaths = SupString.Split({";"}, StringSplitOptions.None)

                ' The loop does not stop on a match, so when several entries end with the same
                ' text the last one wins.
                For p As Integer = 0 To SupportPaths.Length - 1
                    If SupportPaths(p).ToUpper.EndsWith(lookforstring.ToUpper) Then
                        GetSupportPath = SupportPaths(p)
                    End If
                Next
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try

    End Function

    ''' <summary>
    ''' Looks up a style in lstTextStyles by exact, case-sensitive name. It falls back to
    ''' defaulttextsize when the name is absent or the stored size is zero or negative.
    ''' </summary>
    Public Function GetTextSize(ByVal stylename As String) As Double
        GetTextSize = defaulttextsize
        Try
            For i = 0 To lstTextStyles.Count - 1
                Dim mytext As TextStyle = lstTextStyles(i)
                If mytext.TextStyleName = stylename Then
                    If mytext.FontSize > 0 Then
                        GetTextSize = mytext.FontSize
                    End If
                    ' Only the first entry with the matching name is considered, even if its size
                    ' was rejected.
                    Exit For
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds DrawingTextStyles from the working database's text style table, one entry per named
    ''' style with a font preview image. The collection is replaced before the scan, so a failure
    ''' part-way leaves a partial list.
    ''' </summary>
    Public Function GetTextSymbols()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        DrawingTextStyles = New ObservableCollection(Of DrawingTextStyle)
        Try
            Try
                Dim ldrbmp As Bitmap
                Dim cnt As Integer = 0
                Dim mydb As Database = HostApplicationServices.WorkingDatabase
                Using Trans As Transaction = mydb.TransactionManager.StartTransaction
                    With Trans
                        Dim tstTable As TextStyleTable = Trans.GetObject(mydb.TextStyleTableId, OpenMode.ForRead)
                        For Each tstId As ObjectId In tstTable
                            ' Pumping Windows messages keeps the host UI responsive while previews
                            ' are generated for many styles.
                            System.Windows.Forms.Application.DoEvents()
                            ' The counter rises for every table record, including those skipped
                            ' for an empty name, so SymID values start at 1 and may have gaps.
                            cnt += 1
                            Dim tst = TryCast(Trans.GetObject(tstId, OpenMode.ForRead), TextStyleTableRecord)
                            Dim ldrhBitmap As IntPtr = Autodesk.AutoCAD.Internal.Utils.GetFontImage(tstId)
                            Dim bms As System.Windows.Media.Imaging.BitmapSource = Nothing
                            If tst.Name <> "" Then
                                Try
                                    ' With no preview handle, the style is still added, with Image
                                    ' left as Nothing.
                                    If ldrhBitmap <> Nothing Then
                                        ' Converts the native font preview bitmap handle into a
                                        ' WPF BitmapSource. That BitmapSource is the image stored
                                        ' on the entry.
                                        bms = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                                                           ldrhBitmap, IntPtr.Zero, System.Windows.Int32Rect.Empty,
                                                           System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
                                        Using strm As New System.IO.MemoryStream()
                                            Dim enc As System.Windows.Media.Imaging.BitmapEncoder = New System.Windows.Media.Imaging.BmpBitmapEncoder()
                                            enc.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(bms))
                                            enc.Save(strm)
                                            ldrbmp = New System.Drawing.Bitmap(strm)
                                            ' The Using block disposes the decoded original once
                                            ' ResizeImage has produced the 90 by 40 copy.
                                            Using origbmp As System.Drawing.Bitmap = ldrbmp
                                                ldrbmp = ResizeImage(ldrbmp, 90, 40)
                                            End Using
                                            ldrbmp.Dispose()
                                            Dim defcolor As Color = Color.FromColorIndex(ColorMethod.ByColor, 7)
                                            Dim defc As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 0, 0)
                                        End Using
                                    End If
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                End Try
                                ' Entries are added even when building the preview threw an
                                ' AutoCAD exception, in which case Image stays Nothing.
                                Dim myTxt = New Skyline.DrawingTextStyle
                                myTxt.SymID = cnt
                                myTxt.sName = tst.Name
                                myTxt.Image = bms
                                DrawingTextStyles.Add(myTxt)
                            End If
                        Next
                    End With
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
            End Try
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the viewport table record named vpname, compared without regard to case.
    ''' Returns a null ObjectId when no such record exists. The document is locked for the duration
    ''' and the lock is released in Finally even on error.
    ''' </summary>
    Public Function GetVPObjectID(ByVal vpname As String) As ObjectId
        GetVPObjectID = New ObjectId
        Dim mydwg = Application.DocumentManager.MdiActiveDocument
        Dim dbasextract = mydwg.Database
        Dim vpTable2 As ViewportTable
        Dim viewporttable As ViewportTableRecord
        Dim docLock As DocumentLock = Nothing
        Using myTrans As Transaction = dbasextract.TransactionManager.StartTransaction
            Try
                docLock = mydwg.LockDocument()
                Dim vpTable As ViewportTable = myTrans.GetObject(dbasextract.ViewportTableId, OpenMode.ForRead)
                ' Has is checked first so the full enumeration only runs when the name exists.
                If vpTable.Has(vpname) = True Then
                    Using resbuf_trans As Transaction = dbasextract.TransactionManager.StartTransaction()
                        vpTable2 = resbuf_trans.GetObject(dbasextract.ViewportTableId, OpenMode.ForRead)
                        Using VptRcrd As SymbolTableEnumerator = vpTable2.GetEnumerator
                            While VptRcrd.MoveNext
                                System.Windows.Forms.Application.DoEvents()
                                viewporttable = resbuf_trans.GetObject(VptRcrd.Current, OpenMode.ForRead)
                                ' The loop does not exit on a match, so the last record whose name
                                ' matches is the one returned.
                                If String.Equals(viewporttable.Name, vpname, StringComparison.OrdinalIgnoreCase) Then
                                    GetVPObjectID = VptRcrd.Current
                                End If
                            End While
                        End Using
                        resbuf_trans.Commit()
                    End Using
                    myTrans.Commit()
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                mydwg.LockMode(False)
                If docLock IsNot Nothing Then docLock.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Searches the entity's xdata for the first value whose string form equals searchvalue. It
    ''' returns the type code and value of the entry that immediately follows it. For example,
    ''' entries "ROOM" then "101" with search "ROOM" return the string type code (1000) and "101".
    ''' Both elements stay Nothing if the value is absent or is the last entry.
    ''' </summary>
    Public Function GetXdata(ByVal ent As Entity, ByVal searchvalue As String) As String()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim foundvalue As Boolean
        foundvalue = False
        Dim rtnarray(1) As String

        Using Trans As Transaction = db.TransactionManager.StartTransaction
            Dim dbobj As DBObject = Trans.GetObject(ent.ObjectId, OpenMode.ForRead)
            Dim rbXData As ResultBuffer = dbobj.XData

            If Not IsNothing(rbXData) Then
                Dim xdataenum As ResultBufferEnumerator = rbXData.GetEnumerator()
                While xdataenum.MoveNext()
                    Dim typedVal As TypedValue = xdataenum.Current()
                    ' Every value, numeric or string, is compared through its string form.
                    If Convert.ToString(typedVal.Value) = searchvalue Then
                        foundvalue = True
                    Else
                        ' The foundvalue flag carries the match to the next iteration, which is
                        ' why the paired entry must directly follow the search value.
                        If foundvalue = True Then
                            foundvalue = False
                            ' The numeric type code is stored as text because the result array is
                            ' String.
                            rtnarray(0) = typedVal.TypeCode
                            rtnarray(1) = typedVal.Value
                            rbXData.Dispose()
                            Exit While
                        End If
                    End If
                End While
                rbXData.Dispose()
            End If
        End Using
        Return rtnarray
    End Function

    ''' <summary>
    ''' Reopens the entity by its ObjectId in a transaction on the active document, so ent must
    ''' belong to that document's database. It then turns the on-screen highlight on or off.
    ''' </summary>
    Public Sub HighlightEntity(ByVal ent As Entity, ByVal highlight As Boolean)
        Dim currentWorkingDatabase As Database = HostApplicationServices.WorkingDatabase
            Using myTrans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim myDoc = Application.DocumentManager.MdiActiveDocument
                Dim ed As Editor = myDoc.Editor

                Dim enti2 As Entity = TryCast(myTrans.GetObject(ent.ObjectId, OpenMode.ForRead), Entity)

                If highlight Then
                    enti2.Highlight()
                Else
                    enti2.Unhighlight()
                End If

            End Using
    End Sub

    ''' <summary>
    ''' Reads BlockFile into a separate database and inserts it into the target drawing as the block
    ''' definition BlockName. The target defaults to the active document. Errors are reported in a
    ''' message box rather than thrown.
    ''' </summary>
    Public Sub ImportBlock(ByVal BlockFile As String, ByVal BlockName As String, Optional ByVal myDwg As Autodesk.AutoCAD.ApplicationServices.Document = Nothing)
        Try

            Dim ExtractDB As New Autodesk.AutoCAD.DatabaseServices.Database

            ' If Document not passed in(cloud) get current active document - STRICKLY AutoCAD ONLY
            If IsNothing(myDwg) = True Then
                myDwg = Application.DocumentManager.MdiActiveDocument
            End If

            Dim dbExtract As Database = myDwg.Database

            Try
                ' The file is opened with read sharing and an empty password.
                ExtractDB.ReadDwgFile(BlockFile, FileShare.Read, True, "")
                ' Update Block with new file
                dbExtract.Insert(BlockName, ExtractDB, True)
            Finally
                ' The side database is disposed in Finally whether or not the read or insert
                ' succeeded.
                ExtractDB.Dispose()
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(String.Format("ImportBlock Error - {0}", ex.Message))
        Catch ex As System.Exception
            MsgBox(String.Format("ImportBlock Error - {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Creates a reference to the named block at insertionpt and always appends it to paper space,
    ''' whatever space is current. GetBlockID supplies the definition id. Failures are written to
    ''' the command line and nothing is committed.
    ''' </summary>
    Public Sub InsertBlock2(ByVal insertionpt As Autodesk.AutoCAD.Geometry.Point3d, ByVal blockname As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Try
            Using t As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(t.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
                Dim btr As BlockTableRecord = CType(t.GetObject(bt.Item(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim bref As BlockReference = New BlockReference(insertionpt, GetBlockID(blockname))

                btr.AppendEntity(bref)
                ' Registering the new reference with the transaction makes it part of the database
                ' on commit and disposes it on abort.
                t.AddNewlyCreatedDBObject(bref, True) 'Adds the reference to paper space
                t.Commit()
            End Using
        Catch ex As System.Exception
            ed.WriteMessage("Error Creating Employee: " & ex.Message)
        End Try

    End Sub

    'Determines if the center of the text object is within the perimeter polyline, using cross product
    Public Function IsPointInPoly(txtpt As Point2d, poly As Polyline) As Boolean
        ' The result starts as True. If an exception occurs before the winding test finishes, the
        ' last value assigned is returned.
        IsPointInPoly = True
        Try
            Dim dAngle As Double = 0.0
            Dim dDot As Double = -1.0
            ' starting vector. this can be any vector really
            ' But must be perpendicular to the plane containing the arc
            Dim vA As New Vector3d(0, 0, 1)
            Dim NoOfVerticies = poly.NumberOfVertices
            Dim PolyVerticies() As Point2d = Nothing
            ' The array holds one more slot than there are vertices, so the first vertex can be
            ' repeated at the end to close the ring.
            ReDim PolyVerticies(NoOfVerticies)

            'for each point go through the curve to determaine the ones that actually are on the curves
            For i = 0 To NoOfVerticies - 1
                Dim Vertex = poly.GetPoint2dAt(i)
                PolyVerticies(i) = New Point2d(Vertex.X, Vertex.Y)
                Dim DynSeg As Curve2d = Nothing
                Select Case poly.GetSegmentType(i)
                    Case SegmentType.Arc
                        DynSeg = poly.GetArcSegment2dAt(i)
                    Case SegmentType.Line
                        DynSeg = poly.GetLineSegment2dAt(i)
                End Select
                If IsNothing(DynSeg) = False Then
                    IsPointInPoly = DynSeg.IsOn(txtpt)
                End If
            Next

            'not all verticies are on the curves. we need to add the first one to end as well
            PolyVerticies(NoOfVerticies) = poly.GetPoint2dAt(0)

            ' The winding test uses only the vertex points, so arc segments count as straight
            ' chords between their end vertices. A nonzero winding number means inside.
            Dim RetNO = wn_PnPoly(txtpt, PolyVerticies, NoOfVerticies)
            If RetNO = 0 Then
                IsPointInPoly = False
            Else
                IsPointInPoly = True
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the 2D cross product of P0→P1 and P0→P2. For example, P0=(0,0), P1=(1,0) and
    ''' P2=(0,1) give 1*1-0*0=1, so P2 is left of the line.
    ''' </summary>
    Private Function isLeft(ByVal P0 As Point2d, ByVal P1 As Point2d, ByVal P2 As Point2d) As Double
        '>0 for P2 left of the line through P0 and P1
        '=0 for P2  on the line
        '<0 for P2  right of the line
        Return (P1.X - P0.X) * (P2.Y - P0.Y) - (P2.X - P0.X) * (P1.Y - P0.Y)
    End Function

    ''' <summary>
    ''' Computes the winding number of V around P. V must hold n+1 points with V(n) equal to V(0),
    ''' because each edge i reads V(i+1). An upward edge with P strictly left adds 1 and a downward
    ''' edge with P strictly right subtracts 1.
    ''' </summary>
    Private Function wn_PnPoly(ByVal P As Point2d, ByVal V() As Point2d, ByVal n As Double) As Double
        Dim wn As Double = 0
        For i As Integer = 0 To n - 1
            ' The half-open Y test (start at or below P, end strictly above) counts a vertex at
            ' P's height on only one edge, so it is not counted twice.
            If V(i).Y <= P.Y Then
                If V(i + 1).Y > P.Y Then
                    ' For the counter-clockwise square (0,0),(2,0),(2,2),(0,2) and P=(1,1), the
                    ' upward edge (2,0)→(2,2) gives isLeft=2, adding 1. The downward edge
                    ' (0,2)→(0,0) gives isLeft=2, which is not negative, so the result is 1.
                    If isLeft(V(i), V(i + 1), P) > 0 Then
                        wn += 1
                    End If

                End If

            Else
                If V(i + 1).Y <= P.Y Then
                    If isLeft(V(i), V(i + 1), P) < 0 Then
                        wn -= 1
                    End If
                End If
            End If
        Next
        Return wn
    End Function

    ''' <summary>
    ''' Turns the named layer off or on, thawing it in both cases so the on/off state alone decides
    ''' visibility. A missing name commits an unchanged transaction. The screen is refreshed
    ''' afterwards.
    ''' </summary>
    Public Sub LayerOnOff(ByVal lname As String, ByVal off As Boolean)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim lt As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

            If lt.Has(lname) Then
                Dim ltrTop As LayerTableRecord = TryCast(tr.GetObject(lt(lname), OpenMode.ForWrite), LayerTableRecord)

                If off = True Then
                    ltrTop.IsFrozen = False
                    ltrTop.IsOff = True
                Else
                    ltrTop.IsFrozen = False
                    ltrTop.IsOff = False
                End If
            End If
            tr.Commit()
        End Using
        ed.UpdateScreen()
    End Sub

    ''' <summary>
    ''' Locates acad.lin through the host's support file search and loads the named linetype from it
    ''' into the active drawing. AutoCAD exceptions from either step are swallowed, so a failed load
    ''' gives no message.
    ''' </summary>
    Public Sub LoadLineTypeFromLineFile(ByVal LtName As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Try
            Dim linFile As String = HostApplicationServices.Current.FindFile("acad.lin", db, FindFileHint.Default)
            db.LoadLineTypeFile(LtName, linFile)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

End Module
