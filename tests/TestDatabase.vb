''' <summary>
''' Makes AddressKit databases for the tests, as the SQLite files that the stand-in of the Access
''' engine (stubs/OleDb.vb) reads, and reads back what the unlock stamped.
''' </summary>
Friend Module TestDatabase

    Public Const EarlierLogout = "2026-11-30 17:45:00"

    ''' <summary>Sessions in openSessions are still logged in; those in closedSessions logged out at EarlierLogout.</summary>
    Function Make(openSessions As String(), closedSessions As String(), Optional extension As String = ".accdb") As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "AddressKit1_db" & extension)
        Using connection As New SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As New SqliteCommand("CREATE TABLE TBenutzer (BenNr INTEGER PRIMARY KEY, BenName TEXT, BenLetzterLogout DATETIME)", connection)
                command.ExecuteNonQuery()
            End Using
            For Each session In openSessions.Select(Function(n) (n, CObj(DBNull.Value))).Concat(closedSessions.Select(Function(n) (n, CObj(EarlierLogout))))
                Using command As New SqliteCommand("INSERT INTO TBenutzer (BenName, BenLetzterLogout) VALUES (@name, @logout)", connection)
                    command.Parameters.AddWithValue("@name", session.Item1)
                    command.Parameters.AddWithValue("@logout", session.Item2)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return file
    End Function

    ''' <summary>Each session's name with its logout time as stored (Nothing where there is none).</summary>
    Function Logouts(file As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Using connection As New SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As New SqliteCommand("SELECT BenName, CAST(BenLetzterLogout AS TEXT) FROM TBenutzer", connection), reader = command.ExecuteReader()
                While reader.Read()
                    result(reader.GetString(0)) = If(reader.IsDBNull(1), Nothing, reader.GetString(1))
                End While
            End Using
        End Using
        Return result
    End Function

End Module
