Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop.Common
''' <summary>
''' Exposes the active AutoCAD document through COM interop; the constructor captures Layers and
''' LineTypes once, so they stay tied to the document that was active at construction.
''' </summary>
Public Class ThisDwg
    Public ModelSpace As BSD_DRAW
    Public PaperSpace As BSD_DRAW
    ''' <summary>
    ''' Field initializers run before the constructor body, so acadApp is already set when New calls
    ''' GetLayersLineTypes.
    ''' </summary>
    Public acadApp As Autodesk.AutoCAD.Interop.IAcadApplication = CType(Application.AcadApplication, AcadApplication)
    Public Selectionsets As Autodesk.AutoCAD.Interop.AcadSelectionSets
    Public Utility As Autodesk.AutoCAD.Interop.AcadUtility
    Public Layers As Autodesk.AutoCAD.Interop.Common.IAcadLayers
    Public LineTypes As Autodesk.AutoCAD.Interop.Common.IAcadLineTypes

    Public Sub New()
        GetLayersLineTypes()
    End Sub

    ''' <summary>
    ''' Resolves the handle in whichever document is active at call time, not the one whose Layers
    ''' were captured.
    ''' </summary>
    Public Function HandleToObject(ByVal Hndl As String) As AcadObject
        Return CType(acadApp.ActiveDocument.HandleToObject(Hndl), AcadObject)
    End Function

    Public Sub GetLayersLineTypes()

        Dim adoc As AcadDocument

        adoc = CType(Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)

        FullName = adoc.Name
        Path = acadApp.Path
        Layers = acadApp.ActiveDocument.Layers
        LineTypes = acadApp.ActiveDocument.Linetypes
        Exit Sub

    End Sub

    Public Sub AddDocEvent()
        ' on Sub Activate
        Dim dm As Document
        dm = Application.DocumentManager.MdiActiveDocument
        ' Both handler calls act on the document active when they run, so RemoveDocEvent detaches
        ' only while that same document is active; VB matches the new delegate by instance and
        ' method.
        AddHandler dm.BeginDocumentClose, New DocumentBeginCloseEventHandler(AddressOf Me.docBeginDocClose)
    End Sub
    Public Sub RemoveDocEvent()
        ' on Deactivate Event
        Dim dm As Document
        dm = Application.DocumentManager.MdiActiveDocument
        RemoveHandler dm.BeginDocumentClose, New DocumentBeginCloseEventHandler(AddressOf Me.docBeginDocClose)
    End Sub
    Public Sub docBeginDocClose(senderObj As Object, docBegClsEvtArgs As DocumentBeginCloseEventArgs)
        If MessageBox.Show("The document is about to be closed." & vbLf & "Do you want to continue?", "Close Document", MessageBoxButtons.YesNo) = DialogResult.No Then
            ' Veto cancels the close when the user answers No.
            docBegClsEvtArgs.Veto()
        End If
    End Sub

End Class
