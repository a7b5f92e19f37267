Imports System.Security.Principal

Public Class StartTests

    <Fact>
    Public Sub ProgramShowsCurrentUserAndAbbrechenEndsIt()
        Dim user As String = Nothing, unlockEnabled = True, closed = False
        ' The handler is queued before the entry point runs, because the form only appears while
        ' that call is running; it records the user box and the Entsperren state, then presses
        ' Abbrechen.
        Ui.Answer(Sub(form)
                      user = Ui.Find(Of TextBox)(form, "tboCurrentUser").Text
                      unlockEnabled = Ui.Find(Of Button)(form, "btnUnlock").Enabled
                      Ui.Click(form, "cmdCancel")
                      closed = form.IsDisposed
                      ' A form that Abbrechen left open is disposed here, so the call can return
                      ' and the test fails on closed.
                      If Not closed Then form.Dispose()
                  End Sub)

        ' The single argument is the empty string array that the entry point takes.
        GetType(AddressKit_Unlock.frmUnlock).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})

        Assert.Equal(WindowsIdentity.GetCurrent().Name, user)
        Assert.False(unlockEnabled)
        Assert.True(closed)
    End Sub

End Class
