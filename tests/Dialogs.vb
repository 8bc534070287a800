''' <summary>
''' Runs an action that opens a modal dialog (or the main window's own message loop), and closes
''' that form from a timer on the same thread once it shows: with its accept button when accept is
''' True, else as cancelled. Returns the form's title.
''' </summary>
Module Dialogs
    Function CloseDialog(ByVal action As Action, Optional ByVal accept As Boolean = False) As String
        Dim before As Form() = Application.OpenForms.Cast(Of Form).ToArray()
        Dim title As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(
                        Function(f) f.Visible AndAlso (f.Modal OrElse Not before.Contains(f)))
                    If dialog Is Nothing Then Return
                    timer.Stop()
                    title = If(dialog.Text, "") ' an untitled message box has a null Text under Mono
                    If accept Then dialog.AcceptButton.PerformClick() Else dialog.Close()
                End Sub
            timer.Start()
            action()
        End Using
        Return title
    End Function
End Module
