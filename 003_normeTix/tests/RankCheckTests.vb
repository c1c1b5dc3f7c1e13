Imports System.Reflection

''' <summary>
''' The rank check behind the login check: the engine loops through the embedded browser, the
''' record parsing, the stop click, and a back-end browser that cannot start.
''' </summary>
Public Class RankCheckTests
    Implements IDisposable
    ''' <summary>
    ''' Config path for this test; it replaces the shared ConfigFilePath in the constructor and is
    ''' deleted in Dispose.
    ''' </summary>
    Private ReadOnly iniPath As String = TestStrings.QuietIni()
    ''' <summary>
    ''' Captured when the instance is built so Dispose can put the shared static path back for other
    ''' test classes.
    ''' </summary>
    Private ReadOnly oldIni As String = AppSettings.BindingOptions.ConfigFilePath
    Private ReadOnly dir As String = Application.StartupPath
    ''' <summary>
    ''' Indexes 0 to 2 are result files in the startup folder, 3 is the string table beside the
    ''' Ellenor assembly, and 4 is the no-rank file; Dispose deletes all five.
    ''' </summary>
    Private ReadOnly files As String() = {dir & "/[kw]RK.txt", dir & "/[rank1].txt", dir & "/[rank2].txt", Path.GetDirectoryName(GetType(Ellenor.ChromeWebBrowser).Assembly.Location) & "/Ellenor.strings", dir & "/[norank].txt"}
    Private f As normeTix.frmMain

    Public Sub New()
        TestStrings.EnsureWritten()
        AppSettings.BindingOptions.ConfigFilePath = iniPath
        File.WriteAllText(files(4), "")
        ' The browser's script command needs its own invented id in Ellenor's table.
        File.WriteAllLines(files(3), {"2292" & vbTab & "[get]", "2326" & vbTab & "[set]", "2360" & vbTab & "[eval]", "2392" & vbTab & "[bind]"})
        ' Sets the library's private static table field to Nothing, dropping any table held from
        ' before the file above was written.
        ResetEllenorStrings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The count timer is switched off before the form is disposed; f stays Nothing in tests
        ' that never build the form.
        If f IsNot Nothing Then f.tmrCount.Enabled = False : f.Dispose()
        AppSettings.BindingOptions.ConfigFilePath = oldIni
        ' IsLoggedIn is shared static state that some tests set to True; it is reset so later
        ' tests start logged out.
        AppSettings.BindingOptions.IsLoggedIn = False
        File.Delete(iniPath)
        For Each p As String In files : File.Delete(p) : Next
        ResetEllenorStrings()
    End Sub

    Private Shared Sub ResetEllenorStrings()
        ' Found by type and field name through reflection; if either is not found, GetType or
        ' GetField returns Nothing and the chained call throws NullReferenceException.
        GetType(Ellenor.ChromeWebBrowser).Assembly.GetType("ProcessMessages.StringTable").GetField("table", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>Shows the form with the keywords and a page holding the marker; res is what the result script gives.</summary>
    Private Function Open(ByVal keywords As String, ByVal page As String, ByVal res As String) As normeTix.frmMain
        ' Stored in the field so Dispose cleans the form up even when an assertion fails.
        f = New normeTix.frmMain()
        f.Show()
        ' DoEvents lets Load and the queued window messages run before the controls are filled.
        Application.DoEvents()
        f.cmbKwType.Items.Add("RK")
        f.cmbKwType.SelectedIndex = 0
        f.txtKw.Text = keywords
        Dim browser As Ellenor.ChromeWebBrowser = f.pageBaiduBack.Controls.OfType(Of Ellenor.ChromeWebBrowser)().First()
        browser.Handle.ToString() ' the back-end tab is not shown, so its browser is created here
        browser.LoadHtml("<p>" & page & "</p>", "about:blank")
        ' Defines a page-global res for the result script to read; res must not contain a double
        ' quote, which would end the JavaScript string literal.
        browser.ExecuteScript("var res = """ & res & """;")
        AppSettings.BindingOptions.StopRequested = False
        Return f
    End Function

    Private Shared Function Row(ByVal item As ListViewItem) As String()
        ' Includes the first column, so the result reads {keyword, column 1, column 2, ...}.
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    <Fact>
    Public Sub EngineTwoRunPutsANoResultKeywordInTheNoRankBoxAndAnAdIntoTheRankRow()
        ' Two keywords on one page: "none" must end in txtNoRank, while kw gets the rank row
        ' {"kw", "ad:kw", "[all]"} and a chuangyiList row, and txtFrom shows the 1 passed in.
        Open("none" & vbCrLf & "kw", "[p2]", "[A]<x>ad:kw</x>[/A]")
        ' The ad columns and both result files are filled through CallByName with member names
        ' that only the real string table holds, so the run ends at the first ad column here.
        Assert.IsType(Of MissingMemberException)(Record.Exception(Sub() f.CheckEngineTwoRanks(1)))
        Assert.Equal("none", f.txtNoRank.Text)
        Assert.Equal({"kw", "ad:kw", "[all]"}, Row(f.rankList.Items(0)))
        Assert.Equal("kw", f.chuangyiList.Items(0).Text)
        Assert.Equal("1", f.txtFrom.Text)
    End Sub

    <Fact>
    Public Sub EngineOneOtherDeviceRunParsesItsOwnLayoutFromItsOwnPage()
        Open("kw", "[p1]", "[B]<t>x href=http%3A%2F%2Fad1.example%2F'>T1</t><x2>shop</x2>[/A]")
        Assert.IsType(Of MissingMemberException)(Record.Exception(Sub() f.CheckEngineOneRanksAlt(1)))
        Assert.Equal({"kw", "shop", "http://ad1.example/"}, Row(f.rankList.Items(0)))
        Assert.Equal("", f.txtNoRank.Text)
    End Sub

    <Fact>
    Public Sub APageWithoutTheEnginesMarkerEndsTheRunWithItsMessage()
        Open("kw", "[p2]", "")
        f.cmbSearch.Enabled = False
        Assert.Equal({"[no page]"}, ModalBoxes.Answer(Sub() f.CheckEngineFourRanks(1)))
        Assert.True(f.cmbSearch.Enabled)
        Assert.True(AppSettings.BindingOptions.StopRequested)
        Assert.Empty(f.rankList.Items)
    End Sub

    <Fact>
    Public Sub StartClickedDuringARunStopsItAndUnlocksTheControls()
        Open("wait" & vbCrLf & "kw", "[p2]", "[A]<x>ad</x>[/A]")
        ' The running caption is set so the timed click below is taken as a click during a run.
        f.btnStart.Text = "[running]"
        f.cmbSearch.Enabled = False
        ' A WinForms timer fires only while messages are pumped, so the click can land only if the
        ' run processes messages; Stop inside the handler limits it to one click.
        Dim stopper As New Timer() With {.Interval = 300}
        AddHandler stopper.Tick, Sub()
                                     stopper.Stop()
                                     f.btnStart.PerformClick()
                                 End Sub
        stopper.Start()
        f.CheckEngineTwoRanks(1)
        stopper.Dispose()
        ' After the stop, the status and button captions are reset, txtFrom is empty and no rows
        ' were added.
        Assert.Equal({"[stopped]", "[start]"}, {f.lblStatus.Text, f.btnStart.Text})
        Assert.True(f.cmbSearch.Enabled)
        Assert.Empty(f.rankList.Items)
        Assert.Equal("", f.txtFrom.Text)
    End Sub

    <Fact>
    Public Sub StartIsRefusedWhenTheLicenceRecheckFails()
        Open("kw", "[p2]", "")
        ' Logged in, a start click goes through the licence recheck; with no reply it shows
        ' "[noreply]" and then "[login]", opens the login form and leaves the keyword box
        ' editable.
        AppSettings.BindingOptions.IsLoggedIn = True
        Assert.Equal({"[noreply]", "[login]"}, ModalBoxes.Answer(AddressOf f.btnStart.PerformClick))
        Assert.True(f.GetForms().frmLogin.Visible)
        ' The login form is not the field f, so Dispose would not close it.
        f.GetForms().frmLogin.Dispose()
        Assert.False(f.txtKw.ReadOnly)
        Assert.Empty(f.rankList.Items)
    End Sub

    ''' <summary>
    ''' Each case names the engine layout, a record with {0} replaced by the linked file's URL, and
    ''' the six expected fields separated by "|"; missing fields come back as "[all]", as the second
    ''' E3 case and the E4 case show.
    ''' </summary>
    <Theory>
    <InlineData("[E1]", "u=http%3A%2F%2Fwww.ad.example%2Fp'><t class=a>Title</t><d>Desc</d><x1>Extra</x2><g>http://t.example/</g>", "http://www.ad.example/p|ad.example|Title|Desc|Extra|http://t.example/")>
    <InlineData("[E3]", "<h href='{0}'>Title</h><h>Desc</h><m>Extra</h>", "x<span class=""prov-name"">ad3.example</span>|ad3.example|Title|Desc|Extra|{0}")>
    <InlineData("[E3]", "<h href='{0}'>Title</h><m>Extra</h>", "x<span class=""prov-name"">ad3.example</span>|ad3.example|Title|[all]|Extra|{0}")>
    <InlineData("[E4]", "url='ad4.example>$tail'><k>T4</x2>", "ad4.example>$tail|ad4.example|T4|[all]|[all]|[all]")>
    Public Sub RecordsSplitIntoSixFieldsByTheEnginesLayout(ByVal key As String, ByVal content As String, ByVal expected As String)
        ' Engine 3 reads the shown address from the page its link leads to.
        Dim linked As String = Path.GetTempFileName()
        File.WriteAllText(linked, "x<span class=""prov-name"">ad3.example</span>")
        ' AbsoluteUri yields a file URL, which replaces {0} in both the content and the expected
        ' fields.
        Dim url As String = New Uri(linked).AbsoluteUri
        f = New normeTix.frmMain()
        ' ParseRecordFields is private and reached by name on a form that was never shown; if the
        ' method is renamed, GetMethod returns Nothing and this line throws.
        Dim fields As String() = CType(GetType(normeTix.frmMain).GetMethod("ParseRecordFields", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {String.Format(content, url), key}), String())
        ' Deleted before the comparison, so a failed assertion does not leave the file behind.
        File.Delete(linked)
        Assert.Equal(String.Format(expected, url).Split("|"c), fields)
    End Sub

    <Fact>
    Public Sub ABackEndBrowserThatCannotStartShowsItsMessageAndLeavesTheWindowUsable()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Remembers whether the folder already existed, so the Finally block removes it only if
        ' this test created it.
        Dim madeDir As Boolean = Not Directory.Exists(dir & "/chromedriver")
        Directory.CreateDirectory(dir & "/chromedriver")
        f = New normeTix.frmMain()
        Try
            ' No chromedriver on the PATH: the driver service cannot be found.
            Environment.SetEnvironmentVariable("PATH", "/nonexistent")
            ' Selecting index 1 is what starts the back-end browser here; no button is clicked.
            f.cmbSearch.SelectedIndex = 1
            ' Messages are pumped for up to 5 seconds until frmChrome shows, while ModalBoxes
            ' closes the "[update]" box raised along the way.
            Dim texts As List(Of String) = ModalBoxes.Answer(Sub()
                                                                 Dim watch As Stopwatch = Stopwatch.StartNew()
                                                                 Do Until f.GetForms().frmChrome.Visible OrElse watch.ElapsedMilliseconds > 5000
                                                                     Application.DoEvents()
                                                                 Loop
                                                             End Sub)
            Assert.Equal({"[update]"}, texts)
            Assert.True(f.GetForms().frmChrome.Visible)
            Assert.True(f.btnStart.Enabled And f.cmbSearch.Enabled)
            Assert.Same(f.tabMain, f.pageBaiduBack.Parent)
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            ' frmChrome is reached through GetForms and is not disposed with the main form by this
            ' class, so it is closed here.
            f.GetForms().frmChrome.Dispose()
            If madeDir Then Directory.Delete(dir & "/chromedriver")
        End Try
    End Sub

    <Fact>
    Public Sub ABackEndBrowserOpensItsPageFillsTheSavedAccountAndTheCheckBackFindsIt()
        File.WriteAllText(TestStrings.BackEndPage, "<html><body>[p2][ready]<input id='acct'><input id='pass'></body></html>")
        RegistryAccess.RegistryValueReader.WriteRegistryValue("Software\normeTixTests\[promo]", "[user]", normeTix.TextCipher.Encrypt(normeTix.TextCipher.Encrypt("u1")))
        RegistryAccess.RegistryValueReader.WriteRegistryValue("Software\normeTixTests\[promo]", "[pw]", normeTix.TextCipher.Encrypt(normeTix.TextCipher.Encrypt("p1")))
        f = New normeTix.frmMain()
        Dim driver As OpenQA.Selenium.IWebDriver = Nothing
        Try
            f.cmbSearch.SelectedIndex = 1
            Assert.Empty(ModalBoxes.Answer(Sub()
                                               Dim watch As Stopwatch = Stopwatch.StartNew()
                                               ' Waits up to 30 seconds for tmrStatus to start; the
                                               ' empty result shows that no box appeared on the
                                               ' way.
                                               Do Until f.tmrStatus.Enabled OrElse watch.ElapsedMilliseconds > 30000
                                                   Application.DoEvents()
                                               Loop
                                           End Sub))
            ' The driver is kept in a private field, so it is read by reflection to inspect the
            ' page and quit it later.
            driver = CType(GetType(normeTix.frmMain).GetField("_secondaryDriver", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), OpenQA.Selenium.IWebDriver)
            Assert.True(f.tmrStatus.Enabled)
            Assert.Equal({"u1", "p1"}, {driver.FindElement(OpenQA.Selenium.By.Id("acct")).GetAttribute("value"), driver.FindElement(OpenQA.Selenium.By.Id("pass")).GetAttribute("value")})
            ' The check-back finds the engine's page marker in the driver's window.
            Assert.Equal({"[found]"}, ModalBoxes.Answer(Sub()
                                                            ' Pumps messages until tmrStatus stops; the
                                                            ' check-back reports "[found]", and pageBaiduBack is
                                                            ' left with no parent.
                                                            Do While f.tmrStatus.Enabled
                                                                Application.DoEvents()
                                                            Loop
                                                        End Sub))
            Assert.Null(f.pageBaiduBack.Parent)
        Finally
            If driver IsNot Nothing Then driver.Quit()
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\normeTixTests\[promo]", False)
            File.Delete(TestStrings.BackEndPage)
        End Try
    End Sub

    <Fact>
    Public Sub RegionFiltersSwitchTheDeviceViewAndClickTheProvinceButNeedThreeDeviceOptions()
        ' Every click appends its id to #log, so the test can read the exact click order; data-r
        ' on the anchor matches the province added to cmbPro.
        File.WriteAllText(TestStrings.BackEndPage, "<html><body><p id='log'></p><b class='dev' onclick='c(""dev"")'>d</b><i class='opt' onclick='c(""o0"")'>0</i><i class='opt' onclick='c(""o1"")'>1</i><i class='opt' onclick='c(""o2"")'>2</i><b class='reg' onclick='c(""reg"")'>r</b><a data-r='[Q]' onclick='c(""Q"")'>q</a><script>function c(x) { document.getElementById('log').textContent += x + ';'; }</script></body></html>")
        Dim options As New OpenQA.Selenium.Chrome.ChromeOptions()
        options.AddArguments("--headless", "--no-sandbox")
        Dim driver As New OpenQA.Selenium.Chrome.ChromeDriver(options)
        Try
            driver.Navigate().GoToUrl(New Uri(TestStrings.BackEndPage).AbsoluteUri)
            f = New normeTix.frmMain()
            ' Puts the test's driver into the private primary driver field, so SetRegionFilters
            ' works on this page.
            GetType(normeTix.frmMain).GetField("_primaryDriver", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, driver)
            f.cmbDevice.SelectedIndex = 0
            f.cmbPro.Items.Add("[Q]")
            f.cmbPro.SelectedIndex = 0
            ' It retries until the filters are set, so it runs beside the test, which waits a bounded time.
            Dim scrape As Func(Of Boolean) = Function()
                                                 ' Runs the private method off the UI thread and
                                                 ' waits at most 30 seconds; its Object result is
                                                 ' cast to Boolean.
                                                 Dim run As Threading.Tasks.Task(Of Object) = Threading.Tasks.Task.Run(Function() GetType(normeTix.frmMain).GetMethod("SetRegionFilters", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing))
                                                 Assert.True(run.Wait(30000))
                                                 Return CBool(run.Result)
                                             End Function
            Assert.True(scrape())
            ' The page lacks the device view's marker: the view is switched to the device's option first.
            Assert.Equal("dev;o1;reg;Q;", driver.FindElement(OpenQA.Selenium.By.Id("log")).Text)
            ' With fewer than three device options the filters are not set.
            driver.ExecuteScript("document.getElementsByClassName('opt')[2].remove(); document.getElementById('log').textContent = '';")
            Assert.False(scrape())
            Assert.Equal("dev;", driver.FindElement(OpenQA.Selenium.By.Id("log")).Text)
            ' A closed browser session gives up after its retries instead of hanging.
            driver.Quit()
            Assert.False(scrape())
        Finally
            driver.Quit()
            File.Delete(TestStrings.BackEndPage)
        End Try
    End Sub
End Class
