Namespace AppSettings
    ''' <summary>
    ''' The program's shared settings and run state (also reached as MyApp.BindingOptions).
    ''' </summary>
    Public Class BindingOptions
        ''' <summary>The INI file beside the program.</summary>
        Public Shared ConfigFilePath As String = Application.StartupPath & "\config.ini"
        ''' <summary>Set when a run is stopped or has finished.</summary>
        Public Shared StopRequested As Boolean
        Public Shared HasClosed As Boolean
        Public Shared Enabled As Boolean
        Public Shared IsLoggedIn As Boolean
        Public Shared IsTrial As Boolean
        Public Shared MachineCode As String = ""
        Public Shared PCVersion As String = Application.ProductVersion
        Public Shared ExpireDate As Date
        Public Shared BiddingAccount As Integer
        Public Shared AccountName As String = ""
        Public Shared UnusedAccount As Integer
        Public Shared QueryLimit As Integer
        Public Shared QueryInterval As Integer

        ''' <summary>Ends the running processes of that name.</summary>
        Public Shared Sub KillProcesses(ByVal name As String)
            For Each p As Process In Process.GetProcessesByName(name)
                p.Kill()
            Next
        End Sub
    End Class
End Namespace

Namespace MyApp
    Public Class BindingOptions
        Inherits AppSettings.BindingOptions
    End Class
End Namespace
