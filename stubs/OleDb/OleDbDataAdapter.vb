' Stand-in for System.Data.OleDb.OleDbDataAdapter of the Jet provider, which Mono lacks. Fill runs
' the select command on the SQLite store; as with any data adapter, a closed connection is opened
' for the read and closed again. Only the members the program calls are here.
Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Private ReadOnly SelectCommand As OleDbCommand

        Public Sub New(ByVal SelectCommand As OleDbCommand)
            Me.SelectCommand = SelectCommand
        End Sub

        Public Function Fill(ByVal Table As DataTable) As Integer
            Using Cmd As Mono.Data.Sqlite.SqliteCommand = SelectCommand.ToSqlite()
                Using Adapter As New Mono.Data.Sqlite.SqliteDataAdapter(Cmd)
                    Return Adapter.Fill(Table)
                End Using
            End Using
        End Function
    End Class

End Namespace
