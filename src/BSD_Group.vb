' Represents one row of the drawing database's Group table and loads such rows through ADODB.
' ReadGroups returns every group for one AID in a VB Collection keyed by GroupID. ReadGroup
' returns a single group with more columns filled in. Both open their own connection with DwgDB
' and close it in a Finally block. Compare and the two predicate factories let callers sort a
' List(Of BSD_Group) by name, or find a group by name without regard to case.
Imports ADODB
Public Class BSD_Group
    Implements System.Collections.Generic.IComparer(Of BSD_Group)
    ''' <summary>
    ''' Backing fields for the properties below. Only _GroupOwner starts as an empty string; the
    ''' other strings start as Nothing and the numbers at zero.
    ''' </summary>
    Private _GroupName As String
    Private _GroupID As Long
    Private _GroupScale As Double
    Private _GroupDir As String
    Private _GroupBeg As Double
    Private _GroupEnd As Double
    Private _GroupFrom As Double
    Private _GroupTo As Double
    Private _GroupCurrent As String
    Private _GroupOwner As String = ""
    Private _GroupStaType As Short
    Private _GroupOverlap As Boolean
    Private _GroupType As Short
    Private _GroupPerp As Boolean
    Private _BorderID As Long
    Private _GroupDesc As String
    Private _LeftRight As Short

    ''' <summary>
    ''' Orders groups by GroupName using String.Compare's default culture-sensitive, case-sensitive
    ''' rules, so List.Sort(New BSD_Group) sorts alphabetically. A Nothing name sorts before any
    ''' other name.
    ''' </summary>
    Public Function Compare(x As BSD_Group, y As BSD_Group) As Integer _
        Implements System.Collections.Generic.IComparer(Of BSD_Group).Compare
        Return (String.Compare(x.GroupName, y.GroupName))
    End Function

    ''' <summary>
    ''' Returns a predicate for List.Find that lowers both names before comparing, so "North" finds
    ''' a group named "NORTH". Both names must be non-Nothing because ToLower is called on each.
    ''' </summary>
    Shared Function FindPredicateByName(ByVal GroupStr As String) As Predicate(Of BSD_Group)
        Return Function(FoundGroup As BSD_Group) GroupStr.ToLower = FoundGroup.GroupName.ToLower
    End Function
    ''' <summary>
    ''' Gives the same case-insensitive match as FindPredicateByName, but takes the name from an
    ''' existing group. A list entry with an equal name matches even when it is a different
    ''' instance.
    ''' </summary>
    Shared Function FindPredicate(ByVal GroupName As BSD_Group) As Predicate(Of BSD_Group)
        Return Function(FoundGroup As BSD_Group) GroupName.GroupName.ToLower = FoundGroup.GroupName.ToLower
    End Function

    Public Property GroupName() As String
        Get
            Return _GroupName
        End Get
        Set(ByVal value As String)
            _GroupName = value
        End Set
    End Property
    Public Property GroupID() As Long
        Get
            Return _GroupID
        End Get
        Set(value As Long)
            _GroupID = value
        End Set
    End Property
    Public Property GroupScale() As Double
        Get
            Return _GroupScale
        End Get
        Set(ByVal value As Double)
            _GroupScale = value
        End Set
    End Property
    Public Property GroupDir() As String
        Get
            Return _GroupDir
        End Get
        Set(ByVal value As String)
            _GroupDir = value
        End Set
    End Property
    Public Property GroupBeg() As Double
        Get
            Return _GroupBeg
        End Get
        Set(value As Double)
            _GroupBeg = value
        End Set
    End Property
    Public Property GroupEnd() As Double
        Get
            Return _GroupEnd
        End Get
        Set(value As Double)
            _GroupEnd = value
        End Set
    End Property
    Public Property GroupFrom() As Double
        Get
            Return _GroupFrom
        End Get
        Set(value As Double)
            _GroupFrom = value
        End Set
    End Property

    Public Property GroupTo() As Double
        Get
            Return _GroupTo
        End Get
        Set(value As Double)
            _GroupTo = value
        End Set
    End Property
    Public Property GroupCurrent() As String
        Get
            Return _GroupCurrent
        End Get
        Set(ByVal value As String)
            _GroupCurrent = value
        End Set
    End Property
    Public Property GroupOwner() As String
        Get
            Return _GroupOwner
        End Get
        Set(value As String)
            _GroupOwner = value
        End Set
    End Property


    Public Property GroupStaType() As Short
        Get
            Return _GroupStaType
        End Get
        Set(ByVal value As Short)
            _GroupStaType = value
        End Set
    End Property
    Public Property GroupOverlap() As Boolean
        Get
            Return _GroupOverlap
        End Get
        Set(value As Boolean)
            _GroupOverlap = value
        End Set
    End Property
    Public Property GroupType() As Short
        Get
            Return _GroupType
        End Get
        Set(ByVal value As Short)
            _GroupType = value
        End Set
    End Property
    Public Property GroupPerp() As Boolean
        Get
            Return _GroupPerp
        End Get
        Set(ByVal value As Boolean)
            _GroupPerp = value
        End Set
    End Property
    Public Property BorderID() As Long
        Get
            Return _BorderID
        End Get
        Set(ByVal value As Long)
            _BorderID = value
        End Set
    End Property
    Public Property GroupDesc() As String
        Get
            Return _GroupDesc
        End Get
        Set(ByVal value As String)
            _GroupDesc = value
        End Set
    End Property
    Public Property LeftRight() As Short
        Get
            Return _LeftRight
        End Get
        Set(value As Short)
            _LeftRight = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new BSD_Group for each Group row whose AID equals Aid and leaves the instance it is
    ''' called on unchanged. BorderID, GroupPerp and GroupStaType are not read here and stay at
    ''' their defaults. An AID with no rows returns an empty Collection.
    ''' </summary>
    Public Function ReadGroups(ByVal Aid As Long) As Collection
        Dim Cnn As New ADODB.Connection
        Dim Rst As New ADODB.Recordset
        Dim SurveyGroups As New Collection
        ' The connection is opened before the Try, so a failed Open leaves nothing to close.
        If Cnn.State = ObjectStateEnum.adStateClosed Then Cnn.Open(DwgDB)
        Try
        Rst.Open("SELECT [Group].* " _
                 & "FROM [Group] " _
                 & "WHERE [Group].AID=" & Aid _
                 , Cnn)
        Do While Not Rst.EOF
            Dim aGroup As New BSD_Group
            aGroup.GroupID = Rst.Fields("Groupid").Value
            ' CStr, CDbl, CBool and CShort raise InvalidCastException on a DBNull value, so these
            ' columns must hold values. Only Directory is checked for DBNull.
            aGroup.GroupName = CStr(Rst.Fields("Gr_Name").Value)
            aGroup.GroupDesc = CStr(Rst.Fields("Gr_Description").Value)
            aGroup.GroupScale = CDbl(Rst.Fields("Scale").Value)
            ' A null Directory becomes an empty string here, whereas ReadGroup substitutes
            ' ProjPath.
            If Rst.Fields("Directory").Value.Equals(System.DBNull.Value) Then
                aGroup.GroupDir = ""
            Else
                aGroup.GroupDir = CStr(Rst.Fields("Directory").Value)
            End If
            aGroup.GroupOverlap = CBool(Rst.Fields("Overlap").Value)
            aGroup.LeftRight = CShort(Rst.Fields("LeftRight").Value)
            ' A Collection key must be a String, so GroupID 17 is stored under the key "17".
            ' Retrieve it with SurveyGroups("17") or CStr(id), because SurveyGroups(17) with a
            ' number returns the 17th item by position. A repeated GroupID raises an
            ' ArgumentException.
            SurveyGroups.Add(aGroup, aGroup.GroupID)
            Rst.MoveNext()
        Loop
        Finally
            ' Runs even when a row fails to convert, so the recordset and connection are closed
            ' before the exception leaves the method.
            If Rst.State = ObjectStateEnum.adStateOpen Then Rst.Close()
            If Cnn.State = ObjectStateEnum.adStateOpen Then Cnn.Close()
        End Try
        Return SurveyGroups
    End Function
    ''' <summary>
    ''' Copies the row with the matching GroupID into one new BSD_Group and returns it. If no row
    ''' matches, a group of defaults comes back, with GroupID 0 and GroupName Nothing. Unlike
    ''' ReadGroups, this also reads BorderID, Perp2Line and StaType.
    ''' </summary>
    Public Function ReadGroup(ByVal GroupID As Long) As BSD_Group
        Dim Cnn As New ADODB.Connection
        Dim Rst As New ADODB.Recordset
        Dim SurveyGroups As New Collection
        Dim aGroup As New BSD_Group
        If Cnn.State = ObjectStateEnum.adStateClosed Then Cnn.Open(DwgDB)
        Try
        Rst.Open("SELECT * FROM [Group] WHERE [group].GroupID= " & GroupID, Cnn)
        Do While Not Rst.EOF
            aGroup.GroupID = Rst.Fields("Groupid").Value
            aGroup.GroupName = CStr(Rst.Fields("Gr_Name").Value)
            aGroup.GroupDesc = CStr(Rst.Fields("Gr_Description").Value)
            aGroup.GroupScale = CDbl(Rst.Fields("Scale").Value)
            aGroup.BorderID = CLng(Rst.Fields("BorderID").Value)
            aGroup.GroupPerp = CBool(Rst.Fields("Perp2Line").Value)
            aGroup.GroupStaType = CShort(Rst.Fields("StaType").Value)

            ' A null Directory falls back to ProjPath, so callers get a folder even when none is
            ' stored.
            If Rst.Fields("Directory").Value.Equals(System.DBNull.Value) Then
                aGroup.GroupDir = ProjPath
            Else
                aGroup.GroupDir = CStr(Rst.Fields("Directory").Value)
            End If
            aGroup.GroupOverlap = CBool(Rst.Fields("Overlap").Value)
            ' A null LeftRight is stored as -1, where ReadGroups would fail on the CShort
            ' conversion.
            If Not IsDBNull(Rst.Fields("LeftRight").Value) Then
                aGroup.LeftRight = CShort(Rst.Fields("LeftRight").Value)
            Else
                aGroup.LeftRight = -1
            End If
            SurveyGroups.Add(aGroup, aGroup.GroupID)
            Rst.MoveNext()
        Loop
        Finally
            If Rst.State = ObjectStateEnum.adStateOpen Then Rst.Close()
            If Cnn.State = ObjectStateEnum.adStateOpen Then Cnn.Close()
        End Try
        Return aGroup
    End Function

End Class
