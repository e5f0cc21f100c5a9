''' <summary>
''' Holds the current selection of project, alignment, group and border, along with descriptive
''' project and projection fields and a default ACE OLEDB connection string. The ID setters cascade
''' downward: assigning ConnectionString resets ProjectId to 0, which through its setter resets
''' AlignID to 0, which in turn resets Group_ID to 0. The Group object, BID and the descriptive
''' fields are not touched by that chain, so a caller that switches database or project must reset
''' them itself. Every ID starts at 0, the same value the cascade writes back.
''' </summary>
Public Class BSD_ActiveProject
    Inherits BSD_DataTypes
    Private Project As String
    Private BdrName As String
    Private Projid As Long = 0
    Private Aid As Long = 0
    Private Constr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\MELVOVO Seed\CLASS TRAINING\Class Training.mdb;Persist Security Info=False;"
    Private _Group As BSD_Group
    Private GroupID As Long = 0
    Private ProjUnits As Long = 0
    Private BorderID As Long = 0
    Public ProjPath As String
    Public AlignEtype As Bsd_AlignEType
    Public ProjType As Bsd_ProjectType
    Public ProjDesc As String
    Public AlignDesc As String
    Public DWGDB As String
    Public ProjectionDesc As String
    Public ProjectionNo As String
    Public ProjectionParam As String
    Public ProjectionDatum As String
    Public ProjectionFileName As String

    Public Property ProjectName() As String
        Get
            Return Me.Project
        End Get
        Set(ByVal value As String)
            Me.Project = value
        End Set
    End Property
    Public Property borderName() As String
        Get
            Return Me.BdrName
        End Get
        Set(ByVal value As String)
            Me.BdrName = value
        End Set
    End Property
    Public Property ProjectId() As Long
        Get
            Return Me.Projid
        End Get
        Set(ByVal value As Long)
            Me.Projid = value
            ' This goes through the AlignID setter, which also clears the group.
            Me.AlignID = 0
        End Set
    End Property
    Public Property AlignID() As Long
        Get
            Return Me.Aid
        End Get
        Set(ByVal value As Long)
            Me.Aid = value
            ' Picking another alignment clears only the numeric group ID; the Group object keeps
            ' whatever it held before.
            Me.Group_ID = 0
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return Me.Constr
        End Get
        Set(ByVal value As String)
            Me.Constr = value
            ' Changing the database makes every selection below it stale, and this one assignment
            ' clears the project, alignment and group IDs in turn.
            Me.ProjectId = 0
        End Set
    End Property
    Public Property Group() As BSD_Group
        Get
            Return Me._Group
        End Get
        Set(ByVal value As BSD_Group)
            Me._Group = value
        End Set
    End Property
    Public Property Group_ID() As Long
        Get
            Return Me.GroupID
        End Get
        Set(ByVal value As Long)
            Me.GroupID = value
        End Set
    End Property
    Public Property ProjectUnits() As ProjectUnitType
        Get
            ' The unit is kept as a Long and cast back here, so a stored number with no matching
            ' ProjectUnitType member comes back as that bare number.
            Return CType(Me.ProjUnits, ProjectUnitType)
        End Get
        Set(ByVal value As ProjectUnitType)
            Me.ProjUnits = value
        End Set
    End Property
    Public Property BID() As Long
        Get
            Return Me.BorderID
        End Get
        Set(ByVal value As Long)
            Me.BorderID = value
        End Set
    End Property


End Class
