Imports Microsoft.Win32

''' <summary>Statistics, text export and Excel export from the main window (invented strings from TestStrings).</summary>
Public Class ReportTests
    Private Const RegKey As String = "Software\normeTixTests\[report]"
    Private ReadOnly startup As String = Application.StartupPath
    Private ReadOnly outDir As String = Path.Combine(Path.GetTempPath(), "normeTixReport" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oldIni As String = AppSettings.BindingOptions.ConfigFilePath
    Private ReadOnly form As normeTix.frmMain

    Public Sub New()
        TestStrings.EnsureWritten()
        AppSettings.BindingOptions.IsLoggedIn = True
        AppSettings.BindingOptions.ConfigFilePath = TestStrings.QuietIni()
        File.WriteAllText(startup & "\[norank].txt", "词三")
        form = New normeTix.frmMain()
        form.Show()
        Application.DoEvents()
    End Sub

    Private Sub Cleanup()
        form.Dispose()
        File.Delete(AppSettings.BindingOptions.ConfigFilePath)
        AppSettings.BindingOptions.ConfigFilePath = oldIni
        For Each name As String In {"[norank]", "[rank1]", "[rank2]"}
            File.Delete(startup & "\" & name & ".txt")
        Next
        If Directory.Exists(outDir) Then Directory.Delete(outDir, True)
        Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
    End Sub

    <Fact>
    Public Sub StatisticsWithoutAdRowsClearsTheSummaryAndSaysSo()
        Try
            form.rankCountList.Items.Add("old")
            form.btnCount.PerformClick()
            Assert.Empty(form.rankCountList.Items)
            Assert.Equal("[none]", form.lblStatus.Text)
            ' Grouping ad rows adds subitems through late-bound member names that are hidden strings.
            form.chuangyiList.Items.Add(New ListViewItem({"kw", "site", "a.com", "", "", "", "", "", ""}))
            Assert.Throws(Of MissingMemberException)(Sub() form.btnCount.PerformClick())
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
            form.rankList.Items.Add("kw")
            Dim texts As List(Of String) = ModalBoxes.Answer(Sub() form.btnExpTxt.PerformClick())
            Dim folder As String = Assert.Single(Directory.GetDirectories(outDir))
            Assert.Equal("[H1]一行", File.ReadAllText(folder & "\[r1].txt").TrimEnd())
            Assert.Equal("[H2]二行", File.ReadAllText(folder & "\[r2].txt").TrimEnd())
            Assert.Equal("[H3][R]", File.ReadAllText(folder & "\[count].txt").TrimEnd())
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
            Assert.Empty(Directory.GetDirectories(outDir))
        Finally
            Cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportEndsInItsOwnErrorMessageAndLeavesTheWindowUsable()
        Try
            form.rankList.Items.Add("kw")
            Dim texts As List(Of String) = ModalBoxes.Answer(Sub() form.btnExp.PerformClick())
            Assert.Contains("Cannot create ActiveX component.", texts)
            Assert.True(form.Visible AndAlso form.btnExp.Enabled)
        Finally
            Cleanup()
        End Try
    End Sub
End Class
