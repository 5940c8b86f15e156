' Stand-in for System.Data.OleDb.OleDbCommand of the Jet provider, which Mono lacks. It runs the
' program's Jet SQL on the SQLite store, after turning the Jet-only forms the program uses into
' SQLite in ToSqlite below. Only the members the program calls are here.
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Private ReadOnly CommandText As String
        Private ReadOnly Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using Cmd As Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using Cmd As Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return Cmd.ExecuteScalar()
            End Using
        End Function

        ' Bare names in an INSERT's VALUES list: Jet takes a name it cannot resolve as a parameter.
        Private Shared ReadOnly BareValue As New Regex("'(?:[^']|'')*'|(?<=(?:^|,)\s*)(?!(?:TRUE|FALSE|NULL)\b)[A-Za-z_]\w*(?=\s*(?:,|$))", RegexOptions.IgnoreCase)
        ' String literals (left as they are), #date# literals, parameters, DELETE * and DateAdd('d', n, date).
        Private Shared ReadOnly JetForm As New Regex("'(?:[^']|'')*'|#(?<Date>[^#]+)#|(?<Param>\?|@\w+)|(?<Delete>\bDELETE\s+\*\s+FROM\b)|\bDateAdd\s*\(\s*'d'\s*,(?<Days>[^,()]+),(?<From>[^,()]+)\)", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' The command as SQLite runs it, on the connection's store. Jet binds parameters by
        ''' position, so each ? or @name (and each bare name in VALUES) becomes @p0, @p1, ... in
        ''' the order they stand, bound to the parameters in the order they were added. A #M/d/yyyy#
        ''' literal becomes the text SQLite stores dates as, DELETE * FROM loses the *, and
        ''' DateAdd('d', n, date) becomes datetime(date, n days). SQLite knows IIF, TRUE and FALSE.
        ''' </summary>
        Friend Function ToSqlite() As Mono.Data.Sqlite.SqliteCommand
            Dim Sql As String = CommandText
            Dim ParamNo As Integer = 0
            Dim Values As Match = Regex.Match(Sql, "^\s*INSERT\b.*?\bVALUES\s*\((?<List>.*)\)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Values.Success Then
                Dim List As Group = Values.Groups("List")
                Sql = Sql.Substring(0, List.Index) & BareValue.Replace(List.Value, Function(M) If(M.Value.StartsWith("'"), M.Value, "?")) & Sql.Substring(List.Index + List.Length)
            End If
            Dim Translate As MatchEvaluator = Nothing
            Translate = Function(M As Match) As String
                            If M.Groups("Date").Success Then
                                Return "'" & Date.Parse(M.Groups("Date").Value, Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss") & "'"
                            ElseIf M.Groups("Param").Success Then
                                ParamNo += 1
                                Return "@p" & (ParamNo - 1)
                            ElseIf M.Groups("Delete").Success Then
                                Return "DELETE FROM"
                            ElseIf M.Groups("Days").Success Then
                                Dim Days As String = JetForm.Replace(M.Groups("Days").Value, Translate)
                                Return "datetime(" & JetForm.Replace(M.Groups("From").Value, Translate) & ", (" & Days & ") || ' days')"
                            End If
                            Return M.Value
                        End Function
            Sql = JetForm.Replace(Sql, Translate)

            Dim Cmd As New Mono.Data.Sqlite.SqliteCommand(Sql, Connection.Store)
            For Ix As Integer = 0 To Parameters.List.Count - 1
                Dim P As OleDbParameter = Parameters.List(Ix)
                ' Jet refuses a parameter that was never given a value.
                If P.Value Is Nothing Then Throw New InvalidOperationException("No value given for one or more required parameters.")
                Dim SqliteParam As New Mono.Data.Sqlite.SqliteParameter("@p" & Ix, P.Value)
                If P.Type.HasValue Then SqliteParam.DbType = DbTypeOf(P.Type.Value)
                Cmd.Parameters.Add(SqliteParam)
            Next
            Return Cmd
        End Function

        Private Shared Function DbTypeOf(ByVal Type As OleDbType) As DbType
            Select Case Type
                Case OleDbType.Integer : Return DbType.Int32
                Case OleDbType.Date : Return DbType.DateTime
                Case OleDbType.Boolean : Return DbType.Boolean
                Case OleDbType.Decimal : Return DbType.Decimal
                Case Else : Return DbType.String
            End Select
        End Function
    End Class

End Namespace
