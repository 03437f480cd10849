Namespace My
    ''' <summary>
    ''' The start: the splash screen, then the main window as the default instance, so that every
    ''' FormWorkspace.X call reaches the running window.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateSplashScreen()
            SplashScreen = My.Forms.FormSplash
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            MainForm = My.Forms.FormWorkspace
        End Sub

        ''' <summary>
        ''' An exception that no handler caught goes to the program's error report; the program goes on.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Exceptions.Handle(e.Exception)
            e.ExitApplication = False
        End Sub

    End Class
End Namespace
