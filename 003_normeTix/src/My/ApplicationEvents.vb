Namespace My
    ''' <summary>
    ''' As Windows Forms does by default: an unhandled exception is shown and the program goes on.
    ''' </summary>
    Partial Friend Class MyApplication
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            e.ExitApplication = False
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
        End Sub
    End Class
End Namespace
