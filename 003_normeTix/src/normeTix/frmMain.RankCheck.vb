' Opens one of two Selenium Chrome sessions, chosen by the search combo box text, and fills in a
' login form using credentials read from the registry. RunRankCheck decides which session to use.
' If that session's flag is set, it checks that the browser is still alive and relaunches it if
' not; otherwise it first shows the back page tab and then launches. OpenPrimaryBrowser and
' OpenSecondaryBrowser follow the same sequence: quit the old driver, start Chrome, poll the page
' source for a marker, type the credentials, and enable the check-back timer. The fields shared
' across these steps are _primaryDriver, _secondaryDriver, _isRunning, _isCounting and _browser.
Imports System.Collections.ObjectModel
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports Newtonsoft.Json
Imports System.Net.WebRequestMethods
Imports System.Data.SqlClient

Namespace normeTix
Partial Public Class frmMain
    Inherits Form


    '开始查排名
    Private Sub RunRankCheck()

        ' This setting is enabled on every call, including calls that leave at the early exit just
        ' below.
        AppSettings.BindingOptions.Enabled = True

        ' With Or rather than OrElse, both comparisons always run, so the combo text is read
        ' twice; either match ends the method without opening anything.
        If GetComboText(GetSearchComboBox(Me)) = ResolveFromIndex(2550) Or GetComboText(GetSearchComboBox(Me)) = ResolveFromIndex(2526) Then
            Exit Sub
        End If

        ' Any combo text other than the two handled below leaves the method having done nothing
        ' except the settings change above.
        Dim searchType As String = GetComboText(GetSearchComboBox(Me))

        If searchType = ResolveFromIndex(2422) Then

            ' A set _isRunning means a primary session is believed to be open, so the code only
            ' probes it instead of relaunching.
            If _isRunning Then
                '判断浏览器是否还在
                Try
                    ' Both reads throw once the Chrome window or driver session is gone. Their
                    ' values are never used, so they serve purely as a liveness probe.
                    Dim windowHandle As String = GetWindowHandle(_primaryDriver)
                    Dim windowHandles As ReadOnlyCollection(Of String) = _primaryDriver.WindowHandles
                    SetParentControl(GetBaiduBackPage(Me), Nothing)
                Catch ex As Exception
                    ' The flag is cleared and a fresh session started, which replaces the dead
                    ' driver.
                    MsgBox(ResolveFromIndex(34764), vbOKOnly)
                    _isRunning = False
                    OpenPrimaryBrowser()
                End Try
            Else
                ' The back page is attached to the main tab and selected before Chrome launches,
                ' so it is visible while the browser starts.
                SetParentControl(GetBaiduBackPage(Me), GetMainTab(Me))
                SetSelectedTab(GetMainTab(Me), GetBaiduBackPage(Me))
                OpenUrlInBrowser(_browser, ResolveFromIndex(37592))
                OpenPrimaryBrowser()
            End If

        ElseIf searchType = ResolveFromIndex(2506) Then

            ' Same probe-or-launch pattern as the primary branch, but for the secondary driver,
            ' guarded by _isCounting.
            If _isCounting Then
                '判断浏览器是否还在
                Try
                    Dim windowHandle As String = GetWindowHandle(_secondaryDriver)
                    Dim windowHandles As ReadOnlyCollection(Of String) = _secondaryDriver.WindowHandles
                    SetParentControl(GetBaiduBackPage(Me), Nothing)
                Catch ex As Exception
                    MsgBox(ResolveFromIndex(34832), vbOKOnly)
                    _isCounting = False
                    OpenSecondaryBrowser()
                End Try
            Else
                SetParentControl(GetBaiduBackPage(Me), GetMainTab(Me))
                SetSelectedTab(GetMainTab(Me), GetBaiduBackPage(Me))
                OpenUrlInBrowser(_browser, ResolveFromIndex(37592))
                OpenSecondaryBrowser()
            End If

        End If

    End Sub


    '打开第二个浏览器并登录
    Private Sub OpenSecondaryBrowser()

        Dim userName As String
        Dim password As String
        Dim pageSource As String
        Dim attempt As Byte
        Dim service As ChromeDriverService
        Dim options As ChromeOptions
        Dim passwordElement As IWebElement

        '关闭旧的浏览器
        Try
            ' Errors on quit are swallowed so that a crashed or never-created old session cannot
            ' block the new launch.
            QuitDriver(_secondaryDriver)
        Catch ex As Exception
        End Try

        Try
            ' Cleared first, so a failed launch leaves the field holding Nothing rather than the
            ' old, quit driver.
            _secondaryDriver = Nothing

            service = CreateChromeDriverService()
            SetHideCommandPromptWindow(service, True)

            options = New ChromeOptions()
            ' The first three arguments match OpenPrimaryBrowser's; the fourth differs between the
            ' two sessions.
            AddChromeArguments(options, New String() {ResolveFromIndex(41844)})
            AddChromeArguments(options, New String() {ResolveFromIndex(41880)})
            AddChromeArguments(options, New String() {ResolveFromIndex(41916)})
            AddChromeArguments(options, New String() {ResolveFromIndex(41942)})

            _secondaryDriver = New ChromeDriver(service, options)
            MaximizeWindow(GetWindow(ManageBrowser(_secondaryDriver)))
            NavigateToUrl(GetNavigation(_secondaryDriver), ResolveFromIndex(41996))

        Catch ex As Exception
            ' The two substring checks are independent, so both can fire for one message. Whatever
            ' the message, the method returns before any login step.
            Dim message As String = GetExceptionMessage(ex)

            If InStr(message, ResolveFromIndex(42052)) > 0 Then
                MsgBox(ResolveFromIndex(42140), vbOKOnly, ResolveFromIndex(34594))
                btnChromeBug_Click(Nothing, Nothing)
            End If

            If InStr(message, ResolveFromIndex(42236)) > 0 Then
                MsgBox(ResolveFromIndex(42290), vbOKOnly, ResolveFromIndex(34594))
                StartProcess(ResolveFromIndex(646))
                OnMainFormClosing(Nothing, Nothing)
            End If

            Exit Sub
        End Try

        ' Each stored value goes through DecryptText twice, and a missing registry value falls
        ' back to "".
        userName = DecryptText(DecryptText(ReadRegistryValue(ResolveFromIndex(42372), ResolveFromIndex(42448), "")))
        password = DecryptText(DecryptText(ReadRegistryValue(ResolveFromIndex(42372), ResolveFromIndex(42458), "")))

        ' An empty user name skips the wait and form fill, and the check-back timer is left off.
        If userName = "" Then
            Exit Sub
        End If

        Pause(500)

        '等待页面加载完成
        pageSource = Nothing
        ' attempt runs from 0 to 10, giving at most 11 reads one second apart after the 500 ms
        ' pause. If a read throws, pageSource keeps its last value, and InStr on Nothing returns
        ' 0, so the loop continues.
        attempt = 0
        Do
            ProcessEvents()

            Try
                pageSource = GetPageSource(_secondaryDriver)
            Catch ex As Exception
            End Try

            If InStr(pageSource, ResolveFromIndex(42468)) > 0 Then
                Exit Do
            End If

            If attempt >= 10 Then
                ' On timeout only _browser is stopped, not this driver, and the form fill below is
                ' still attempted.
                StopBrowser(_browser)
                Exit Do
            End If

            attempt += 1
            Pause(1000)
        Loop

        '输入账号和密码
        Try
            Dim userNameElement As IWebElement = FindElementBy(_secondaryDriver, ById(ResolveFromIndex(42518)))
            TypeText(userNameElement, userName)

            ' The password is typed only when this registry value equals the expected text; the
            ' user name is always typed.
            If ReadRegistryValue(ResolveFromIndex(42538), ResolveFromIndex(42636), ResolveFromIndex(42656)) = ResolveFromIndex(42670) Then
                passwordElement = FindElementBy(_secondaryDriver, ById(ResolveFromIndex(42682)))
                TypeText(passwordElement, password)
            End If
        Catch ex As Exception
        End Try

        ' The timer starts whether or not the fill succeeded.
        SetTimerEnabled(GetCheckBackTimerObject(Me), True)

    End Sub


    '打开第一个浏览器并登录
    Private Sub OpenPrimaryBrowser()

        Dim userName As String
        Dim password As String
        Dim pageSource As String
        Dim attempt As Byte
        Dim service As ChromeDriverService
        Dim options As ChromeOptions
        Dim userNameElement As IWebElement
        Dim loginTabElement As IWebElement
        Dim rememberPassword As Boolean
        Dim passwordElement As IWebElement

        '关闭旧的浏览器
        Try
            ' Same teardown and launch sequence as OpenSecondaryBrowser, but with its own fourth
            ' argument and start URL.
            QuitDriver(_primaryDriver)
        Catch ex As Exception
        End Try

        Try
            _primaryDriver = Nothing

            service = CreateChromeDriverService()
            SetHideCommandPromptWindow(service, True)

            options = New ChromeOptions()
            AddChromeArguments(options, New String() {ResolveFromIndex(41844)})
            AddChromeArguments(options, New String() {ResolveFromIndex(41880)})
            AddChromeArguments(options, New String() {ResolveFromIndex(41916)})
            AddChromeArguments(options, New String() {ResolveFromIndex(42702)})

            _primaryDriver = New ChromeDriver(service, options)
            MaximizeWindow(GetWindow(ManageBrowser(_primaryDriver)))
            NavigateToUrl(GetNavigation(_primaryDriver), ResolveFromIndex(42754))

        Catch ex As Exception
            Dim message As String = GetExceptionMessage(ex)

            If InStr(message, ResolveFromIndex(42052)) > 0 Then
                MsgBox(ResolveFromIndex(42140), vbOKOnly, ResolveFromIndex(34594))
                btnChromeBug_Click(Nothing, Nothing)
            End If

            If InStr(message, ResolveFromIndex(42236)) > 0 Then
                MsgBox(ResolveFromIndex(42290), vbOKOnly, ResolveFromIndex(34594))
                StartProcess(ResolveFromIndex(646))
                OnMainFormClosing(Nothing, Nothing)
            End If

            Exit Sub
        End Try

        ' These registry value names differ from the secondary session's, so each browser logs in
        ' with its own account.
        userName = DecryptText(DecryptText(ReadRegistryValue(ResolveFromIndex(42372), ResolveFromIndex(42802), "")))
        password = DecryptText(DecryptText(ReadRegistryValue(ResolveFromIndex(42372), ResolveFromIndex(42812), "")))

        If userName = "" Then
            Exit Sub
        End If

        Pause(500)

        '等待页面加载完成
        pageSource = Nothing
        attempt = 0
        Do
            ProcessEvents()

            Try
                pageSource = GetPageSource(_primaryDriver)
            Catch ex As Exception
            End Try

            ' The ready marker here differs from the secondary session's.
            If InStr(pageSource, ResolveFromIndex(42822)) > 0 Then
                Exit Do
            End If

            If attempt >= 10 Then
                StopBrowser(_browser)
                Exit Do
            End If

            attempt += 1
            Pause(1000)
        Loop

        '输入账号和密码
        Try
            ' This check uses the last polled source. After a timeout in which every read failed,
            ' that source is Nothing, so the click is skipped.
            If InStr(pageSource, ResolveFromIndex(42858)) > 0 Then
                loginTabElement = FindElementBy(_primaryDriver, ByCssSelector(ResolveFromIndex(42948)))
                ClickElement(loginTabElement)
            End If

            userNameElement = FindElementBy(_primaryDriver, ById(ResolveFromIndex(43000)))
            TypeText(userNameElement, userName)

            ' Same comparison as in OpenSecondaryBrowser, but read from a different registry key.
            rememberPassword = ReadRegistryValue(ResolveFromIndex(43038), ResolveFromIndex(42636), ResolveFromIndex(42656)) = ResolveFromIndex(42670)

            If rememberPassword Then
                passwordElement = FindElementBy(_primaryDriver, ById(ResolveFromIndex(43136)))
                TypeText(passwordElement, password)
            End If
        Catch ex As Exception
        End Try

        ' As with the secondary session, the timer is enabled regardless of how the login steps
        ' went.
        SetTimerEnabled(GetCheckBackTimerObject(Me), True)

    End Sub
End Class
End Namespace
