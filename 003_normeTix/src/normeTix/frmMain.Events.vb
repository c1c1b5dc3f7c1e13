' Event handlers and helpers for the main form that tie UI edits to saved settings and drive two
' Selenium WebDriver sessions. On each status-timer tick, the search-type combo text picks a
' driver. Every open window of that driver is scanned for a marker string. A driver failure clears
' that driver's flag and calls RunRankCheck. A match stops the back-check timer, restores the
' window and alerts the user. Keyword edits are saved to a per-type file and cached in _lines, and
' EnableControls returns the form to its editable idle state.
Imports System.Collections.ObjectModel
Imports OpenQA.Selenium

Namespace normeTix
    Partial Public Class frmMain
        Inherits Form

        Private Sub cmbCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCity.SelectedIndexChanged
            ' Writes the city to the config file on every selection change, so the saved value
            ' always tracks the combo box.
            WriteIni(ResolveFromIndex(1164), ResolveFromIndex(2470), GetCityComboBox(Me).Text, AppSettings.BindingOptions.ConfigFilePath)
        End Sub

        Private Sub OnNewWindowOpened(ByVal sender As Object, ByVal e As Ellenor.NewWindowEventArgs)
            ' The new-window event can arrive off the UI thread. Invoke runs NavigateBrowser
            ' synchronously on the UI thread before this handler returns.
            If Me.InvokeRequired Then
                Dim listener As New NewPageListener(AddressOf NavigateBrowser)
                Me.Invoke(listener, New Object() {GetNewUrl(e), GetRequest(e)})
            Else
                NavigateBrowser(GetNewUrl(e), GetRequest(e))
            End If
        End Sub

        Private Sub OnFormClosed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormClosed
            ' Sets the closing flag for other members of the form to check after the form closes.
            _isClosing = True
        End Sub

        Private Sub ProcessPages(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStatus.Tick
            ' TopMost is raised for the whole tick and lowered again on both the normal and the
            ' exception exit.
            Me.TopMost = True
            Dim pageSource As String = ""
            Dim keyword As String = ""
            Dim searchType As String = GetSearchComboBox(Me).Text

            Select Case searchType
                Case ResolveFromIndex(2422)
                    keyword = ResolveFromIndex(33836)
                    Try
                        Dim currentHandle As String = _primaryDriver.CurrentWindowHandle
                        Dim [handles] As ReadOnlyCollection(Of String) = _primaryDriver.WindowHandles
                        ' Switches the driver to each window in turn and reads its source. On the
                        ' first hit it stops, leaving the driver focused on that window; DoEvents
                        ' keeps the form responsive during the slow calls.
                        For i As Integer = 0 To [handles].Count - 1
                            Application.DoEvents()
                            _primaryDriver.SwitchTo().Window([handles](i))
                            pageSource = _primaryDriver.PageSource
                            If InStr(pageSource, keyword) > 0 Then
                                _isRunning = True
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        ' Any driver failure, such as a window closing mid-scan, clears the flag
                        ' and hands off to RunRankCheck. The sub exits before the alert check
                        ' below.
                        _isRunning = False
                        RunRankCheck()
                        Me.TopMost = False
                        Exit Sub
                    End Try
                Case ResolveFromIndex(2506)
                    keyword = ResolveFromIndex(33958)
                    Try
                        Dim currentHandle As String = _secondaryDriver.CurrentWindowHandle
                        Dim [handles] As ReadOnlyCollection(Of String) = _secondaryDriver.WindowHandles
                        For i As Integer = 0 To [handles].Count - 1
                            Application.DoEvents()
                            _secondaryDriver.SwitchTo().Window([handles](i))
                            pageSource = _secondaryDriver.PageSource
                            If InStr(pageSource, keyword) > 0 Then
                                _isCounting = True
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        _isCounting = False
                        RunRankCheck()
                        Me.TopMost = False
                        Exit Sub
                    End Try
                ' For these two search types only the keyword is chosen; no window is scanned, so
                ' pageSource keeps its initial value.
                Case ResolveFromIndex(2526)
                    keyword = ResolveFromIndex(33996)
                Case ResolveFromIndex(2550)
                    keyword = ResolveFromIndex(34032)
            End Select

            ' Repeats the test on the last source read. For the first two cases that is the
            ' matching window if the loop exited early, otherwise the last window scanned.
            If InStr(pageSource, keyword) > 0 Then
                ' The ReadIni default equals the compared value, so a missing key behaves the same
                ' as one set to it.
                If ReadIni(ResolveFromIndex(1164), ResolveFromIndex(34138), ResolveFromIndex(1180), AppSettings.BindingOptions.ConfigFilePath) = ResolveFromIndex(1180) Then
                    ' Clearing Parent removes the control from its container.
                    GetBaiduBackPage(Me).Parent = Nothing
                End If
                GetCheckBackTimerObject(Me).Enabled = False
                Me.WindowState = FormWindowState.Normal
                MsgBox(ResolveFromIndex(34148), MsgBoxStyle.OkOnly)
            End If
            Me.TopMost = False
        End Sub

        Private Sub txtKw_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKw.TextChanged
            If GetKwTypeComboBox(Me).Text <> "" Then
                ' Saves the whole text box on every keystroke, to a file under the startup folder
                ' whose name is built from the selected keyword type.
                ListViewFileTools.ListViewExporter.WriteTextFile(Application.StartupPath & ResolveFromIndex(34184) & GetKwTypeComboBox(Me).Text & ResolveFromIndex(34196), GetKwTextBox(Me).Text, False, 1)
                _lines = GetKwTextBox(Me).Lines
                ' Lines has one entry per line, so the label shows the line count, including blank
                ' lines.
                GetKwCountLabel(Me).Text = ResolveFromIndex(34208) & _lines.Length
            Else
                ' With no keyword type selected, the user is warned and the add handler runs with
                ' Nothing for sender and e, so that handler must not use its arguments.
                MsgBox(ResolveFromIndex(34226), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                btnAdd_Click(Nothing, Nothing)
            End If
        End Sub

        Private Sub btnClearKw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearKw.Click
            If MsgBox(ResolveFromIndex(34252), MsgBoxStyle.YesNo, ResolveFromIndex(500)) = MsgBoxResult.Yes Then
                GetKwTextBox(Me).Clear()
            End If
        End Sub

        Private Sub EnableControls()
            ' Raises the shared stop flag before unlocking the controls, so code polling it ends
            ' its run.
            AppSettings.BindingOptions.StopRequested = True
            GetStartButton(Me).Text = ResolveFromIndex(34278)
            GetKwTextBox(Me).ReadOnly = False
            GetSearchComboBox(Me).Enabled = True
            GetDeviceComboBox(Me).Enabled = True
            GetProComboBox(Me).Enabled = True
            GetCityComboBox(Me).Enabled = True
            GetCountButton(Me).Enabled = True
            GetClearResultButton(Me).Enabled = True
            GetTxtExportButton(Me).Enabled = True
            GetExportButton(Me).Enabled = True
            ' The start button stays disabled while _isBusy is set; every other control listed is
            ' re-enabled unconditionally.
            If Not _isBusy Then
                GetStartButton(Me).Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' rtnValue holds the next search position, not the result; i is the count. Each search
        ''' starts one past the last hit, so overlaps count, e.g. "aaa" with "aa" finds index 0,
        ''' then index 1, and returns 2.
        ''' </summary>
        Private Function CountOccurrences(ByVal value As String, ByVal characterToCheckFor As String) As Integer
            Dim rtnValue As Integer = 0
            Dim i As Integer = 0
            Do While value.IndexOf(characterToCheckFor, rtnValue) >= 0
                rtnValue = value.IndexOf(characterToCheckFor, rtnValue) + 1
                i = i + 1
            Loop
            Return i
        End Function

        ''' <summary>
        ''' Checks the primary driver's page for a marker chosen by device type. If the marker is
        ''' missing, it alerts the user, unlocks the controls and returns False so the caller can
        ''' stop.
        ''' </summary>
        Private Function CheckPageLoaded() As Boolean
            Dim pageSource As String = _primaryDriver.PageSource
            Dim marker As String
            If GetDeviceComboBox(Me).Text = ResolveFromIndex(34288) Then
                marker = ResolveFromIndex(34298)
            Else
                marker = ResolveFromIndex(34410)
            End If
            If InStr(pageSource, marker) = 0 Then
                MsgBox(ResolveFromIndex(34520) & GetDeviceComboBox(Me).Text & ResolveFromIndex(34548), MsgBoxStyle.OkOnly, ResolveFromIndex(34594))
                EnableControls()
                Return False
            End If
            Return True
        End Function

    End Class
End Namespace
