Namespace My
    Partial Friend Class MyApplication
        'Bajo Mono, Application.Exit() dentro de un Load desecha el formulario y mostrarlo despues lanza
        'ObjectDisposedException cuando el programa ya ha terminado; cualquier otro fallo sigue sin manejar.
        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            If Not TypeOf e.Exception Is ObjectDisposedException Then
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw()
            End If
        End Sub
    End Class
End Namespace
