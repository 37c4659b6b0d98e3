Namespace My

    ''' <summary>
    ''' The auto and setting modes close the main form from inside its Load. Mono's WinForms then still
    ''' goes on to show the disposed form and throws ObjectDisposedException out of Application.Run; for
    ''' a main form that has been closed that is the end of the program, which ends quietly. Any other
    ''' exception is thrown on as before.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' The closed main form is no longer the application's (MainForm is Nothing).
            If TypeOf e.Exception Is ObjectDisposedException AndAlso Me.MainForm Is Nothing AndAlso
                CType(e.Exception, ObjectDisposedException).ObjectName = GetType(Global.MeasExport.mainForm).FullName Then
                e.ExitApplication = True
                Return
            End If
            System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw()
        End Sub

    End Class
End Namespace
