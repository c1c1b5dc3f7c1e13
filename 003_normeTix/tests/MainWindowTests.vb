Imports System.Reflection
Imports Microsoft.Win32

''' <summary>The main window's everyday jobs, driven through its controls.</summary>
Public Class MainWindowTests
    Implements IDisposable
    Private ReadOnly iniPath As String = TestStrings.QuietIni()
    Private ReadOnly oldIni As String = AppSettings.BindingOptions.ConfigFilePath
    ''' <summary>
    ''' Top-level HKCU key names at construction. Dispose deletes any key that appeared after this
    ''' point.
    ''' </summary>
    Private ReadOnly regKeys As String() = Registry.CurrentUser.GetSubKeyNames()
    Private ReadOnly dir As String = Application.StartupPath
    ''' <summary>
    ''' Index 0 is the no-rank file. 1 and 2 are the keyword files of groups G1 and G2. 3 and 4 are
    ''' result files. 5 is the cleanup script, and 6 is the marker that script creates.
    ''' </summary>
    Private ReadOnly files As String() = {dir & "/[norank].txt", dir & "/[kw]G1.txt", dir & "/[kw]G2.txt", dir & "/[rank1].txt", dir & "/[rank2].txt", dir & "/[cleanup].sh", dir & "/[cleaned]"}
    ''' <summary>
    ''' The window built by the latest Open. Both Open and Dispose dispose it.
    ''' </summary>
    Private f As normeTix.frmMain

    Public Sub New()
        TestStrings.EnsureWritten()
        AppSettings.BindingOptions.ConfigFilePath = iniPath
        File.WriteAllText(files(0), "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped before disposal so no tick runs against a disposed form.
        If f IsNot Nothing Then f.tmrCount.Enabled = False : f.Dispose()
        AppSettings.BindingOptions.ConfigFilePath = oldIni
        File.Delete(iniPath)
        AppSettings.BindingOptions.HasClosed = False
        For Each p As String In files : File.Delete(p) : Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\normeTixTests\[task]", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\normeTixTests\[report]", False)
        ' Except leaves only the key names that were not present at construction.
        For Each k As String In Registry.CurrentUser.GetSubKeyNames().Except(regKeys) : Registry.CurrentUser.DeleteSubKeyTree(k) : Next
    End Sub

    Private Function Open() As normeTix.frmMain
        ' Each Open builds a fresh window. A second Open in a test therefore proves what the first
        ' window saved is read back.
        If f IsNot Nothing Then f.Dispose()
        f = New normeTix.frmMain()
        f.Show()
        ' Lets load and shown handlers finish before the test reads any control.
        Application.DoEvents()
        Return f
    End Function

    Private Function Ini(ByVal key As String) As String
        ' Reads section "[S]" of the test ini with "" as the default, so a missing key yields "".
        Return IniFileInterop.IniFileNative.ReadIniValue("[S]", key, "", iniPath)
    End Function

    ' Fills each InputBox in turn with the next name (a box with no text box is closed).
    Private Shared Function Names(ParamArray ByVal list As String()) As Action(Of Form)
        ' The queue is shared by every call of the returned action, so successive input boxes get
        ' successive names. A box arriving after the queue is empty would make Dequeue throw.
        Dim q As New Queue(Of String)(list)
        Return Sub(box)
                   Dim t As TextBox = box.Controls.OfType(Of TextBox)().FirstOrDefault()
                   ' A box with no text box, such as a message box, is closed without an answer.
                   If t Is Nothing Then box.Close() : Return
                   t.Text = q.Dequeue() : box.DialogResult = DialogResult.OK
               End Sub
    End Function

    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        ' Finds the non-public instance method with this name whose single parameter is exactly
        ' e's runtime type, then invokes it. This raises the event as the control itself would,
        ' without real keyboard or mouse input.
        c.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub EngineDeviceProvinceAndCityAreSavedAndRestored()
        Open()
        ' Choosing engine index 2 switches tmrCount on. The timer is stopped at once so ticks
        ' cannot change state during the checks.
        f.cmbSearch.SelectedIndex = 2
        Assert.True(f.tmrCount.Enabled)
        f.tmrCount.Enabled = False
        ' With engine index 2 the column widths are 100, 0 and 150, hiding ColumnHeader8.
        Assert.Equal({100, 0, 150}, {f.ColumnHeader2.Width, f.ColumnHeader8.Width, f.ColumnHeader9.Width})
        f.cmbDevice.SelectedIndex = 0
        f.cmbPro.SelectedIndex = f.cmbPro.Items.IndexOf("[Q]")
        ' Province "[Q]" has no cities.
        Assert.Empty(f.cmbCity.Items)
        f.cmbPro.SelectedIndex = f.cmbPro.Items.IndexOf("[P1]")
        f.cmbCity.SelectedIndex = 1
        ' Every choice reaches the ini at once, with no save button. "d2" is the city at index 1.
        Assert.Equal({"[E3]", "[PC]", "[P1]", "d2"}, {Ini("kEngine"), Ini("kDevice"), Ini("kPro"), Ini("kCity")})
        Open()
        f.tmrCount.Enabled = False
        Assert.Equal({"[E3]", "[PC]", "[P1]", "d2"}, {f.cmbSearch.Text, f.cmbDevice.Text, f.cmbPro.Text, f.cmbCity.Text})
        ' A later repaint, as during a run that locked the region boxes, reads nothing over them.
        f.cmbPro.Enabled = False
        ' Invalidate followed by DoEvents makes the repaint run before the asserts.
        f.Invalidate()
        Application.DoEvents()
        Assert.False(f.cmbPro.Enabled)
        Assert.Equal("d2", f.cmbCity.Text)
    End Sub

    <Fact>
    Public Sub EachEngineFillsItsOwnProvinceList()
        Open()
        Dim counts As New List(Of Integer)
        For i As Integer = 0 To 3
            f.cmbSearch.SelectedIndex = i
            f.tmrCount.Enabled = False
            counts.Add(f.cmbPro.Items.Count)
        Next
        ' Engine indexes 0 to 3 give province lists of 37, 32, 34 and 35 items.
        Assert.Equal({37, 32, 34, 35}, counts)
    End Sub

    <Fact>
    Public Sub EngineE4RefusesTheOtherDevice()
        Open()
        ' The fresh window is on engine E4, where device index 0 is refused with a single message.
        ' Both the box and the ini keep "[M]".
        Assert.Equal({"[device]"}, ModalBoxes.Answer(Sub() f.cmbDevice.SelectedIndex = 0))
        Assert.Equal({"[M]", "[M]"}, {f.cmbDevice.Text, Ini("kDevice")})
    End Sub

    <Fact>
    Public Sub KeywordGroupsAreAddedSwitchedEditedAndDeleted()
        Open()
        ' Add asks for the group name in an input box, which Names fills with G1 and then G2 on
        ' the next call.
        ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G1"))
        ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G2"))
        ' The newly added group becomes the current one in both the group box title and the
        ' keyword box.
        Assert.Equal({"[G]G2", "[new:G2]"}, {f.GroupBox1.Text, f.txtKw.Text})
        f.txtKw.Text = "a" & vbCrLf & "b"
        ' Editing the keywords writes G2's file at once and counts its lines: two lines give
        ' "[N]2".
        Assert.Equal({"[N]2", "a" & vbCrLf & "b"}, {f.lblKwCount.Text, File.ReadAllText(files(2))})
        f.cmbKwType.SelectedIndex = 0
        Assert.Equal({"[G]G1", "[new:G1]"}, {f.GroupBox1.Text, f.txtKw.Text})
        ' Switching to G1 first makes it the group that the confirmed delete removes.
        ModalBoxes.Answer(Sub() f.btnDel.PerformClick(), AddressOf ModalBoxes.Yes)
        Assert.False(File.Exists(files(1)))
        Open()
        ' After reopening, only G2 is listed, and its keywords are read back from its file.
        Assert.Equal({"G2"}, f.cmbKwType.Items.Cast(Of String)())
        Assert.Equal({"G2", "a" & vbCrLf & "b"}, {f.cmbKwType.Text, f.txtKw.Text})
    End Sub

    <Fact>
    Public Sub ADuplicateGroupNameIsRefused()
        Open()
        ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G1"))
        ' During the second Add with G1, the second box shown carries the duplicate message, and
        ' the list still holds one group.
        Assert.Equal("[dup]", ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G1", "")).Item(1))
        Assert.Equal(1, f.cmbKwType.Items.Count)
    End Sub

    <Fact>
    Public Sub TheLastGroupCannotBeDeleted()
        Open()
        ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G1"))
        ' With only one group, the delete is refused after Yes and the group's file stays.
        Assert.Equal({"[last]"}, ModalBoxes.Answer(Sub() f.btnDel.PerformClick(), AddressOf ModalBoxes.Yes))
        Assert.True(File.Exists(files(1)))
    End Sub

    <Fact>
    Public Sub KeywordsAreClearedAfterConfirmingAndCtrlASelectsAll()
        Open()
        ModalBoxes.Answer(Sub() f.btnAdd.PerformClick(), Names("G1"))
        Raise(f.txtKw, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        Assert.Equal(f.txtKw.Text.Length, f.txtKw.SelectionLength)
        ModalBoxes.Answer(Sub() f.btnClearKw.PerformClick(), AddressOf ModalBoxes.Yes)
        ' Clearing empties the text box and the group's file, and resets the count to "[N]0".
        Assert.Equal({"", "", "[N]0"}, {f.txtKw.Text, File.ReadAllText(files(1)), f.lblKwCount.Text})
    End Sub

    <Fact>
    Public Sub StartFromBoxIsSavedAndRestored()
        Open()
        ' The surrounding spaces do not reach the ini: "7" is stored and later restored.
        f.txtFrom.Text = " 7 "
        Assert.Equal("7", Ini("kFrom"))
        Open()
        Assert.Equal("7", f.txtFrom.Text)
    End Sub

    <Fact>
    Public Sub StartFromBoxTakesDigitsAndBackspaceOnly()
        Open()
        Dim handled = Function(c As Char)
                          Dim e As New KeyPressEventArgs(c)
                          Raise(f.txtFrom, "OnKeyPress", e)
                          Return e.Handled
                      End Function
        ' Digit and backspace leave Handled False, while a letter sets it True.
        Assert.Equal({False, False, True}, {handled("5"c), handled(ChrW(8)), handled("x"c)})
    End Sub

    <Fact>
    Public Sub NoRankBoxIsSavedOnEveryChangeAndCtrlASelectsAll()
        Open()
        f.txtNoRank.Text = "w1"
        Assert.Equal("w1", File.ReadAllText(files(0)))
        Raise(f.txtNoRank, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        ' "w1" has two characters, so Ctrl+A selects the whole text.
        Assert.Equal(2, f.txtNoRank.SelectionLength)
    End Sub

    <Fact>
    Public Sub SplitJoinsThePiecesOfTheKeywords()
        Open()
        f.txtWaitSplitKw.Text = "a,b,c"
        f.txtSplit.Text = ","
        f.tabResult.SelectedTab = f.pageNoRank
        f.btnSplit.PerformClick()
        ' Splitting "a,b,c" on "," and joining the pieces gives "abc".
        Assert.Equal("abc", f.txtResultKw.Text)
    End Sub

    <Fact>
    Public Sub ClearResultEmptiesTheListsAndTheResultFiles()
        Open()
        f.rankList.Items.Add("r") : f.chuangyiList.Items.Add("c") : f.rankCountList.Items.Add("n")
        File.WriteAllText(files(3), "old") : File.WriteAllText(files(4), "old")
        ModalBoxes.Answer(Sub() f.btnClearResult.PerformClick(), AddressOf ModalBoxes.Yes)
        Assert.Equal(0, f.rankList.Items.Count + f.chuangyiList.Items.Count + f.rankCountList.Items.Count)
        ' The files are trimmed, so a leftover line break still counts as empty.
        Assert.Equal({"", ""}, {File.ReadAllText(files(3)).Trim(), File.ReadAllText(files(4)).Trim()})
    End Sub

    <Fact>
    Public Sub OutputFolderIsChosenAndStoredInTheRegistry()
        Open()
        ModalBoxes.Answer(Sub() f.btnSetDir.PerformClick(),
                          Sub(box)
                              ' Reads a private field named "owner" from the box by reflection. A
                              ' box without one is closed instead.
                              Dim d As Object = box.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box)
                              If d Is Nothing Then box.Close() : Return
                              d.SelectedPath = dir
                              ' Sets the folder and clicks the dialog's private OK button, so the
                              ' choice is accepted as a user would.
                              CType(GetType(FolderBrowserDialog).GetField("okButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button).PerformClick()
                          End Sub)
        Assert.Equal(dir, Registry.CurrentUser.OpenSubKey("Software\normeTixTests\[report]").GetValue("[out]"))
    End Sub

    <Fact>
    Public Sub ResultListsSortOnAColumnClickAndReverseOnTheSecond()
        Open()
        For Each n As String In {"2", "10", "1"} : f.rankList.Items.Add("k").SubItems.Add(n) : Next
        Dim column = Function() f.rankList.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
        Raise(f.rankList, "OnColumnClick", New ColumnClickEventArgs(1))
        ' The sort is numeric, giving 1, 2, 10. A text order would give 1, 10, 2.
        Assert.Equal({"1", "2", "10"}, column())
        Raise(f.rankList, "OnColumnClick", New ColumnClickEventArgs(1))
        ' A second click on the same column reverses the order.
        Assert.Equal({"10", "2", "1"}, column())
    End Sub

    <Fact>
    Public Sub MenuItemsAndButtonsOpenTheirWindows()
        Open()
        ' Each action is paired with a function that fetches the form it should open. The function
        ' is called after the click, so it sees the form the click made.
        Dim clicks As New Dictionary(Of Action, Func(Of Form)) From {
            {AddressOf f.mnuInterval.PerformClick, Function() f.GetForms().frmSet},
            {AddressOf f.mnuPromo.PerformClick, Function() f.GetForms().frmSetUserPw},
            {AddressOf f.btnSetUser.PerformClick, Function() f.GetForms().frmSetUserPw},
            {AddressOf f.mnuBrowser.PerformClick, Function() f.GetForms().frmChrome},
            {AddressOf f.btnChromeBug.PerformClick, Function() f.GetForms().frmChrome},
            {AddressOf f.btnSetTask.PerformClick, Function() f.GetForms().frmSetTask},
            {AddressOf f.mnuLogin.PerformClick, Function() f.GetForms().frmLogin}}
        ' frmChrome lists this folder's contents. Directory.Delete below succeeds only while the
        ' folder stays empty.
        Directory.CreateDirectory(dir & "/chromedriver")
        Try
            For Each c In clicks
                c.Key.Invoke()
                Assert.True(c.Value.Invoke().Visible)
                ' Each window is disposed before the next click.
                c.Value.Invoke().Dispose()
            Next
        Finally
            Directory.Delete(dir & "/chromedriver")
        End Try
    End Sub

    <Fact>
    Public Sub ClosingStopsTheCheckBackTimerAndStartsTheCleanupProgram()
        ' The script only creates the marker file, so the marker's existence proves the program
        ' was started on close.
        File.WriteAllText(files(5), "#!/bin/sh" & vbLf & "touch '" & files(6) & "'" & vbLf)
        Process.Start("chmod", "+x """ & files(5) & """").WaitForExit()
        Open()
        f.tmrStatus.Enabled = True
        f.Close()
        Assert.False(f.tmrStatus.Enabled)
        Dim t As Date = Now.AddSeconds(10)
        ' The program runs on its own process, so the test polls every 100 ms for up to 10
        ' seconds.
        While Not File.Exists(files(6)) AndAlso Now < t : Threading.Thread.Sleep(100) : End While
        Assert.True(File.Exists(files(6)))
    End Sub
End Class
