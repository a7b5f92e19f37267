<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmUnlock and the dialogs it opens as a user would, on the test's own thread: each
''' handler given to Answer takes the next form that opens, in turn, while a modal call waits.
''' </summary>
Friend Module Ui

    Private WithEvents answering As Timer
    Private pending As Queue(Of Action(Of Form))
    Private seen As HashSet(Of Form)

    Sub Answer(ParamArray handlers As Action(Of Form)())
        answering?.Dispose()
        pending = New Queue(Of Action(Of Form))(handlers)
        seen = New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        answering = New Timer With {.Interval = 50}
        answering.Start()
    End Sub

    Private Sub answering_Tick(sender As Object, e As EventArgs) Handles answering.Tick
        Dim opened = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not seen.Contains(f))
        If opened Is Nothing Then Return
        seen.Add(opened)
        If pending.Count > 0 Then
            pending.Dequeue()(opened)
        ElseIf opened.Modal Then
            ' A dialog that the test did not expect is closed, so that the test fails on what it finds instead of waiting.
            opened.Close()
        End If
    End Sub

    Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Sub Click(form As Form, name As String)
        Find(Of Button)(form, name).PerformClick()
    End Sub

    ''' <summary>Types the path into the file dialog's name box and opens it.</summary>
    Function Choose(path As String) As Action(Of Form)
        Return Sub(dialog)
                   dialog.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   dialog.AcceptButton.PerformClick()
               End Sub
    End Function

    ''' <summary>Adds the shown message box's text to the list and presses its button.</summary>
    Function Read(text As List(Of String)) As Action(Of Form)
        Return Sub(box)
                   ' Mono's message box draws its text itself: it keeps it in this field.
                   text.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
                   box.AcceptButton.PerformClick()
               End Sub
    End Function

End Module
