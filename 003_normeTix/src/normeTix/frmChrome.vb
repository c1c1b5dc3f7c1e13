' Lists the executables in the startup folder's chromedriver subfolder as version choices, then
' copies the chosen one over chromedriver.exe after ending chrome processes. The form closes only
' on success, and each link either opens a help page or shows a contact message.
Imports System.IO
Imports System.Management
Namespace normeTix
Public Class frmChrome

    Private Sub btnOpt_Click(sender As Object, e As EventArgs) Handles btnOpt.Click
        ' Empty text means no version was picked, which would build a path to a file named just
        ' ".exe".
        If cmbVersion.Text = "" Then
            MsgBox("请选择将要复制的版本号", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Try
            AppSettings.BindingOptions.KillProcesses("chrome")
            ' Choosing "90" copies chromedriver\90.exe to chromedriver.exe, and True overwrites
            ' any existing copy.
            System.IO.File.Copy(Application.StartupPath & "\chromedriver\" & cmbVersion.Text & ".exe", Application.StartupPath & "\chromedriver.exe", True)
            MsgBox("浏览器已成功更新", MsgBoxStyle.OkOnly, "提示")
            Me.Close()
        Catch ex As Exception
            MsgBox("浏览器内核升级失败", MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start("https://docs.example/articles/chrome-upgrade")
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        MsgBox("请联系客服获取最新版本", MsgBoxStyle.OkOnly, "提示")
    End Sub
    Private Sub frmChrome_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '获取此文件目录
        Dim filePath As String
        filePath = Application.StartupPath & "\chromedriver\"

        Dim DirInfo As New DirectoryInfo(filePath)

        Dim aryItem As FileInfo()

        aryItem = DirInfo.GetFiles

        Dim strFName As String
        Dim intIndex As Integer
        For intIndex = 0 To aryItem.Length - 1
            strFName = aryItem(intIndex).Name
            Dim type As Boolean
            ' InStr matches ".exe" anywhere in the name, and Replace strips every occurrence, so
            ' "a.exe.bak" is listed as "a.bak".
            type = InStr(strFName, ".exe") > 0
            If type Then
                Me.cmbVersion.Items.Add(Replace(strFName, ".exe", ""))
            End If
        Next intIndex

    End Sub

End Class
End Namespace
