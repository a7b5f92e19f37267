' Lets a user pick an AddressKit Access database, lists the TBenutzer rows whose BenLetzterLogout
' is NULL, and on request stamps those rows with the current time so they no longer count as
' logged in. cmdBrowse_Click fills tboDatabase and calls GetCurrentUsers to bind the list, and it
' enables the unlock button only when rows were found. btnUnlock_Click first runs
' CheckBeforeUnlock, which validates the inputs and removes the .laccdb lock file. UnlockUsers
' then runs the UPDATE, and its row count decides whether the form closes. Each database method
' opens and disposes its own connection, and errors are shown in message boxes instead of being
' thrown.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Principal

Public Class frmUnlock
    ''' <summary>
    ''' Caption for every message box this form shows.
    ''' </summary>
    Const mcAnwendung = "AddressKit"
    ''' <summary>
    ''' The file path is appended directly after "Data Source=", so GetCurrentUsers and UnlockUsers
    ''' both open exactly the file they are given.
    ''' </summary>
    Const mcConnectionStringAccess = "Provider=Microsoft.ACE.OLEDB.12.0; Data Source="

    Private Sub frmUnlock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me
            ' Filled once on load; CheckBeforeUnlock refuses to unlock if this box is empty.
            .tboCurrentUser.Text = GetCurrentUser()
        End With
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub btnUnlock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnlock.Click
        Dim lisUnlocked As Integer

        If CheckBeforeUnlock() Then
            ' Uses the current text of tboDatabase rather than the file last listed by
            ' cmdBrowse_Click. UnlockUsers returns 0 after any error, and it has already shown its
            ' own message by then.
            lisUnlocked = UnlockUsers(Me.tboDatabase.Text)
            MessageBox.Show(String.Format("Anzahl entsperrter Benutzer: {0}", lisUnlocked), _
                            mcAnwendung, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            ' With 0 rows updated the form stays open, so another database can be chosen.
            If lisUnlocked > 0 Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects every problem as a line starting with "- ", so the lines complete the sentence
    ''' shown at the end. For example, an empty user and an empty database give two lines joined by
    ''' a newline. As a side effect it deletes an existing lock file, so True means no problem was
    ''' found and no lock file is left over.
    ''' </summary>
    Private Function CheckBeforeUnlock() As Boolean
        Dim lisErrMessage As String
        Dim lisLockFilename As String
        Dim lisUnlock As Boolean
        Dim lisWarnMessage As String

        With Me
            lisUnlock = True
            lisErrMessage = String.Empty
            lisWarnMessage = String.Empty
            lisLockFilename = String.Empty

            If .tboCurrentUser.TextLength = 0 Then
                If lisErrMessage.Length > 0 Then
                    lisErrMessage += Environment.NewLine
                End If
                lisErrMessage += "- der Name des aktuellen Users fehlt"
            End If
            If .tboDatabase.TextLength = 0 Then
                If lisErrMessage.Length > 0 Then
                    lisErrMessage += Environment.NewLine
                End If
                lisErrMessage += "- der Name der AddressKit-Datenbank fehlt"
            Else
                ' Even when the database file is missing, the lock file check below still runs on
                ' the derived name.
                If Not ExistsFile(.tboDatabase.Text) Then
                    If lisErrMessage.Length > 0 Then
                        lisErrMessage += Environment.NewLine
                    End If
                    lisErrMessage += "- die AddressKit-Datenbank nicht existiert"
                End If

                lisLockFilename = GetLockFilename(.tboDatabase.Text)
                If ExistsFile(lisLockFilename) Then
                    ' Deleting fails while the lock file is still held open, and that case is
                    ' reported as users still having the database open.
                    If Not DeleteLockFile(lisLockFilename) Then
                        If lisErrMessage.Length > 0 Then
                            lisErrMessage += Environment.NewLine
                        End If
                        lisErrMessage += "- noch Benutzer die Datenbank geöffnet haben"
                    End If
                End If
            End If
        End With

        If lisErrMessage.Length > 0 Then
            lisUnlock = False
            MessageBox.Show("Die aktuellen Benutzer können nicht entsperrt werden, weil " _
                         + Environment.NewLine + lisErrMessage, _
                            mcAnwendung, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
        End If

        Return lisUnlock
    End Function

    Private Function GetCurrentUser() As String
        Return WindowsIdentity.GetCurrent().Name
    End Function

    Private Function ExistsFile(ByVal Filename As String) As Boolean
        Return File.Exists(Filename)
    End Function

    ''' <summary>
    ''' Shows in lboUsers the users whose logout is still open. Errors are reported in message boxes
    ''' and leave the list empty.
    ''' </summary>
    Private Sub GetCurrentUsers(ByVal Filename As String)
        Dim lisCommandstring As String
        Dim lisConnection As OleDbConnection
        Dim lisConnectionString As String
        Dim lisDataAdapter As OleDbDataAdapter
        Dim lisDatatable As DataTable

        lisConnectionString = mcConnectionStringAccess & Filename

        lisConnection = New OleDbConnection(lisConnectionString)
        Try
            lisConnection.Open()

            ' A NULL BenLetzterLogout marks a user as still logged in. UnlockUsers updates rows
            ' with the same condition, so the list previews exactly those rows.
            lisCommandstring = "SELECT BenNr, BenName FROM TBenutzer WHERE BenLetzterLogout IS NULL"
            lisDataAdapter = New OleDbDataAdapter(lisCommandstring, lisConnection)
            Try
                With Me
                    ' Clearing first ensures that a database with no open users shows an empty
                    ' list instead of the previous file's users. That empty list is what
                    ' cmdBrowse_Click checks through Items.Count.
                    .lboUsers.DataSource = Nothing
                End With
                lisDatatable = New DataTable
                lisDataAdapter.Fill(lisDatatable)
                If lisDatatable.Rows.Count > 0 Then
                    With Me.lboUsers
                        ' Member names are set before DataSource so the binding uses these columns
                        ' from the start.
                        .ValueMember = "BenNr"
                        .DisplayMember = "BenName"
                        .DataSource = lisDatatable
                        ' Removes the selection from the first row after binding, so no user
                        ' appears chosen.
                        .SetSelected(0, False)
                    End With
                End If
            Catch OleException As OleDbException
                MessageBox.Show(OleException.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            Catch IndexException As IndexOutOfRangeException
                MessageBox.Show(IndexException.Message, _
                                    mcAnwendung, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
            Catch ex As Exception
                MessageBox.Show(ex.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            Finally
                ' The adapter is disposed whether or not Fill succeeded.
                lisDataAdapter.Dispose()
            End Try
        Catch OleException As OleDbException
            MessageBox.Show("Fehler beim Aufbau der Verbindung zur Datenbank: " _
                            & OleException.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
        Finally
            ' Open may have thrown, so Close is called only on an open connection, while Dispose
            ' always runs.
            If lisConnection.State = ConnectionState.Open Then
                lisConnection.Close()
            End If
            lisConnection.Dispose()
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            With Me.ofdDatabase
                .InitialDirectory = Environment.CurrentDirectory
                .Title = "Wählen Sie eine AddressKit-Datenbank aus..."
                ' Only files whose names start with "AddressKit" and end in "_db.accdb" are
                ' offered, for example AddressKit_Test_db.accdb.
                .Filter = "AddressKit-Datenbanken (*.accdb)|AddressKit*_db.accdb"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.tboDatabase.Text = .FileName
                    GetCurrentUsers(.FileName)
                    With Me
                        ' Stays disabled when no users were found or when GetCurrentUsers failed,
                        ' because the list is empty in both cases.
                        .btnUnlock.Enabled = (.lboUsers.Items.Count > 0)
                    End With
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                            mcAnwendung, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetLockFilename(ByVal Filename As String) As String
        ' Replaces the last extension, so "AddressKit_Test_db.accdb" becomes
        ' "AddressKit_Test_db.laccdb".
        Return Path.ChangeExtension(Filename, ".laccdb")
    End Function

    ''' <summary>
    ''' Any exception from File.Delete is turned into False; the caller only calls this after
    ''' confirming the file exists.
    ''' </summary>
    Private Function DeleteLockFile(ByVal Filename As String) As Boolean
        Dim lisSuccessful As Boolean
        Try
            lisSuccessful = True
            File.Delete(Filename)
        Catch ex As Exception
            lisSuccessful = False
        End Try

        Return lisSuccessful
    End Function

    Private Function UnlockUsers(ByVal Filename As String) As Integer
        Dim lisCommand As OleDbCommand
        Dim lisConnection As OleDbConnection
        Dim lisConnectionstring As String
        Dim lisUnlocked As Integer

        lisConnectionstring = mcConnectionStringAccess & Filename
        lisUnlocked = 0

        lisConnection = New OleDbConnection(lisConnectionstring)
        Try
            lisConnection.Open()

            lisCommand = New OleDbCommand()
            Try
                With lisCommand
                    .Connection = lisConnection
                    ' ExecuteNonQuery returns the number of rows changed, which is the count
                    ' reported to the user.
                    .CommandText = "UPDATE TBenutzer SET BenLetzterLogout=NOW WHERE BenLetzterLogout IS NULL"
                    lisUnlocked = .ExecuteNonQuery
                End With
            Catch OleException As OleDbException
                MessageBox.Show("Fehler beim Aktualisieren der Datenbank: " _
                            & OleException.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            Catch ex As Exception
                MessageBox.Show(ex.Message, _
                                    mcAnwendung, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
            Finally
                lisCommand.Dispose()
            End Try

        Catch OleException As OleDbException
            MessageBox.Show("Fehler beim Aufbau der Verbindung zur Datenbank: " _
                            & OleException.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                                mcAnwendung, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
        Finally
            If lisConnection.State = ConnectionState.Open Then
                lisConnection.Close()
            End If
            lisConnection.Dispose()
        End Try

        ' Stays 0 when the connection or the update failed.
        Return lisUnlocked
    End Function

End Class
