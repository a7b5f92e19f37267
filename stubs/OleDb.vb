' Stand-in for System.Data.OleDb and the Access database engine, neither of which Mono has: only the
' members that frmUnlock calls. It hands the work on to SQLite (Mono.Data.Sqlite): the connection
' string's Data Source names the database file, which is read as an SQLite database, and Access's
' NOW becomes SQLite's local current date and time.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim lisSettings As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            ' A missing file is not created: opening it fails, as with Access.
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {
                .DataSource = CStr(lisSettings("Data Source")), .FailIfMissing = True}.ConnectionString)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Try
                Sqlite.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub

        ''' <summary>Access's NOW (or NOW()) becomes SQLite's local current date and time.</summary>
        Friend Shared Function ToSqlite(ByVal commandText As String) As String
            Return Text.RegularExpressions.Regex.Replace(commandText, "\bNOW\b(\s*\(\s*\))?", "datetime('now','localtime')",
                                                         Text.RegularExpressions.RegexOptions.IgnoreCase)
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String

        Public Function ExecuteNonQuery() As Integer
            Using lisCommand As New SqliteCommand(OleDbConnection.ToSqlite(CommandText), Connection.Sqlite)
                Try
                    Return lisCommand.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw New OleDbException(ex)
                End Try
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly mAdapter As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            mAdapter = New SqliteDataAdapter(OleDbConnection.ToSqlite(selectCommandText), selectConnection.Sqlite)
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Try
                Return mAdapter.Fill(dataTable)
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mAdapter.Dispose()
        End Sub
    End Class

    Public Class OleDbException
        Inherits Common.DbException

        Friend Sub New(ByVal inner As SqliteException)
            MyBase.New(inner.Message, inner)
        End Sub
    End Class

End Namespace
