Imports Microsoft.Win32

''' <summary>Statistics, text export and Excel export from the main window (invented strings from TestStrings).</summary>
Public Class ReportTests
    ''' <summary>
    ''' Holds the "[out]" output folder value the exports read; Cleanup removes it.
    ''' </summary>
    Private Const RegKey As String = "Software\normeTixTests\[report]"
    Private ReadOnly startup As String = Application.StartupPath
    ''' <summary>
    ''' A GUID-named temp folder per instance; only the export tests create it.
    ''' </summary>
    Private ReadOnly outDir As String = Path.Combine(Path.GetTempPath(), "normeTixReport" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oldIni As String = AppSettings.BindingOptions.ConfigFilePath
    Private ReadOnly form As normeTix.frmMain

    Public Sub New()
        TestStrings.EnsureWritten()
        AppSettings.BindingOptions.IsLoggedIn = True
        AppSettings.BindingOptions.ConfigFilePath = TestStrings.QuietIni()
        ' The form reads this file when it loads; "词三" is later expected in the copied no-rank
        ' file and in sheet 4.
        File.WriteAllText(startup & "\[norank].txt", "词三")
        form = New normeTix.frmMain()
        form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Called from each test's Finally block because the class does not implement IDisposable; the
    ''' form is disposed before its config file is deleted and the old path is restored.
    ''' </summary>
    Private Sub Cleanup()
        form.Dispose()
        File.Delete(AppSettings.BindingOptions.ConfigFilePath)
        AppSettings.BindingOptions.ConfigFilePath = oldIni
        For Each name As String In {"[norank]", "[rank1]", "[rank2]"}
            File.Delete(startup & "\" & name & ".txt")
        Next
        ' Deleted recursively because the text export writes a subfolder inside it.
        If Directory.Exists(outDir) Then Directory.Delete(outDir, True)
        Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
    End Sub

    <Fact>
    Public Sub StatisticsClearsTheSummaryWithoutAdRowsAndGroupsAnAdRowBySite()
        Try
            form.rankCountList.Items.Add("old")
            ' With no ad rows, the click empties the stale summary and shows "[none]".
            form.btnCount.PerformClick()
            Assert.Empty(form.rankCountList.Items)
            Assert.Equal("[none]", form.lblStatus.Text)
            ' One ad row makes one summary row for its site: counts, shares and the keyword.
            form.chuangyiList.Items.Add(New ListViewItem({"kw", "site", "a.com", "", "", "", "", "", ""}))
            form.btnCount.PerformClick()
            Dim row As ListViewItem = Assert.Single(form.rankCountList.Items.Cast(Of ListViewItem))
            Assert.Equal("site|a.com|1|100|1|100|kw||", String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
            ' With no matched row the matched share is zero, not a division by zero.
            form.chuangyiList.Items(0).SubItems(4).Text = "x"
            form.btnCount.PerformClick()
            row = Assert.Single(form.rankCountList.Items.Cast(Of ListViewItem))
            Assert.Equal("site|a.com|0|0|1|100||kw|", String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
        Finally
            Cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub TextExportWritesTheResultCopiesTheStatisticsAndTheNoRankFile()
        Try
            File.WriteAllText(startup & "\[rank1].txt", "一行")
            File.WriteAllText(startup & "\[rank2].txt", "二行")
            Directory.CreateDirectory(outDir)
            Registry.CurrentUser.CreateSubKey(RegKey).SetValue("[out]", outDir)
            ' One row, so the export does not refuse an empty list.
            form.rankList.Items.Add("kw")
            Dim texts As List(Of String) = ModalBoxes.Answer(Sub() form.btnExpTxt.PerformClick())
            Dim folder As String = Assert.Single(Directory.GetDirectories(outDir))
            ' Each copy starts with its header, followed by the source file's content: "[H1]" plus
            ' "一行".
            Assert.Equal("[H1]一行", File.ReadAllText(folder & "\[r1].txt").TrimEnd())
            Assert.Equal("[H2]二行", File.ReadAllText(folder & "\[r2].txt").TrimEnd())
            Assert.Equal("[H3][R]", File.ReadAllText(folder & "\[count].txt").TrimEnd())
            ' Compared without TrimEnd, so the no-rank text is copied with no trailing newline.
            Assert.Equal("词三", File.ReadAllText(folder & "\[nr].txt"))
            ' Opening the folder is a late call whose member name is a hidden string: it ends in the export's error message.
            Assert.Contains("[fail]", texts)
            Assert.True(form.btnExpTxt.Enabled)
        Finally
            Cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub BothExportsRefuseAnEmptyResultList()
        Try
            Directory.CreateDirectory(outDir)
            Registry.CurrentUser.CreateSubKey(RegKey).SetValue("[out]", outDir)
            Assert.Contains("[empty]", ModalBoxes.Answer(Sub() form.btnExpTxt.PerformClick()))
            Assert.Contains("[empty]", ModalBoxes.Answer(Sub() form.btnExp.PerformClick()))
            ' A refused export creates no subfolder.
            Assert.Empty(Directory.GetDirectories(outDir))
        Finally
            Cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportWritesTheFourSheetWorkbookToTheOutputFolder()
        Try
            Directory.CreateDirectory(outDir)
            Registry.CurrentUser.CreateSubKey(RegKey).SetValue("[out]", outDir)
            ' Rows of different lengths: kw1 comes out padded to 11 indexed cells, and kw2 starts
            ' with its two values and then empty cells.
            form.rankList.Items.Add(New ListViewItem({"kw1", "1", "2"}))
            form.rankList.Items.Add(New ListViewItem({"kw2", "3"}))
            form.chuangyiList.Items.Add(New ListViewItem({"alt", "x", "a.com", "", "", "", "", "", ""}))
            form.txtNoRank.Text = "词三"
            ' After the save the file is opened through the shell, which ends in the export's box here.
            Assert.Single(ModalBoxes.Answer(Sub() form.btnExp.PerformClick()))
            Dim file As String = Assert.Single(Directory.GetFiles(outDir))
            Assert.EndsWith("[T]_[E4]_[P0]-.xml", file)
            ' SpreadsheetML namespace; each cell is checked through its ss:Index attribute and its
            ' text.
            Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            Dim sheets = XDocument.Load(file).Root.Elements(ss + "Worksheet").ToList()
            ' Renders each row as "index=value" pairs joined by "|".
            Dim rows = Function(sheet As XElement) sheet.Descendants(ss + "Row").Select(Function(r) String.Join("|", r.Elements(ss + "Cell").Select(Function(c) c.Attribute(ss + "Index").Value & "=" & c.Value))).ToList()
            Assert.Equal({"[s1]", "[s2]", "[s3]", "[s4]"}, sheets.Select(Function(s) s.Attribute(ss + "Name").Value))
            ' The first header row has cells only at indexes 1, 2, 4, 6, 8 and 10; the second
            ' labels columns 2 to 11 alternately "[a]" and "[b]".
            Assert.Equal("1=[h1]|2=[h2]|4=[h4]|6=|8=|10=", rows(sheets(0))(0))
            Assert.Equal("2=[a]|3=[b]|4=[a]|5=[b]|6=[a]|7=[b]|8=[a]|9=[b]|10=[a]|11=[b]", rows(sheets(0))(1))
            Assert.Equal("1=kw1|2=1|3=2|4=|5=|6=|7=|8=|9=|10=|11=", rows(sheets(0))(2))
            Assert.StartsWith("1=kw2|2=3|3=|", rows(sheets(0))(3))
            Assert.StartsWith("1=alt|2=x", rows(sheets(1))(1))
            Assert.Equal({"1=[caption]", "1=词三"}, rows(sheets(3)))
            ' Without alternate rows, and so without statistics, sheets 2 and 3 keep only their headers.
            form.chuangyiList.Items.Clear()
            IO.File.Delete(file)
            Assert.Single(ModalBoxes.Answer(Sub() form.btnExp.PerformClick()))
            sheets = XDocument.Load(file).Root.Elements(ss + "Worksheet").ToList()
            ' One row each, meaning only the header row.
            Assert.Equal({1, 1}, {rows(sheets(1)).Count, rows(sheets(2)).Count})
        Finally
            Cleanup()
        End Try
    End Sub
End Class
