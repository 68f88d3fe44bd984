' Logs application shutdown, and logs unhandled exceptions as critical with their type name while
' keeping the application running.
Imports CommonDll.ClassMyLog

Namespace My

    Partial Class MyApplication

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            WriteEntry("shutdown")
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' The framework no longer ends the application, so work continues after the exception
            ' is logged below.
            e.ExitApplication = False
            WriteException(e.Exception, TraceEventType.Critical, "MyApplication_UnhandledException:" & e.Exception.GetType.FullName)
        End Sub
    End Class
End Namespace
