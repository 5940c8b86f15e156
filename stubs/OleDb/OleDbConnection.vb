' Stand-in for System.Data.OleDb.OleDbConnection with the Jet provider, which Mono lacks. It opens
' the file named by the Jet connection string's Data Source as a SQLite database through
' Mono.Data.Sqlite. Only the members the program calls are here.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        ' The SQLite connection that does the work; commands and adapters run on it.
        Friend ReadOnly Store As New Mono.Data.Sqlite.SqliteConnection
        Private JetString As String = ""

        ''' <summary>
        ''' The Jet string as given. Only its Data Source is used: the file must exist, as with Jet,
        ''' and its backslashes are turned into the separator of the system.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return JetString
            End Get
            Set(ByVal value As String)
                Dim Jet As New Common.DbConnectionStringBuilder
                Dim Sqlite As New Mono.Data.Sqlite.SqliteConnectionStringBuilder
                Jet.ConnectionString = value
                Sqlite.DataSource = CStr(Jet("Data Source")).Replace("\", IO.Path.DirectorySeparatorChar)
                Sqlite.FailIfMissing = True
                Store.ConnectionString = Sqlite.ConnectionString
                JetString = value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                Return Store.State
            End Get
        End Property

        Public Sub Open()
            Store.Open()
        End Sub

        Public Sub Close()
            Store.Close()
        End Sub
    End Class

End Namespace
