Imports AddressKit_Unlock

Public Class UnlockTests

    ''' <summary>
    ''' Returns each item as the list box displays it, through GetItemText, so the tests compare the
    ''' shown names whatever object each item is.
    ''' </summary>
    Private Shared Function Listed(form As frmUnlock) As String()
        Dim list = Ui.Find(Of ListBox)(form, "lboUsers")
        Return list.Items.Cast(Of Object)().Select(Function(item) list.GetItemText(item)).ToArray()
    End Function

    ''' <summary>
    ''' The file dialog's answer comes first and any later handlers follow it, because forms are
    ''' answered in the order they open. The queue must be in place before cmdBrowse is clicked,
    ''' since the dialog opens from that click.
    ''' </summary>
    Private Shared Sub Browse(form As frmUnlock, file As String, ParamArray thenAnswer As Action(Of Form)())
        Ui.Answer({Ui.Choose(file)}.Concat(thenAnswer).ToArray())
        Ui.Click(form, "cmdBrowse")
    End Sub

    <Fact>
    Public Sub BrowsingListsTheOpenSessionsAndEnablesEntsperren()
        ' Only the two sessions with no logout time should be listed; Bernd Keller has already
        ' logged out.
        Dim file = TestDatabase.Make({"Anna Berger", "Clara Vogt"}, {"Bernd Keller"})
        Using form As New frmUnlock
            form.Show()
            Browse(form, file)

            Assert.Equal(file, Ui.Find(Of TextBox)(form, "tboDatabase").Text)
            Assert.Equal({"Anna Berger", "Clara Vogt"}, Listed(form))
            Assert.True(Ui.Find(Of Button)(form, "btnUnlock").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseWithNoOpenSessionEmptiesTheListAfterOneWithSessions()
        Using form As New frmUnlock
            form.Show()
            Browse(form, TestDatabase.Make({"Anna Berger"}, {}))
            ' The second database has no open session, so the names from the first browse must be
            ' cleared, not kept.
            Browse(form, TestDatabase.Make({}, {"Bernd Keller"}))

            Assert.Empty(Listed(form))
            Assert.False(Ui.Find(Of Button)(form, "btnUnlock").Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData(".accdb")>
    <InlineData(".ACCDB")>
    Public Sub EntsperrenDeletesTheLockFileStampsTheOpenSessionsAndCountsThem(extension As String)
        Dim file = TestDatabase.Make({"Anna Berger", "Clara Vogt"}, {"Bernd Keller"}, extension)
        ' ChangeExtension swaps only the extension, so AddressKit1_db.ACCDB gives
        ' AddressKit1_db.laccdb; the two cases check that the unlock finds and deletes this lock
        ' file either way.
        Dim lockFile = Path.ChangeExtension(file, ".laccdb")
        IO.File.WriteAllText(lockFile, "")
        Dim messages As New List(Of String)
        Using form As New frmUnlock
            form.Show()
            Browse(form, file)
            ' This replaces Browse's used-up queue, so the next form that opens, the result
            ' message box, is read and confirmed.
            Ui.Answer(Ui.Read(messages))
            Ui.Click(form, "btnUnlock")

            Assert.Equal({"Anzahl entsperrter Benutzer: 2"}, messages)
            Assert.True(form.IsDisposed)
        End Using
        Assert.False(IO.File.Exists(lockFile))
        Dim logouts = TestDatabase.Logouts(file)
        ' Open sessions only need some logout stamp, so the stored time is not compared; the
        ' closed session must keep its earlier value.
        Assert.NotNull(logouts("Anna Berger"))
        Assert.NotNull(logouts("Clara Vogt"))
        Assert.Equal(TestDatabase.EarlierLogout, logouts("Bernd Keller"))
    End Sub

    <Fact>
    Public Sub RefusalNamesEveryReasonThatHolds()
        Dim file = TestDatabase.Make({"Anna Berger"}, {})
        Dim lockFile = Path.ChangeExtension(file, ".laccdb")
        Dim messages As New List(Of String)
        Using form As New frmUnlock
            form.Show()
            Browse(form, file)
            ' The database is removed and a lock file that cannot be deleted is put in its place,
            ' so both reasons hold at once and both must appear, in this order.
            IO.File.Delete(file)
            IO.File.WriteAllText(lockFile, "")
            ' As root, only an immutable lock file resists deletion, as one that Access holds open does.
            Process.Start("chattr", "+i " & lockFile).WaitForExit()
            Try
                Ui.Answer(Ui.Read(messages))
                Ui.Click(form, "btnUnlock")
            Finally
                Process.Start("chattr", "-i " & lockFile).WaitForExit()
            End Try

            Assert.EndsWith(Environment.NewLine & "- die AddressKit-Datenbank nicht existiert" &
                            Environment.NewLine & "- noch Benutzer die Datenbank geöffnet haben", messages.Single())
            Assert.False(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub FileThatIsNoDatabaseShowsTheConnectionErrorAndListsNothing()
        Dim file = TestDatabase.Make({}, {})
        ' Plain text at the same path fails when it is opened as a database, and the error box
        ' opens during the browse, so its handler follows the dialog's.
        IO.File.WriteAllText(file, "no database")
        Dim messages As New List(Of String)
        Using form As New frmUnlock
            form.Show()
            Browse(form, file, Ui.Read(messages))

            Assert.StartsWith("Fehler beim Aufbau der Verbindung zur Datenbank: ", messages.Single())
            Assert.Empty(Listed(form))
            Assert.False(Ui.Find(Of Button)(form, "btnUnlock").Enabled)
        End Using
    End Sub

End Class
