' Replaces DevExpress: DevExpress.Xpo (session, collections, persistent base and attributes) and DevExpress.XtraVerticalGrid.PropertyDescriptionControl; they keep what is set and persist nothing.
Imports System.ComponentModel

Namespace DevExpress.Xpo

    Public Class Session
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        ''' <summary>
        ''' This Session never connects, whereas DevExpress Session opens the store this string
        ''' names and loads and saves objects there.
        ''' </summary>
        Public Property ConnectionString As String = ""
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Unlike DevExpress XPCollection, this one loads no objects of ObjectType and holds none.
    ''' </summary>
    Public Class XPCollection
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Property Session As Session
        Public Property ObjectType As Type
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XPServerCollectionSource
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Property Session As Session
        Public Property ObjectType As Type
        Public Property AllowEdit As Boolean
        Public Property AllowNew As Boolean
        Public Property AllowRemove As Boolean
        Public Property DeleteObjectOnRemove As Boolean
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public MustInherit Class XPLiteObject
        Private ReadOnly _session As Session
        Protected Sub New(session As Session)
            _session = session
        End Sub
        Public ReadOnly Property Session As Session
            Get
                Return _session
            End Get
        End Property
    End Class

    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class PersistentAttribute
        Inherits Attribute
        Public Sub New()
        End Sub
        Public Sub New(mapTo As String)
            Me.MapTo = mapTo
        End Sub
        Public ReadOnly Property MapTo As String
    End Class

    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class KeyAttribute
        Inherits Attribute
        Public Sub New()
        End Sub
        Public Sub New(autoGenerate As Boolean)
            Me.AutoGenerate = autoGenerate
        End Sub
        Public ReadOnly Property AutoGenerate As Boolean
    End Class

    <AttributeUsage(AttributeTargets.All)>
    Public NotInheritable Class DisplayNameAttribute
        Inherits Attribute
        Public Sub New(displayName As String)
            Me.DisplayName = displayName
        End Sub
        Public ReadOnly Property DisplayName As String
    End Class
End Namespace

Namespace DevExpress.XtraVerticalGrid
    ''' <summary>The description panel of a property grid; shows its Text.</summary>
    Public Class PropertyDescriptionControl
        Inherits Label
        ''' <summary>
        ''' This is only stored, so the label shows its own Text rather than the focused row's
        ''' description that DevExpress shows.
        ''' </summary>
        Public Property PropertyGrid As Object
    End Class
End Namespace
