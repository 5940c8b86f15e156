' Stand-in for System.Data.OleDb.OleDbParameter, OleDbParameterCollection and OleDbType of the Jet
' provider, which Mono lacks. Parameters are bound by position, as Jet binds them; the names only
' find a parameter in its collection. Only the members the program calls are here.
Namespace Global.System.Data.OleDb

    ' The OLE DB type codes of the types the program binds.
    Public Enum OleDbType
        [Integer] = 3
        [Date] = 7
        [Boolean] = 11
        [Decimal] = 14
        VarChar = 200
    End Enum

    Public Class OleDbParameter
        Public ParameterName As String
        Public Value As Object
        ' Nothing for a parameter added with AddWithValue: its type is taken from its value.
        Friend Type As Nullable(Of OleDbType)

        Public Sub New(ByVal Name As String, ByVal DataType As OleDbType)
            ParameterName = Name
            Type = DataType
        End Sub

        Friend Sub New(ByVal Name As String, ByVal Value As Object)
            ParameterName = Name
            Me.Value = Value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly List As New List(Of OleDbParameter)

        Public Function Add(ByVal Parameter As OleDbParameter) As OleDbParameter
            List.Add(Parameter)
            Return Parameter
        End Function

        Public Function Add(ByVal Name As String, ByVal DataType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(Name, DataType))
        End Function

        Public Function AddWithValue(ByVal Name As String, ByVal Value As Object) As OleDbParameter
            Return Add(New OleDbParameter(Name, Value))
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As OleDbParameter
            Get
                Dim Found As OleDbParameter = List.Find(Function(P) String.Equals(P.ParameterName, Name, StringComparison.OrdinalIgnoreCase))
                If Found Is Nothing Then Throw New IndexOutOfRangeException("No parameter named " & Name & ".")
                Return Found
            End Get
        End Property
    End Class

End Namespace
