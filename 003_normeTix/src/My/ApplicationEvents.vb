Namespace My
    ''' <summary>
    ''' An unhandled exception is written to the error output and the program goes on, as after Windows Forms' own error box.
    ''' </summary>
    Partial Friend Class MyApplication
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            e.ExitApplication = False
            Console.Error.WriteLine(e.Exception)
        End Sub
    End Class
End Namespace
