''' <summary>
''' Checks that showing the main form under a temporary config path puts exactly one embedded
''' browser on the back-end tab and loads the no-rank file, written in the system default encoding,
''' into txtNoRank unchanged. The constructor writes the shared test strings first, and the Finally
''' block restores the shared config path and deletes both files.
''' </summary>
Public Class StartTests
    Public Sub New()
        TestStrings.EnsureWritten()
    End Sub

    <Fact>
    Public Sub MainFormLoadPutsTheBrowserOnTheBackEndTabAndReadsTheNoRankFile()
        Dim noRankPath As String = Application.StartupPath & "\[norank].txt"
        File.WriteAllText(noRankPath, "词一" & vbCrLf & "词二", System.Text.Encoding.Default)
        Dim oldIni As String = AppSettings.BindingOptions.ConfigFilePath
        AppSettings.BindingOptions.ConfigFilePath = TestStrings.QuietIni()
        Dim form As New normeTix.frmMain()
        Try
            form.Show()
            Application.DoEvents()
            Assert.Single(form.pageBaiduBack.Controls.OfType(Of Ellenor.ChromeWebBrowser)())
            Assert.Equal("词一" & vbCrLf & "词二", form.txtNoRank.Text)
        Finally
            form.Dispose()
            File.Delete(AppSettings.BindingOptions.ConfigFilePath)
            AppSettings.BindingOptions.ConfigFilePath = oldIni
            File.Delete(noRankPath)
        End Try
    End Sub
End Class
