' Partial main form that manages keyword groups and hosts an embedded browser. Each group is an
' item in the group combo box, and the full list is saved to one registry value as a joined
' string. Each group also has a text file named after it in the startup folder. Picking a group
' saves the choice to the INI file and loads that group's file into the keyword text box. Adding
' or deleting a group rewrites the registry value and creates or removes its file. The Load
' handler sets up the browser, then restores the group list and the last chosen group.
Namespace normeTix
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' list throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

    Private Sub mnuBrowser_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles mnuBrowser.Click
        ' GetForms is passed to GetFrmChrome, and the form or control it returns is shown.
        ShowControl(GetFrmChrome(GetForms()))
    End Sub

    ''' <summary>
    ''' Runs the same code as the browser menu item, with no sender or event arguments.
    ''' </summary>
    Private Sub btnChromeBug_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnChromeBug.Click
        mnuBrowser_Click(Nothing, Nothing)
    End Sub

    Private Sub cmbKwType_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles cmbKwType.SelectedIndexChanged
        Dim hasKwType As Boolean
        Dim filePath As String
        Dim fileMissing As Boolean
        ' An empty combo text returns early, so a cleared selection never overwrites the saved
        ' group in the INI file.
        hasKwType = CompareStrings(GetComboText(GetKwTypeComboBox(Me)), "", False) <> 0
        If Not hasKwType Then
            Return
        End If
        ' Saving the chosen group to the INI file is what lets the Load handler reselect it on the
        ' next start.
        WriteIni(ResolveFromIndex(1164), ResolveFromIndex(41810), GetComboText(GetKwTypeComboBox(Me)), AppSettings.BindingOptions.ConfigFilePath)
        ' The group's file path is the startup folder, a fixed prefix, the group name and a fixed
        ' suffix.
        filePath = ConcatFourStrings(GetStartupPath(), ResolveFromIndex(34184), GetComboText(GetKwTypeComboBox(Me)), ResolveFromIndex(34196))
        fileMissing = Not FileExists(filePath)
        ' A missing file is first created with the group name wrapped in fixed text, so the read
        ' below always finds a file.
        If fileMissing Then
            ListViewFileTools.ListViewExporter.WriteTextFile(filePath, ConcatThreeStrings(ResolveFromIndex(45190), GetComboText(GetKwTypeComboBox(Me)), ResolveFromIndex(45208)), False, 0)
        End If
        SetTextBoxText(GetKwTextBox(Me), ListViewFileTools.ListViewExporter.ReadTextFile(filePath, 0))
        SetGroupBoxText(GetGroupBox1(Me), ConcatStrings(ResolveFromIndex(45228), GetComboText(GetKwTypeComboBox(Me))))
    End Sub

    Private Sub btnAdd_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnAdd.Click
        Dim kwType As String
        Dim hasInput As Boolean
        Dim index As Integer
        Dim allText As String
        Dim lastIndex As Integer
        Dim isDuplicate As Boolean
        Dim hasMany As Boolean
        Dim upper As Integer
        ' Asks again for as long as the name entered matches an existing item; an empty or
        ' cancelled entry leaves without changes.
        Do
            kwType = TrimText(ShowInputBox(ResolveFromIndex(45242), ResolveFromIndex(45264), "", -1, -1))
            hasInput = CompareStrings(kwType, "", False) <> 0
            If Not hasInput Then
                Return
            End If
            ' With an empty combo, lastIndex is -1, the loop is skipped and the name counts as
            ' new.
            lastIndex = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) - 1
            isDuplicate = False
            For index = 0 To lastIndex
                ' ProcessEvents lets the UI handle pending messages during each pass of the loop.
                ProcessEvents()
                isDuplicate = CompareStrings(kwType, GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), index).ToString(), False) = 0
                If isDuplicate Then
                    ShowMessage(ResolveFromIndex(45280), MsgBoxStyle.OkOnly, ResolveFromIndex(1360))
                    Exit For
                End If
            Next
        Loop While isDuplicate
        AddComboItem(GetComboItems(GetKwTypeComboBox(Me)), kwType)
        ' Rebuilds the full list from every combo item in order, joined by one separator. For
        ' items A, B and C, the result is "A" + separator + "B" + separator + "C".
        allText = GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), 0).ToString()
        hasMany = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) > 1
        If hasMany Then
            upper = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) - 1
            For index = 1 To upper
                ProcessEvents()
                allText = ConcatThreeStrings(allText, ResolveFromIndex(3940), GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), index).ToString())
            Next
        End If
        ' The joined list overwrites the registry value that the Load handler splits back into
        ' combo items.
        WriteRegistryValue(ResolveFromIndex(41728), ResolveFromIndex(41798), allText)
        ' Creates the new group's file with the same starting content that the selection handler
        ' would write.
        ListViewFileTools.ListViewExporter.WriteTextFile(ConcatFourStrings(GetStartupPath(), ResolveFromIndex(34184), kwType, ResolveFromIndex(34196)), ConcatThreeStrings(ResolveFromIndex(45190), kwType, ResolveFromIndex(45208)), False, 0)
        SetComboBoxText(GetKwTypeComboBox(Me), kwType)
    End Sub

    Private Sub btnDel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnDel.Click
        Dim isEmpty As Boolean
        Dim isLastItem As Boolean
        Dim confirmed As Boolean
        Dim kwType As String
        Dim nextText As String
        Dim allText As String
        Dim filePath As String
        Dim hasNext As Boolean
        Dim hasMany As Boolean
        Dim upper As Integer
        Dim index As Integer
        Dim fileFound As Boolean
        isEmpty = CompareStrings(GetComboText(GetKwTypeComboBox(Me)), "", False) = 0
        If isEmpty Then
            Return
        End If
        ' Deleting the only group is refused, so the combo always keeps at least one item and
        ' index 0 below always exists.
        isLastItem = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) = 1
        If isLastItem Then
            ShowMessage(ResolveFromIndex(45316), MsgBoxStyle.OkOnly, ResolveFromIndex(34594))
            Return
        End If
        confirmed = ShowMessage(ResolveFromIndex(45354), MsgBoxStyle.YesNo, ResolveFromIndex(45406)) = MsgBoxResult.Yes
        If Not confirmed Then
            Return
        End If
        kwType = GetComboText(GetKwTypeComboBox(Me))
        ' Works out which group to show after the delete. With three items and index 2 selected, 3
        ' > 3 is false, so it wraps to item 0. With index 0 selected, 3 > 1 is true, so item 1 is
        ' used.
        hasNext = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) > GetComboSelectedIndex(GetKwTypeComboBox(Me)) + 1
        If hasNext Then
            nextText = GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), GetComboSelectedIndex(GetKwTypeComboBox(Me)) + 1).ToString()
        Else
            nextText = GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), 0).ToString()
        End If
        ' The group is removed before the list is rebuilt, so the registry value no longer
        ' contains it.
        RemoveComboItemAt(GetComboItems(GetKwTypeComboBox(Me)), GetComboSelectedIndex(GetKwTypeComboBox(Me)))
        SetComboBoxText(GetKwTypeComboBox(Me), nextText)
        allText = GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), 0).ToString()
        hasMany = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) > 1
        If hasMany Then
            upper = GetComboItemCount(GetComboItems(GetKwTypeComboBox(Me))) - 1
            For index = 1 To upper
                ProcessEvents()
                allText = ConcatThreeStrings(allText, ResolveFromIndex(3940), GetComboBoxItem(GetComboItems(GetKwTypeComboBox(Me)), index).ToString())
            Next
        End If
        WriteRegistryValue(ResolveFromIndex(41728), ResolveFromIndex(41798), allText)
        filePath = ConcatFourStrings(GetStartupPath(), ResolveFromIndex(34184), kwType, ResolveFromIndex(34196))
        ' The group's file is deleted only if it exists.
        fileFound = FileExists(filePath)
        If fileFound Then
            DeleteFile(filePath)
        End If
    End Sub

    '@fun 初始化浏览器
    Private Sub ConfigureBrowser(ByVal a As Object, ByVal b As System.EventArgs) Handles Me.Load
        Dim settings As Ellenor.CSharpBrowserSettings
        Dim alreadyRunning As Boolean
        Dim isMatched As Boolean
        ' More than one running process with this process's name means another instance is already
        ' open.
        alreadyRunning = CType(FindProcessesByName(GetProcessName(GetCurrentProcessObject())), System.Array).Length > 1
        If alreadyRunning Then
            ExitApplication()
        End If
        ' The cross-thread check is turned off by passing False.
        SetCrossThreadCheck(False)
        ' The title has an extra suffix only when the INI value matches the resolved string.
        isMatched = CompareStrings(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(1172), ResolveFromIndex(1180), AppSettings.BindingOptions.ConfigFilePath), ResolveFromIndex(1530), False) = 0
        If isMatched Then
            SetFormText(Me, ConcatThreeStrings(ResolveFromIndex(45414), _baseTitle, ResolveFromIndex(45436)))
        Else
            SetFormText(Me, ConcatStrings(ResolveFromIndex(45414), _baseTitle))
        End If
        settings = New Ellenor.CSharpBrowserSettings()
        SetBrowserScreenSize(_browser, 1027, 768)
        settings.UserAgent = CStr(ResolveFromIndex(45498))
        settings.CachePath = ConcatStrings(GetStartupPath(), ResolveFromIndex(45756))
        settings.Locale = CStr(ResolveFromIndex(45770))
        ' Both browser handlers are attached before InitializeBrowser is called.
        AddBrowserNewWindowHandler(_browser, New Ellenor.NewWindowEventHandler(AddressOf OnNewWindowOpened))
        AddBrowserDocumentCompletedHandler(_browser, New System.EventHandler(AddressOf OnBrowserReady))
        InitializeBrowser(_browser, settings)
        SetControlLocation(_browser, New System.Drawing.Point(7, 40))
        SetControlWidth(_browser, 1286)
        SetControlHeight(_browser, 568)
        SetControlAnchor(_browser, AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        ' The browser is placed inside the page returned by GetBaiduBackPage and is anchored on
        ' all four sides, so it resizes with that page.
        SetParentControl(_browser, GetBaiduBackPage(Me))
        ' The keyword groups that btnAdd_Click and btnDel_Click store are listed again, and
        ' the group last chosen (cmbKwType_SelectedIndexChanged) is selected, as frmSetTask does.
        For Each kwType As String In Split(ReadRegistryValue(ResolveFromIndex(41728), ResolveFromIndex(41798), ""), ResolveFromIndex(3940))
            ' Splitting an empty registry value gives one empty string, which is skipped, so no
            ' blank item is added.
            If kwType <> "" Then AddComboItem(GetComboItems(GetKwTypeComboBox(Me)), kwType)
        Next
        SetComboBoxText(GetKwTypeComboBox(Me), ReadIni(ResolveFromIndex(1164), ResolveFromIndex(41810), "", AppSettings.BindingOptions.ConfigFilePath))
        ' Loads a fixed file from the startup folder into the GetNoRankTextBox box.
        SetTextBoxText(GetNoRankTextBox(Me), ListViewFileTools.ListViewExporter.ReadTextFile(ConcatStrings(GetStartupPath(), ResolveFromIndex(43946)), 0))
    End Sub

    Private Sub OnBrowserReady(ByVal a As Object, ByVal b As System.EventArgs)
        ' Each document-completed event from the browser runs ProcessPages with no sender or event
        ' arguments.
        ProcessPages(Nothing, Nothing)
    End Sub
End Class
End Namespace
