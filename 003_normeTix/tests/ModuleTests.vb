Imports IniFileInterop
Imports ListViewFileTools
Imports RegistryAccess

Public Class ModuleTests
    Public Sub New()
        ' xUnit builds a new instance for each test, so this runs before every test in the class
        ' and the string files the code under test reads are in place first.
        TestStrings.EnsureWritten()
    End Sub

    <Fact>
    Public Sub TextCipherEncryptsAndDecryptsBack()
        Dim secret As String = normeTix.TextCipher.Encrypt("账号 user1")
        Assert.NotEqual("账号 user1", secret)
        Assert.Equal("账号 user1", normeTix.TextCipher.Decrypt(secret))
        Assert.Equal("", normeTix.TextCipher.Decrypt(""))
    End Sub

    <Fact>
    Public Sub IniWriteThenReadUnderChineseNames()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            IniFileNative.WriteIni("设置", "采集个数百度", "1200", path)
            IniFileNative.WriteIni("其他", "键", "一", path)
            Assert.Equal("1200", IniFileNative.ReadIni("设置", "采集个数百度", "0", path))
            Assert.Equal("默认", IniFileNative.ReadIniValue("设置", "没有", "默认", path))
            ' Rewriting an existing key must replace its value: 1200 and then 900 reads back 900,
            ' and the key in the other section is left as "一".
            IniFileNative.WriteIni("设置", "采集个数百度", "900", path)
            Assert.Equal("900", IniFileNative.ReadIni("设置", "采集个数百度", "0", path))
            Assert.Equal("一", IniFileNative.ReadIni("其他", "键", "", path))
            Assert.Equal("默认", IniFileNative.ReadIni("设置", "键", "默认", path & ".missing"))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub RegistryWriteThenRead()
        ' A GUID-named key under HKCU keeps runs apart; DeleteSubKeyTree with False does not throw
        ' if the write never created the key.
        Dim section As String = "Software\normeTixTests\" & Guid.NewGuid().ToString("N")
        Try
            RegistryValueReader.WriteRegistryValue(section, "name", "值")
            Assert.Equal("值", RegistryValueReader.ReadRegistryValue(section, "name", "default"))
            Assert.Equal("default", RegistryValueReader.ReadRegistryValue(section, "missing", "default"))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(section, False)
        End Try
    End Sub

    <Fact>
    Public Sub TextFileWriteAppendAndReadWithBothEncodings()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            ' The third argument appends or overwrites and the last one picks the encoding: with
            ' 1, "关键词" plus appended "二" reads "关键词二"; with 0, False replaces everything with
            ' "ansi".
            ListViewExporter.WriteTextFile(path, "关键词", False, 1)
            ListViewExporter.WriteTextFile(path, "二", True, 1)
            Assert.Equal("关键词二", ListViewExporter.ReadTextFile(path, 1))
            ListViewExporter.WriteTextFile(path, "ansi", False, 0)
            Assert.Equal("ansi", ListViewExporter.ReadTextFile(path, 0))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ColumnSortOrdersNumbersAsNumbersAndTextAsText()
        Dim list As New ListView()
        For Each text As String In {"10", "9", "b", "a"}
            list.Items.Add(New ListViewItem({"row", text}))
        Next
        ' Sorter on column 1: "9" must come before "10", which plain text order would reverse, and
        ' "a" before "b"; clearing bAscending flips both results.
        Dim sorter As New normeTix.ColumnSort(1)
        Assert.True(sorter.Compare(list.Items(1), list.Items(0)) < 0)
        Assert.True(sorter.Compare(list.Items(3), list.Items(2)) < 0)
        sorter.bAscending = False
        Assert.True(sorter.Compare(list.Items(1), list.Items(0)) > 0)
        Assert.True(sorter.Compare(list.Items(3), list.Items(2)) > 0)
    End Sub
End Class
