' The form runs a ChromeWebBrowser and keeps its choices in an INI file named by
' AppSettings.BindingOptions.ConfigFilePath. The first time the form is invalidated, it fills the
' search, device, province, city and from fields from that file. On closing, it marks the app as
' closed, quits both drivers, stops the check-back timer and starts a program from the startup
' folder.
Imports Ellenor
Imports OpenQA.Selenium
Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private _isClosing As Boolean = False
    Private _browser As ChromeWebBrowser = New ChromeWebBrowser()
    Private _baseTitle As String = ResolveFromIndex(2350)
    Private _isRunning As Boolean = False
    Private _isCounting As Boolean = False
    Private _isBusy As Boolean = False

    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    Private Sub NavigateBrowser(a As String, b As Object)
        OpenUrlInBrowser(_browser, a)
    End Sub

    Private Sub OnMainFormClosing(a As Object, b As FormClosingEventArgs) Handles Me.FormClosing
        ' This flag is set before anything below can fail, so it is raised on every close.
        AppSettings.BindingOptions.HasClosed = True
        ' Errors from quitting the drivers are swallowed, so the timer is still stopped and the
        ' process still started.
        Try
            QuitDriver(_primaryDriver)
            QuitDriver(_secondaryDriver)
        Catch ex As Exception
        End Try
        SetTimerEnabled(GetCheckBackTimerObject(Me), False)
        Dim psi As New ProcessStartInfo()
        ' The file to start is the startup path joined with a resolved name.
        SetProcessFileName(psi, ConcatStrings(GetStartupPath(), ResolveFromIndex(2374)))
        Dim pro As Process = StartProcess(psi)
    End Sub

    ''' <summary>
    ''' This runs on the first Invalidated event only, when the window opens, so a later repaint
    ''' request does not re-read these settings over the controls.
    ''' </summary>
    Private Sub OnFormInvalidated(a As Object, b As InvalidateEventArgs) Handles Me.Invalidated
        RemoveHandler Me.Invalidated, AddressOf OnFormInvalidated
        SetComboBoxText(GetSearchComboBox(Me), ReadIni(ResolveFromIndex(1164), ResolveFromIndex(2410), ResolveFromIndex(2422), AppSettings.BindingOptions.ConfigFilePath))
        SetComboBoxText(GetDeviceComboBox(Me), ReadIni(ResolveFromIndex(1164), ResolveFromIndex(2430), ResolveFromIndex(2442), AppSettings.BindingOptions.ConfigFilePath))
        ' Provinces are loaded before the saved province is applied, so the province combo box has
        ' its list when its text is set.
        LoadProvinces()
        SetComboBoxText(GetProComboBox(Me), ReadIni(ResolveFromIndex(1164), ResolveFromIndex(2454), ResolveFromIndex(2462), AppSettings.BindingOptions.ConfigFilePath))
        SetComboBoxText(GetCityComboBox(Me), ReadIni(ResolveFromIndex(1164), ResolveFromIndex(2470), "", AppSettings.BindingOptions.ConfigFilePath))
        ' The saved value is trimmed before it goes into the text box.
        SetTextBoxText(GetFromTextBox(Me), TrimText(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(2478), ResolveFromIndex(1530), AppSettings.BindingOptions.ConfigFilePath)))
    End Sub
End Class
End Namespace
