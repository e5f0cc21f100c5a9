' Stand-in for AutoCAD's managed API: the members that hand out the COM objects (AcadApplication, AcadDocument, AcadObject).
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.ApplicationServices

    Partial Public Class Application
        Private Shared ReadOnly _acadApp As New Global.Autodesk.AutoCAD.Interop.AcadApplication()

        ''' <summary>
        ''' This stub gives out one AcadApplication object that it creates itself, once per process.
        ''' AutoCAD instead returns the COM object of the running host application.
        ''' </summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return _acadApp
            End Get
        End Property
    End Class

    Partial Public Class Document
        Private _acadDoc As Global.Autodesk.AutoCAD.Interop.AcadDocument

        Public ReadOnly Property AcadDocument As Object
            Get
                If _acadDoc Is Nothing Then _acadDoc = New Global.Autodesk.AutoCAD.Interop.AcadDocument With {.Doc = Me}
                Return _acadDoc
            End Get
        End Property
    End Class

    Partial Public Module DocumentExtension
        <Extension()>
        Public Function GetAcadDocument(doc As Document) As Object
            Return doc.AcadDocument
        End Function
    End Module

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class DBObject
        Public ReadOnly Property AcadObject As Object
            Get
                Return Global.Autodesk.AutoCAD.Interop.Common.ComUtil.Wrap(ObjectId)
            End Get
        End Property
    End Class

End Namespace
