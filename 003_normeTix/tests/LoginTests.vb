Imports Microsoft.Win32
Imports AppSettings

''' <summary>frmLogin, frmSetUserPw, frmSet, frmChrome and the re-bind button, driven as a user would.</summary>
Public Class LoginTests
    Implements IDisposable

    ''' <summary>
    ''' Holds one value snapshot for each HKCU key named in the constructor, keyed by key name. A
    ''' key that did not exist is stored as Nothing, and Dispose then deletes it instead of
    ''' restoring values.
    ''' </summary>
    Private ReadOnly savedKeys As New Dictionary(Of String, Dictionary(Of String, Object))
    ''' <summary>
    ''' Read when the field is initialised, before the constructor points ConfigFilePath at iniPath,
    ''' so Dispose can put back the path that was in use before the test.
    ''' </summary>
    Private ReadOnly savedIni As String = BindingOptions.ConfigFilePath
    Private ReadOnly iniPath As String = TestStrings.QuietIni()

    Public Sub New()
        TestStrings.EnsureWritten()
        ' All four keys are snapshotted, but only "Key" is deleted below, so every test starts
        ' with no saved login account while the other three keep their contents.
        For Each name As String In {"Key", "Account", "Baidu", "Sogou"}
            Dim k As RegistryKey = Registry.CurrentUser.OpenSubKey(name)
            ' Values are copied into a dictionary while the key is open, so later changes by the
            ' forms do not alter the snapshot.
            savedKeys(name) = If(k Is Nothing, Nothing, k.GetValueNames().ToDictionary(Function(n) n, Function(n) k.GetValue(n)))
        Next
        ' The False argument makes this a no-op when the key is already absent.
        Registry.CurrentUser.DeleteSubKeyTree("Key", False)
        BindingOptions.ConfigFilePath = iniPath
        ' Cleared here because the tests assert IsLoggedIn is still False after a refused login.
        BindingOptions.IsLoggedIn = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each pair In savedKeys
            If pair.Value Is Nothing Then
                Registry.CurrentUser.DeleteSubKeyTree(pair.Key, False)
            Else
                ' CreateSubKey opens the key writable, or recreates it. All current values are
                ' deleted first so a value added by a test does not survive, then the snapshot is
                ' written back.
                Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(pair.Key)
                    For Each n As String In k.GetValueNames() : k.DeleteValue(n) : Next
                    For Each v In pair.Value : k.SetValue(v.Key, v.Value) : Next
                End Using
            End If
        Next
        BindingOptions.ConfigFilePath = savedIni
        ' RebindIsRefusedWhenTheAccountLimitIsReached sets both counts to 2. Resetting them here
        ' keeps that limit out of later tests.
        BindingOptions.BiddingAccount = 0 : BindingOptions.UnusedAccount = 0
        File.Delete(iniPath)
    End Sub

    <Fact>
    Public Sub LoginIsRefusedWithoutAServerAndASavedAccountIsReadBackAndTriedOnShown()
        Using form As New normeTix.frmLogin()
            form.Show()
            Assert.Equal(MachineInfo.MacAddressReader.GetMacAddress(), form.llblMac.Text)
            form.txtUser.Text = "user1"
            form.txtPw.Text = "pw1"
            ' The registry is read right after the text is set, with no click, so the account is
            ' saved when the text changes and stored through TextCipher.
            Assert.Equal("user1", normeTix.TextCipher.Decrypt(Registry.CurrentUser.OpenSubKey("Key").GetValue("[acct]")))
            ' Answer runs the action and returns the text of each message box shown during it.
            ' Here there is exactly one, and the login stays refused.
            Assert.Equal({"[noreply]"}, ModalBoxes.Answer(Sub() form.btnLogin.PerformClick()))
            Assert.False(BindingOptions.IsLoggedIn)
        End Using
        ' The second window reads the saved account back and tries it when shown. Show and
        ' DoEvents run inside Answer so the message raised by that attempt is captured.
        Using form As New normeTix.frmLogin()
            Assert.Equal({"[noreply]"}, ModalBoxes.Answer(Sub()
                                                              form.Show()
                                                              Application.DoEvents()
                                                          End Sub))
            Assert.Equal("user1", form.txtUser.Text)
            Assert.Equal("pw1", form.txtPw.Text)
            Assert.False(BindingOptions.IsLoggedIn)
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithAnEmptyAccountIsRefused()
        Using form As New normeTix.frmLogin()
            form.Show()
            ' A lone space is refused like an empty account, so the text is trimmed before the
            ' check.
            form.txtUser.Text = " "
            Assert.Equal({"请输入账号"}, ModalBoxes.Answer(Sub() form.btnLogin.PerformClick()))
            Assert.False(BindingOptions.IsLoggedIn)
        End Using
    End Sub

    <Fact>
    Public Sub PromotionAccountsSaveDoublyEncryptedAndLoadBack()
        Using form As New normeTix.frmSetUserPw()
            form.Show()
            ' The Sogou password is empty but its box is unchecked, and the save still succeeds.
            ' The later test shows a blank password on a checked account is refused.
            form.chkBaidu.Checked = True : form.txtUser_Baidu.Text = "百度户" : form.txtPw_Baidu.Text = "pw1"
            form.chkSogou.Checked = False : form.txtUser_Sogou.Text = "sg" : form.txtPw_Sogou.Text = ""
            Assert.Equal({"授权信息已保存"}, ModalBoxes.Answer(Sub() form.btnSave.PerformClick()))
        End Using
        Dim stored As String = Registry.CurrentUser.OpenSubKey("Account").GetValue("UserName_Baidu")
        ' Decrypt is applied twice, so the stored name was encrypted two times over.
        Assert.Equal("百度户", normeTix.TextCipher.Decrypt(normeTix.TextCipher.Decrypt(stored)))
        Using form As New normeTix.frmSetUserPw()
            form.Show()
            ' Reopening restores all four texts, including the empty password, and both check
            ' states.
            Assert.Equal({"百度户", "pw1", "sg", ""}, {form.txtUser_Baidu.Text, form.txtPw_Baidu.Text, form.txtUser_Sogou.Text, form.txtPw_Sogou.Text})
            Assert.True(form.chkBaidu.Checked)
            Assert.False(form.chkSogou.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub PromotionAccountWithAnEmptyPasswordIsRefusedAndNothingIsSaved()
        Using form As New normeTix.frmSetUserPw()
            form.Show()
            ' Taken before the click so the comparison afterwards proves the refused save wrote
            ' nothing.
            Dim before As Object = Registry.CurrentUser.OpenSubKey("Account").GetValue("UserName_Baidu")
            form.chkBaidu.Checked = True : form.txtUser_Baidu.Text = "u" : form.txtPw_Baidu.Text = " "
            Assert.Equal({"百度推广登陆密码为空"}, ModalBoxes.Answer(Sub() form.btnSave.PerformClick()))
            Assert.Equal(before, Registry.CurrentUser.OpenSubKey("Account").GetValue("UserName_Baidu"))
            ' A refused save leaves the window open.
            Assert.False(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub CollectCountsSaveToTheIniLoadBackAndDefaultPutsBackTheDesignValues()
        Using form As New normeTix.frmSet()
            form.Show()
            ' Before any save the box shows 1000, not the 2000 that Default puts back below, so
            ' the first value does not come from the defaults.
            Assert.Equal("1000", form.num_Baidu.Text)
            form.num_Baidu.Text = "1234" : form.num_Sogou.Text = "2500" : form.num_Sm.Text = "4321"
            Assert.Equal({"保存成功"}, ModalBoxes.Answer(Sub() form.btnSave.PerformClick()))
        End Using
        ' Reading the file directly confirms the save went to iniPath, the file the constructor
        ' installed.
        Assert.Equal("1234", IniFileInterop.IniFileNative.ReadIni("设置", "采集个数百度", "", iniPath))
        Using form As New normeTix.frmSet()
            form.Show()
            ' num_360 was never edited and comes back as 2000.
            Assert.Equal({"1234", "2500", "2000", "4321"}, {form.num_Baidu.Text, form.num_Sogou.Text, form.num_360.Text, form.num_Sm.Text})
            form.btnDefault.PerformClick()
            ' Default puts the design values back in the boxes without saving them.
            Assert.Equal({"2000", "3000", "3000", "2000"}, {form.num_Baidu.Text, form.num_Sogou.Text, form.num_360.Text, form.num_Sm.Text})
        End Using
    End Sub

    <Fact>
    Public Sub ChromeListsTheDriverVersionsRefusesAnEmptyChoiceAndCopiesTheChosenOne()
        ' The copy ends every process named "chrome": none may be running here.
        Assert.Empty(System.Diagnostics.Process.GetProcessesByName("chrome"))
        Dim folder As String = IO.Path.Combine(Application.StartupPath, "chromedriver")
        Dim driver As String = IO.Path.Combine(Application.StartupPath, "chromedriver.exe")
        Dim hadFolder As Boolean = Directory.Exists(folder)
        ' The existing driver is kept as bytes so the Finally block can restore it exactly.
        Dim oldDriver As Byte() = If(File.Exists(driver), File.ReadAllBytes(driver), Nothing)
        Dim files As String() = {"90.0.1.exe", "91.0.2.exe", "notes.txt"}.Select(Function(n) IO.Path.Combine(folder, n)).ToArray()
        Directory.CreateDirectory(folder)
        ' Each file contains its own name, so reading the driver afterwards shows which file was
        ' copied.
        For Each f As String In files : File.WriteAllText(f, IO.Path.GetFileName(f)) : Next
        Try
            Using form As New normeTix.frmChrome()
                form.Show()
                Dim versions As List(Of String) = form.cmbVersion.Items.Cast(Of String)().ToList()
                Assert.Contains("90.0.1", versions)
                Assert.Contains("91.0.2", versions)
                Assert.DoesNotContain(versions, Function(v) v.Contains("notes"))
                Assert.Equal({"请选择将要复制的版本号"}, ModalBoxes.Answer(Sub() form.btnOpt.PerformClick()))
                ' The refused click must not create a driver where none existed before.
                Assert.False(File.Exists(driver) AndAlso oldDriver Is Nothing)
                form.cmbVersion.SelectedItem = "91.0.2"
                Assert.Equal({"浏览器已成功更新"}, ModalBoxes.Answer(Sub() form.btnOpt.PerformClick()))
            End Using
            ' The copy replaced chromedriver.exe with the content of 91.0.2.exe.
            Assert.Equal("91.0.2.exe", File.ReadAllText(driver))
        Finally
            For Each f As String In files : File.Delete(f) : Next
            ' The folder is removed only if the test created it. Its test files were deleted on
            ' the line above.
            If Not hadFolder Then Directory.Delete(folder)
            If oldDriver Is Nothing Then File.Delete(driver) Else File.WriteAllBytes(driver, oldDriver)
        End Try
    End Sub

    <Fact>
    Public Sub RebindIsRefusedWhenTheAccountLimitIsReached()
        ' With both counts at 2 the limit is reached, and the refusal message carries the number
        ' 2.
        BindingOptions.BiddingAccount = 2 : BindingOptions.UnusedAccount = 2
        Dim noRankPath As String = Application.StartupPath & "\[norank].txt"
        ' The file exists before frmMain is constructed, as in the MainWindowTests constructor.
        File.WriteAllText(noRankPath, "")
        Using form As New normeTix.frmMain()
            form.Show()
            ' PerformClick has no effect on a button that cannot be selected, so the button is
            ' made visible first.
            form.btnChangeMac.Visible = True
            Assert.Equal({"[limit]2[/limit]"}, ModalBoxes.Answer(Sub() form.btnChangeMac.PerformClick()))
        End Using
        File.Delete(noRankPath)
    End Sub
End Class
