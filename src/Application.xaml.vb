''' <summary>
''' Shows any exception left unhandled on the UI dispatcher in a modal window, then exits with code
''' -1.
''' </summary>
Public Class Application
    Private Sub Application_DispatcherUnhandledException(sender As Object, e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException
        Dim errWin As New UnhandledErrorWindow()
        errWin.Exception = e.Exception
        errWin.ShowDialog()
        e.Handled = True
        ' ShowDialog blocks, so shutdown waits until that window closes.
        System.Windows.Application.Current.Shutdown(-1)
    End Sub
End Class
