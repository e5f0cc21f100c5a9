' Stand-in for the ADODB COM interop (ADO 2.x): Command, Parameters and Parameter, for SQL with positional "?" markers.
Imports System.Collections

Namespace ADODB

    Public Class Command
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        ''' <summary>
        ''' CommandTimeout is only stored and never limits a statement in this stub, unlike ADO,
        ''' where it ends a command that runs longer.
        ''' </summary>
        Public Property CommandTimeout As Integer = 30
        Public Property Prepared As Boolean
        Public ReadOnly Property Parameters As New Parameters

        Private _conn As Connection
        Public Property ActiveConnection As Object
            Get
                Return _conn
            End Get
            Set(value As Object)
                If TypeOf value Is String Then
                    _conn = New Connection
                    _conn.Open(CStr(value))
                Else
                    _conn = CType(value, Connection)
                End If
            End Set
        End Property

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ''' <summary>
        ''' Options is ignored in this stub, unlike ADO, which reads the command type and execute
        ''' flags from it. A stored-procedure CommandType therefore runs CommandText as plain SQL.
        ''' </summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            If _conn Is Nothing Then Throw SqliteBridge.AdoError("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Dim values = Me.Parameters.Values()
            Dim given = TryCast(Parameters, Object())
            If given IsNot Nothing Then values = given.Select(Function(v) New KeyValuePair(Of String, Object)("", v)).ToList()
            Dim text = CommandText
            If CommandType = CommandTypeEnum.adCmdTable OrElse CommandType = CommandTypeEnum.adCmdTableDirect Then text = "SELECT * FROM " & SqliteBridge.Bracket(text)
            Return _conn.ExecuteWith(text, values, RecordsAffected)
        End Function
    End Class

    Public Class CommandClass
        Inherits Command
    End Class

    Public Class Parameters
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Parameter)

        Public Sub Append([Object] As Object)
            _list.Add(CType([Object], Parameter))
        End Sub

        Public Sub Delete(Index As Object)
            _list.Remove(Item(Index))
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike ADO, whose Parameters.Refresh asks the provider for
        ''' the command's parameter definitions and fills the collection.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Parameter
            Get
                If TypeOf Index Is String Then
                    Dim p = _list.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If p Is Nothing Then Throw SqliteBridge.AdoError("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                    Return p
                End If
                Return _list(CInt(Index))
            End Get
        End Property

        Friend Function Values() As List(Of KeyValuePair(Of String, Object))
            ' Output and return-value parameters are left out of the bound values and never
            ' receive a value after execution, unlike ADO, which fills them from the provider.
            Return _list.Where(Function(p) p.Direction <> ParameterDirectionEnum.adParamReturnValue AndAlso p.Direction <> ParameterDirectionEnum.adParamOutput).
                Select(Function(p) New KeyValuePair(Of String, Object)(KindOf(p.Type), p.Value)).ToList()
        End Function

        Private Shared Function KindOf(t As DataTypeEnum) As String
            Select Case t
                Case DataTypeEnum.adBoolean : Return "bool"
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp, DataTypeEnum.adDBTime : Return "date"
                Case DataTypeEnum.adInteger, DataTypeEnum.adSmallInt, DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt, DataTypeEnum.adBigInt : Return "int32"
                Case DataTypeEnum.adDouble, DataTypeEnum.adSingle, DataTypeEnum.adNumeric : Return "double"
                Case DataTypeEnum.adCurrency, DataTypeEnum.adDecimal : Return "decimal"
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar, DataTypeEnum.adVarChar, DataTypeEnum.adLongVarChar, DataTypeEnum.adChar, DataTypeEnum.adWChar, DataTypeEnum.adBSTR : Return "text"
            End Select
            Return ""
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Value As Object
        Public Property Precision As Byte
        Public Property NumericScale As Byte
    End Class
End Namespace
