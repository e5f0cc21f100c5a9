' Adds AutoCAD commands that count linear description entities and show their text as hover
' tooltips. HowmanyLD selects every entity carrying XData under one registered application name
' and reports the count in an alert. StartLDHover and StopLDHover turn forced picking on or off
' and attach or detach ed_PointMonitor on the active document's editor. While the handler is
' attached, each cursor move gathers the entities under the cursor and appends the text of any
' linear description to the tooltip.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime.Exception
Imports Autodesk.AutoCAD.ApplicationServices
Public Class BSD_HoverTips
    <Autodesk.AutoCAD.Runtime.CommandMethod("HowmanyLD")>
    Public Sub HowmanyLinearDesc()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim filList(0) As TypedValue
        ' Group code 1001 filters on the XData application name, so only entities with XData
        ' registered under this name are selected.
        filList.SetValue(New TypedValue(1001, "MELVOVO_LD_052412"), 0)
        Dim typeTV As New SelectionFilter(filList)
        Dim fltResults As PromptSelectionResult = ed.SelectAll(typeTV)
        ' SelectAll returns a non-OK status when nothing matches, and this branch reports that as
        ' zero.
        If fltResults.Status = PromptStatus.OK Then
            Dim sset As SelectionSet = fltResults.Value()
            Core.Application.ShowAlertDialog("There are " & sset.Count.ToString & " Linear Descriptions")
        Else
            Core.Application.ShowAlertDialog("There are None (0) Linear Descriptions")
        End If
    End Sub
    <Autodesk.AutoCAD.Runtime.CommandMethod("StartLDHover")>
    Public Shared Sub StartLDMonitor()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' Add to monitor pointer to hover over objects.
        ed.TurnForcedPickOn()
        ' Forced picking makes the editor fill the pick list even when no command is running. Each
        ' call adds another subscription, so the start and stop commands should be paired in the
        ' same active document.
        AddHandler ed.PointMonitor, AddressOf ed_PointMonitor
    End Sub
    <Autodesk.AutoCAD.Runtime.CommandMethod("StopLDHover")>
    Public Shared Sub StopLDMonitor()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.TurnForcedPickOff()
        RemoveHandler ed.PointMonitor, AddressOf ed_PointMonitor
    End Sub
    Private Shared Sub ed_PointMonitor(sender As Object, e As PointMonitorEventArgs)
        Dim ed As Editor
        ed = DirectCast(sender, Editor)
        Dim db As Document = ed.Document
        ' Any System.Exception is swallowed here, so a failed lookup only drops the tooltip for
        ' this cursor move.
        Try
            Dim fullPaths() As FullSubentityPath = e.Context.GetPickedEntities()
            Dim tipStr As String = ""
            ' Did we hover over any objects? If yes -> add tooltip
            Dim tr As Transaction = db.TransactionManager.StartTransaction()
            Using tr

                For Each fullPath As FullSubentityPath In fullPaths
                    ' Open last object in path only = innermost block
                    Dim objectIds() As ObjectId = fullPath.GetObjectIds
                    If objectIds.Length > 0 Then
                        ' Look at innermost block
                        Dim objectIdInner As ObjectId = objectIds(objectIds.GetUpperBound(0))
                        Dim objInner As DBObject = tr.GetObject(objectIdInner, OpenMode.ForRead)
                        If objInner IsNot Nothing Then
                            Dim ent As Entity = DirectCast(tr.GetObject(objectIdInner, OpenMode.ForRead), Entity)
                            ' Determine text we want to use as tooltip
                            'Check if Linear Description
                            Dim res As TypedValue() = BSD_Acad_Utilities.GetLDXData(ent)
                            Try
                                If res IsNot Nothing Then
                                    ' Each entity with a non-Nothing result adds the fifth element
                                    ' of the returned array, wrapped in three line feeds on each
                                    ' side. Several descriptions under the cursor are joined into
                                    ' one tip.
                                    tipStr = tipStr + "BSD Linear Description:" + vbLf + vbLf + vbLf + res(4).Value.ToString() + vbLf + vbLf + vbLf
                                End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                ' An AutoCAD exception stops scanning further paths but keeps the
                                ' text already gathered.
                                Exit For
                            End Try

                        End If
                    End If
                Next
                tr.Dispose()
            End Using
            If tipStr <> "" Then e.AppendToolTipText(tipStr)
        Catch ex As System.Exception

        End Try
    End Sub

End Class
