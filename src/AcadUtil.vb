' Helpers for an AutoCAD plugin that work on open drawings: closing a named document, creating and
' filling object groups, adding a paper-space viewport, creating a layout (blank or copied from a
' layout in another drawing file), and building a named page setup from the current layout. The
' routines share no state. Each one reads the active document's database inside its own
' transaction and commits only after its steps succeed. Error handling differs by routine: several
' return Nothing or do nothing on failure, the viewport routine rethrows, and the page setup
' routine reports validator errors in a message box and still commits.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module AcadUtil
    ''' <summary>
    ''' Closes at most one open document whose Name matches dwgname, ignoring case. Any exception is
    ''' swallowed, so the caller gets no sign that the close failed. Even with saveit False, a
    ''' titled, writable drawing with unsaved changes is saved, not discarded.
    ''' </summary>
    Public Sub closeDWG(ByVal dwgname As String, Optional ByVal saveit As Boolean = False)
        Try
            Dim col As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

            ' Documents are visited in collection order, and the first name match ends the loop.
            For Each doc As Document In col
                ' DWGTITLED and DBMOD are read from each document on every pass; the value 0
                ' means untitled or unmodified.
                Dim dwgname2 As Object = CType(doc.GetAcadDocument, Autodesk.AutoCAD.Interop.AcadDocument).GetVariable("DWGTITLED")
                Dim dbmod As Integer = Convert.ToInt32(CType(doc.GetAcadDocument, Autodesk.AutoCAD.Interop.AcadDocument).GetVariable("DBMOD"))

                If (doc.Name.ToUpper() = dwgname.ToUpper()) Then
                    If (saveit = True) Then
                        doc.CloseAndSave(doc.Name)
                        Exit For
                    Else
                        If (doc.IsReadOnly = True) Then
                            doc.CloseAndDiscard()
                        Else
                            ' A DWGTITLED value of 0 means the drawing has never been saved under
                            ' a name, so it is discarded rather than saved.
                            If (Convert.ToInt16(dwgname2) = 0) Then
                                doc.CloseAndDiscard()
                            Else
                                ' Example: a titled, writable drawing with DBMOD 4 is saved under
                                ' its own name, while one with DBMOD 0 is closed without saving.
                                If (dbmod = 0) Then
                                    doc.CloseAndDiscard()
                                ElseIf (dbmod <> 0) Then
                                    doc.CloseAndSave(doc.Name)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    ' Leaves the loop after any close of the matching document, so only the first
                    ' match is handled.
                    Exit For
                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates a selectable group in the active drawing and seeds it with ids. Any failure,
    ''' including an invalid name, aborts the transaction and returns Nothing.
    ''' </summary>
    Public Function CreateAreaMapGroup(ByVal grpName As String, ByVal ids As ObjectIdCollection) As DBObject
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim database As Database = doc.Database
            Dim grp As Group = Nothing
            Using trans As Transaction = database.TransactionManager.StartTransaction
                Try
                    Dim gd As DBDictionary = TryCast(trans.GetObject(database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                    ' Throws for an illegal name. The inner Catch turns that into an abort and a
                    ' Nothing result.
                    SymbolUtilityServices.ValidateSymbolName(grpName, False)
                    ' Only one "1" is appended. Example: an existing "Area" becomes "Area1", and
                    ' no further check is made, unlike the loop in CreateGroup.
                    If gd.Contains(grpName) Then
                        grpName += "1"
                    End If

                    grp = New Group(grpName, True)
                    ' The dictionary was opened for read and must be upgraded to write before
                    ' SetAt can add an entry.
                    gd.UpgradeOpen()
                    gd.SetAt(grpName, grp)
                    ' The group is registered with the transaction after it goes into the
                    ' dictionary, so the ids are inserted into a database-resident group.
                    trans.AddNewlyCreatedDBObject(grp, True)
                    grp.InsertAt(0, ids)
                    trans.Commit()
                Catch
                    trans.Abort()
                    grp = Nothing
                Finally

                End Try
            End Using
            Return grp
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        Catch ex As Exception

            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Switches to a paper-space layout and adds a viewport with the given centre, size, twist,
    ''' target and scale. Errors are rethrown, and the uncommitted transaction is rolled back when
    ''' it is disposed.
    ''' </summary>
    Public Sub CreateFloatingViewport(ByVal ctr As Point3d, ByVal width As Double, ByVal height As Double, ByVal twistangle As Double, ByVal target As Point3d, ByVal customscale As Double)

        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using loc_trans As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = DirectCast(loc_trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(loc_trans.GetObject(blocktbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                ' Setting TILEMODE to 0 leaves model space, so the PaperSpace block opened above
                ' is the layout that shows the new viewport.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("TILEMODE", 0)
                Dim ed As Editor = doc.Editor
                ed.SwitchToPaperSpace()
                Dim newvp As New Viewport
                newvp.SetDatabaseDefaults()
                newvp.CenterPoint = ctr
                newvp.Width = width
                newvp.TwistAngle = twistangle
                newvp.ViewTarget = target
                newvp.CustomScale = customscale
                newvp.Height = height
                btr.AppendEntity(newvp)
                loc_trans.AddNewlyCreatedDBObject(newvp, True)
                ' The view direction and On are set only after the viewport is appended and added
                ' to the transaction, because a viewport must be in the database before it can be
                ' turned on.
                newvp.ViewDirection = New Vector3d(0.0, 0.0, 1.0)
                newvp.On = True
                ' Activates model space inside the floating viewport after it is created. The
                ' layout itself stays current.
                ed.SwitchToModelSpace()
                loc_trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Throw
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Finds the group whose name equals GroupName exactly (case-sensitive) and adds every Entity
    ''' from ents to the front of it. It returns the group, or Nothing when no group matches or an
    ''' error occurs.
    ''' </summary>
    Public Function InsertIntoGroup(ByVal GroupName As String, ByVal ents As DBObjectCollection) As DBObject
        Dim grp As Group

        Dim Insok As Boolean = False
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Using loc_trans As Transaction = db.TransactionManager.StartTransaction()
                ' The document is locked for the whole scan, because the group dictionary and the
                ' groups are opened for write.
                Using Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument
                    Dim grpDict As DBDictionary = DirectCast(loc_trans.GetObject(db.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)
                    For Each entry As DBDictionaryEntry In grpDict
                        grp = TryCast(loc_trans.GetObject(entry.Value, OpenMode.ForWrite), Group)
                        If grp.Name = GroupName Then
                            Dim ess As ObjectIdCollection = New ObjectIdCollection

                            For Each ent As Object In ents
                                ' Items that are not entities are skipped. A Runtime exception
                                ' while reading one entity's ObjectId drops only that entity.
                                If TypeOf ent Is Entity Then
                                    Try
                                        If Not IsNothing(ent) Then
                                            Dim eId As ObjectId = ent.ObjectId
                                            ess.Add(eId)

                                        End If

                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                                    End Try
                                End If
                            Next

                            grp.InsertAt(0, ess)
                            loc_trans.Commit()
                            ' Insok becomes True only after the commit, so a group is returned
                            ' only when the insertion was saved.
                            Insok = True

                            Exit For
                        End If
                    Next
                End Using

            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception
        End Try

        If Insok Then
            Return grp
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a selectable group, appending "1" until the name is unused. Example: with "G" and
    ''' "G1" both taken, the group is named "G11". Only AutoCAD runtime errors are caught here and
    ''' return Nothing; other exceptions propagate.
    ''' </summary>
    Public Function CreateGroup(ByVal grpName As String, ByVal ids As ObjectIdCollection) As DBObject
        Dim grp As Group = Nothing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        Dim ctr As Integer = 0
        Using trans As Transaction = database.TransactionManager.StartTransaction
            Try
                Dim gd As DBDictionary = TryCast(trans.GetObject(database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                SymbolUtilityServices.ValidateSymbolName(grpName, False)
                While gd.Contains(grpName)
                    grpName += "1"
                End While

                grp = New Group(grpName, True)
                gd.UpgradeOpen()
                gd.SetAt(grpName, grp)
                trans.AddNewlyCreatedDBObject(grp, True)
                ' An empty ids collection skips InsertAt, which gives an empty group.
                If ids.Count > 0 Then
                    grp.InsertAt(0, ids)
                End If
                trans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                trans.Abort()
                grp = Nothing
            Finally
            End Try

        End Using
        Return grp
    End Function

    ''' <summary>
    ''' Creates a layout named lytname and makes it current. The document lock taken here is
    ''' released in the Finally block on every path.
    ''' </summary>
    Public Function CreateLayout(ByVal lytname As String, Optional ByVal CopyFrom As String = "", Optional ByVal Sourceforlayout As String = "") As Layout
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim Lid As ObjectId
        Dim layout_rtn As Layout = Nothing

        Dim docLock As DocumentLock = doc.LockDocument()

        Try
            Try
                Using trans As Transaction = Db.TransactionManager.StartTransaction()

                    ' With no CopyFrom path, a blank layout is created. It is made current only if
                    ' its tab is not already selected.
                    If CopyFrom = "" Then

                        Dim pLayoutMgr As LayoutManager = LayoutManager.Current

                        Lid = pLayoutMgr.CreateLayout(lytname)


                        layout_rtn = DirectCast(trans.GetObject(Lid, OpenMode.ForRead), Layout)


                        If layout_rtn.TabSelected = False Then

                            pLayoutMgr.CurrentLayout = layout_rtn.LayoutName

                        End If
                    Else
                        ' The source drawing is read into a side database that is not opened in
                        ' the editor. Sourceforlayout must name a layout in that file; a missing
                        ' key throws and the function returns Nothing.
                        Using pdb As New Database()
                        pdb.ReadDwgFile(CopyFrom, FileOpenMode.OpenForReadAndAllShare, False, "")
                        Using pdbTrans As Transaction = pdb.TransactionManager.StartTransaction()
                            Dim pDict As DBDictionary = DirectCast(pdb.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
                            Dim DSource As Layout = DirectCast(pDict.GetAt(Sourceforlayout).GetObject(OpenMode.ForRead), Layout)

                            Lid = LayoutManager.Current.CreateLayout(lytname)
                            layout_rtn = DirectCast(trans.GetObject(Lid, OpenMode.ForRead), Layout)
                            layout_rtn.UpgradeOpen()

                            ' Copies the source layout's plot settings onto the new layout, which
                            ' was opened for read and upgraded to write first.
                            layout_rtn.CopyFrom(DSource)
                            pdbTrans.Commit()

                            LayoutManager.Current.CurrentLayout = layout_rtn.LayoutName
                        End Using
                        End Using

                    End If
                    trans.Commit()
                    doc.LockMode(False)
                End Using
                ' The screen is refreshed after the commit, so the new layout tab and the
                ' current-layout change appear.
                ed.UpdateScreen()
                Return layout_rtn
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Return Nothing
            End Try

        Catch ex As Exception
            Return Nothing
        Finally
            docLock.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Creates the "BSDPermit" page setup, or updates it if it exists. New settings are copied from
    ''' the current layout, and a fixed device, paper, scale and style configuration is then
    ''' applied.
    ''' </summary>
    Public Sub CreatePermitPageSetup()
        ' New layout permit plot settings

        ' Copy of main plot settings from current layout - with adjustments for this active drawing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim pl As DBDictionary = tr.GetObject(db.PlotSettingsDictionaryId, OpenMode.ForRead)
            Dim ps As PlotSettings
            Dim newps As Boolean = False

            Dim olm As LayoutManager = LayoutManager.Current
            Dim curlayout As Layout = tr.GetObject(olm.GetLayoutId(olm.CurrentLayout), OpenMode.ForRead)

            ' Create a new plot settings object if one not exists for Permit
            If pl.Contains("BSDPermit") = False Then
                newps = True
                ' The new settings take the current layout's ModelType, so a model-space setup is
                ' made while in model space and a paper-space setup while in a layout.
                ps = New PlotSettings(curlayout.ModelType)
                ps.CopyFrom(curlayout)
                ps.PlotSettingsName = "BSDPermit"
                ps.AddToPlotSettingsDictionary(db)
                tr.AddNewlyCreatedDBObject(ps, True)
            Else
                ps = pl.GetAt("BSDPermit").GetObject(OpenMode.ForWrite)
            End If

            Try
                Dim psv As PlotSettingsValidator = PlotSettingsValidator.Current

                ' Set plot device DWF6 ePlot.pc3
                ' Paper size ARCH expand E 36.00 x 48.00 inches
                psv.SetPlotConfigurationName(ps, "DWF6 ePlot.pc3", "ARCH_expand_E_(36.00_x_48.00_Inches)")

                ' Paper-space layouts plot the layout itself. Model space plots the drawing
                ' extents, centred on the sheet.
                If curlayout.ModelType = False Then
                    psv.SetPlotType(ps, Autodesk.AutoCAD.DatabaseServices.PlotType.Layout)
                Else
                    psv.SetPlotType(ps, Autodesk.AutoCAD.DatabaseServices.PlotType.Extents)
                    ' Center the plot
                    psv.SetPlotCentered(ps, True)
                End If

                ' Set Offset X and Y to zero
                psv.SetPlotOrigin(ps, New Point2d(0, 0))

                ' Set plot scale to fit
                psv.SetUseStandardScale(ps, True)
                psv.SetStdScaleType(ps, StdScaleType.ScaleToFit)

                ' Set units to inches
                psv.SetPlotPaperUnits(ps, PlotPaperUnit.Inches)

                ' Shaded viewport options:
                ' Shade plot as displayed
                ' Quality Normal

                ' Additional Plot Options:
                ' Plot with plot styles
                ' Scale lineweights with plot scale
                ' Plot object lineweights
                ' No plot transparency
                ' Draw viewports first

                ps.ScaleLineweights = True
                ps.ShowPlotStyles = True
                ' Refreshes the validator's device and media lists for the configuration set
                ' above, before the remaining settings are applied.
                psv.RefreshLists(ps)

                ps.ShadePlot = PlotSettingsShadePlotType.AsDisplayed
                ps.ShadePlotResLevel = ShadePlotResLevel.Normal
                ps.PrintLineweights = True
                ps.PlotTransparency = False
                ps.PlotPlotStyles = True
                ps.DrawViewportsFirst = True

                ' No rotation
                psv.SetPlotRotation(ps, PlotRotation.Degrees000)

                ' Plot style table
                If db.PlotStyleMode = True Then
                    psv.SetCurrentStyleSheet(ps, "acad.ctb")
                Else
                    psv.SetCurrentStyleSheet(ps, "acad.stb")
                End If

                psv.SetZoomToPaperOnUpdate(ps, True)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
            End Try

            ' The commit runs even after a validator error shown above, so any settings applied
            ' before that error are kept.
            tr.Commit()

            ' Only settings created by this call are disposed. A setup that already existed was
            ' opened through the transaction.
            If newps = True Then
                ps.Dispose()
            End If

        End Using
    End Sub

End Module
