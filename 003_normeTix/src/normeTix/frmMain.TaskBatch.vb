' Runs batch rank checks from the main form, splits keyword text by a separator, and picks or
' opens an output folder kept in the registry. btnStartMulti_Click reads a task list and a
' start–end range from registry values and applies each task's fields to the search combo boxes.
' For each task it then calls btnClearResult_Click, CheckRankings and btnExp_Click in that order,
' with waits between them. The _isBusy flag is shared: a second click on the same button clears
' it, and the loop checks it after each step. TaskRangeHasEngine scans the same stored range.
Namespace normeTix
Partial Public Class frmMain
    Inherits Form

#Region "竞价批量查排名"

    ''' <summary>
    ''' 按分隔符拆分关键词并重新拼接
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSplit_Click(sender As Object, e As EventArgs) Handles btnSplit.Click
        Dim words() As String
        Dim result As String
        Dim i As Integer

        If Trim(txtWaitSplitKw.Text) = "" Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            txtWaitSplitKw.Focus()
            Return
        End If

        If txtSplit.Text = "" Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            txtSplit.Focus()
            Return
        End If

        ' Split with a count of -1 keeps every piece, and Binary comparison makes the separator
        ' case-sensitive, so "a,b,c" split on "," gives three words.
        words = Split(txtWaitSplitKw.Text, txtSplit.Text, -1, CompareMethod.Binary)
        txtResultKw.Text = ""
        result = ""
        ' The first piece starts the result as it is; each later piece is appended after the
        ' joining literal, so the pieces keep their original order.
        For i = 0 To words.Length - 1
            Application.DoEvents()
            If result = "" Then
                result = words(i)
            Else
                result = result & "" & words(i)
            End If
        Next
        txtResultKw.Text = result
    End Sub

    ''' <summary>
    ''' 打开任务设置窗口
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSetTask_Click(sender As Object, e As EventArgs) Handles btnSetTask.Click
        frmSetTask.Show()
    End Sub

    ''' <summary>
    ''' 批量执行查排名任务
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnStartMulti_Click(sender As Object, e As EventArgs) Handles btnStartMulti.Click
        Dim taskText As String
        Dim tasks() As String
        Dim rangeText As String
        Dim range() As String
        Dim startNo As Integer
        Dim endNo As Integer
        Dim i As Integer
        Dim fields() As String
        Dim interval As Integer

        ' The button's two labels are blank here, so a running batch (_isBusy) is what makes
        ' this click a stop.
        If btnStartMulti.Text <> "" Or _isBusy Then
            btnStartMulti.Text = ""
            _isBusy = False
            lblTask.Text = ""
            Return
        End If

        ' Or evaluates both sides, so CheckLogin is called even when IsLoggedIn is already False.
        If Not AppSettings.BindingOptions.IsLoggedIn Or Not CheckLogin() Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            frmLogin.Show()
            Return
        End If

        ' The keyword box must hold between 1 and 500 lines; both limits are checked before any
        ' registry value is read.
        _lines = txtKw.Lines
        If _lines.Length = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Return
        End If

        If _lines.Length > 500 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Return
        End If

        taskText = ReadRegistryValue(ResolveFromIndex(44694), ResolveFromIndex(44780), "")
        If Trim(taskText) = "" Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Return
        End If

        ' The whole task list is stored as one registry string, and each task is one piece of it.
        tasks = Split(taskText, ResolveFromIndex(44820), -1, CompareMethod.Binary)
        rangeText = ReadRegistryValue(ResolveFromIndex(44830), ResolveFromIndex(44922), "")
        ' The stored range must hold two parts, the 1-based start and end task numbers.
        range = Split(rangeText, ResolveFromIndex(44948), -1, CompareMethod.Binary)
        ' If either bound is above the task count, the settings window opens instead; with 3
        ' tasks, a range of 2 to 5 is rejected.
        If range(0) > tasks.Length Or range(1) > tasks.Length Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            frmSetTask.Show()
            Return
        End If

        ' TaskRangeHasEngine returns Object, which is converted to Boolean for And; a True result
        ' diverts to cmbSearch_SelectedIndexChanged instead of running the batch.
        If TaskRangeHasEngine("") And Not _isRunning Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            cmbSearch.Text = ""
            cmbSearch_SelectedIndexChanged(Nothing, Nothing)
            Return
        End If

        If TaskRangeHasEngine("") And Not _isCounting Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            cmbSearch.Text = ""
            cmbSearch_SelectedIndexChanged(Nothing, Nothing)
            Return
        End If

        startNo = CInt(range(0))
        endNo = CInt(range(1))
        btnStartMulti.Text = ""
        btnStart.Enabled = False
        _isBusy = True

        ' Bounds are 1-based, so a range of 2 to 4 processes tasks(1), tasks(2) and tasks(3).
        For i = startNo - 1 To endNo - 1
            Application.DoEvents()
            lblTask.Text = "" & CStr(i + 1) & "" & CStr(startNo) & "" & CStr(endNo) & ""
            ' Fields 1 to 5 fill device, engine, keyword type, province and city; the city has a
            ' marker removed and is trimmed.
            fields = Split(tasks(i), ResolveFromIndex(35726), -1, CompareMethod.Binary)
            cmbDevice.Text = fields(1)
            cmbSearch.Text = fields(2)
            cmbKwType.Text = fields(3)
            cmbPro.Text = fields(4)
            cmbCity.Text = Trim(Replace(fields(5), ResolveFromIndex(45072), "", 1, -1, CompareMethod.Binary))
            txtFrom.Text = ""
            btnClearResult_Click(Nothing, Nothing)
            ' These _isBusy checks after each step let a stop click end the batch between steps.
            If Not _isBusy Then
                Return
            End If

            CheckRankings(Nothing, Nothing)
            If Not _isBusy Then
                Return
            End If

            Pause(10000)
            If Not _isBusy Then
                Return
            End If

            Application.DoEvents()
            ' This wait polls once per second until StopRequested becomes True; it does not check
            ' _isBusy, so a stop click does not end it.
            Do Until AppSettings.BindingOptions.StopRequested
                Pause(1000)
                Application.DoEvents()
            Loop

            btnExp_Click(Nothing, Nothing)
            ' The pause is skipped after the last task. The INI value is in seconds, so 30 becomes
            ' Pause(30000).
            If i < endNo - 1 Then
                interval = CInt(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(45082), "", AppSettings.BindingOptions.ConfigFilePath))
                lblTask.Text = "" & CStr(i + 1) & "" & CStr(startNo) & "" & CStr(endNo) & "" & CStr(interval) & ""
                Pause(interval * 1000)
            End If
        Next

        ' The form is restored and made topmost so the completion message shows in front, then
        ' TopMost is reset after the state is cleared.
        WindowState = FormWindowState.Normal
        TopMost = True
        MsgBox("", MsgBoxStyle.OkOnly)
        _isBusy = False
        btnStartMulti.Text = ""
        lblTask.Text = ""
        btnStart.Enabled = True
        TopMost = False
    End Sub

    ''' <summary>
    ''' 检查任务范围内是否包含指定搜索引擎
    ''' </summary>
    ''' <param name="keyword"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TaskRangeHasEngine(ByVal keyword As String) As Object
        Dim rangeText As String
        Dim range() As String
        Dim startNo As Integer
        Dim endNo As Integer
        Dim taskText As String
        Dim tasks() As String
        Dim i As Short

        rangeText = ReadRegistryValue(ResolveFromIndex(44830), ResolveFromIndex(44922), "")
        range = Split(rangeText, ResolveFromIndex(44948), -1, CompareMethod.Binary)
        startNo = CInt(range(0))
        endNo = CInt(range(1))
        taskText = ReadRegistryValue(ResolveFromIndex(44694), ResolveFromIndex(44780), "")
        ' An empty task list returns False before any splitting.
        If Trim(taskText) = "" Then
            Return False
        End If

        tasks = Split(taskText, ResolveFromIndex(44820), -1, CompareMethod.Binary)
        ' This returns True at the first task in the range that has the keyword as a whole field.
        For i = CShort(startNo - 1) To CShort(endNo - 1)
            Application.DoEvents()
            ' The keyword is wrapped in the field separator on both sides, so only a whole field
            ' with a separator on each side matches: with separator S, the task "aSbSc" matches b
            ' but not a or c.
            If InStr(tasks(i), ResolveFromIndex(35726) & keyword & ResolveFromIndex(35726), CompareMethod.Binary) > 0 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' 选择保存文件夹
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetOutputFolder(sender As Object, e As EventArgs) Handles btnSetDir.Click
        Dim dlg As FolderBrowserDialog
        Dim folder As String
        Dim hasFolder As Boolean

        dlg = New FolderBrowserDialog
        dlg.ShowDialog()
        folder = ""
        folder = dlg.SelectedPath
        ' The result of ShowDialog is not checked; only a non-empty SelectedPath decides whether a
        ' folder is saved.
        hasFolder = (folder <> "")
        If hasFolder Then
            ' This is the same registry value that OpenOutputFolder reads, so the two handlers
            ' share the chosen folder.
            WriteRegistryValue(ResolveFromIndex(40290), ResolveFromIndex(40374), folder)
            MsgBox("" & folder, MsgBoxStyle.OkOnly, "")
        Else
            MsgBox("", MsgBoxStyle.OkOnly, "")
        End If
    End Sub

    ''' <summary>
    ''' 打开保存文件夹
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenOutputFolder(sender As Object, e As EventArgs) Handles btnOpenDir.Click
        Dim folder As String

        folder = ReadRegistryValue(ResolveFromIndex(40290), ResolveFromIndex(40374), "")
        ' When no folder has been saved, the application's startup folder is opened instead.
        If folder = "" Then
            folder = Application.StartupPath & ""
        Else
            folder = folder & ""
        End If

        ' Passing a folder path to Process.Start opens it through the Windows shell.
        Process.Start(folder)
    End Sub
#End Region

End Class
End Namespace
