''' <summary>
''' Runs an action that opens a modal dialog (or the main window's own message loop), and closes
''' the newest open form from a timer on the same thread: with its accept button when accept is
''' True, else as cancelled. Returns that form's title.
''' </summary>
Module Dialogs
    Function CloseDialog(ByVal action As Action, Optional ByVal accept As Boolean = False) As String
        Dim title As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    timer.Stop()
                    Dim dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                    title = If(dialog.Text, "") ' an untitled message box has a null Text under Mono
                    If accept Then dialog.AcceptButton.PerformClick() Else dialog.Close()
                End Sub
            timer.Start()
            action()
        End Using
        Return title
    End Function
End Module
