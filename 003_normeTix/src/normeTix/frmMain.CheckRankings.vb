' Handles the Start button click that runs a keyword ranking check. The click goes no further
' unless the button text equals the string resolved at index 34278. It then validates login, the
' keyword lines and the region choices, locks the inputs and picks a start position. For two
' engines it confirms that the matching Selenium driver still has a live window. It then hands off
' to one engine-specific routine chosen by engine and device. It shares _lines, the _isRunning,
' _isCounting and _isBusy flags and BindingOptions.StopRequested with those routines.
Imports OpenQA.Selenium
Imports System.Collections.ObjectModel

Namespace normeTix
    Partial Public Class frmMain
        Inherits Form

        '关键词

        Private Sub CheckRankings(sender As Object, e As EventArgs) Handles btnStart.Click
            Dim startIndex As Integer
            ' A run only begins when the button text equals the string at index 34278. Otherwise
            ' the click just updates the status label and re-enables the controls.
            If CompareStrings(GetButtonText(GetStartButton(Me)), ResolveFromIndex(34278), False) <> 0 Then
                SetItemText(GetStatusLabel(Me), ResolveFromIndex(34932))
                EnableControls()
                Return
            End If

            ' Or does not short-circuit, so VerifyLogin runs even when IsLoggedIn is already
            ' false. Either failure shows the login form.
            If Not AppSettings.BindingOptions.IsLoggedIn Or Not VerifyLogin() Then
                ShowMessage(ResolveFromIndex(34602), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                ShowControl(GetLoginForm(GetForms()))
                Return
            End If

            ' _lines is filled here before any check runs, so the engine routines read the keyword
            ' list from this field.
            _lines = CType(GetLines(GetKwTextBox(Me)), String())
            If _lines.Length = 0 Then
                ShowMessage(ResolveFromIndex(34630), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                Return
            End If
            ' The list must hold between 1 and 500 lines. A list of 500 lines passes and a list of
            ' 501 is refused.
            If _lines.Length > 500 Then
                ShowMessage(ResolveFromIndex(34648), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                Return
            End If
            If CompareStrings(GetComboText(GetProComboBox(Me)), "", False) = 0 And CompareStrings(GetComboText(GetCityComboBox(Me)), "", False) = 0 Then
                ShowMessage(ResolveFromIndex(34676), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                Return
            End If
            ' A blank city is only accepted when the city list has no items. A province with an
            ' empty city list therefore passes.
            If GetComboItemCount(GetComboItems(GetCityComboBox(Me))) > 0 And CompareStrings(GetComboText(GetCityComboBox(Me)), "", False) = 0 Then
                ShowMessage(ResolveFromIndex(34696), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                Return
            End If

            ' The inputs are locked before the run starts. StopRequested is cleared so that a stop
            ' from an earlier run does not end this one at once.
            SetButtonText(GetStartButton(Me), ResolveFromIndex(34716))
            SetTextBoxReadOnly(GetKwTextBox(Me), True)
            SetControlEnabled(GetSearchComboBox(Me), False)
            SetControlEnabled(GetDeviceComboBox(Me), False)
            SetControlEnabled(GetProComboBox(Me), False)
            SetControlEnabled(GetCityComboBox(Me), False)
            SetControlEnabled(GetCountButton(Me), False)
            SetControlEnabled(GetClearResultButton(Me), False)
            SetControlEnabled(GetTxtExportButton(Me), False)
            SetControlEnabled(GetExportButton(Me), False)
            AppSettings.BindingOptions.StopRequested = False

            ' A blank start field means start at 1, and the field is filled with the string at
            ' index 1530.
            If CompareStrings(TrimText(GetTextBoxText(GetFromTextBox(Me))), "", False) = 0 Then
                startIndex = 1
                SetTextBoxText(GetFromTextBox(Me), ResolveFromIndex(1530))
            Else
                startIndex = ParseInt(GetTextBoxText(GetFromTextBox(Me)))
            End If
            ' Only values above the line count are reset. With 20 lines and a start of 25, the run
            ' begins at 1.
            If startIndex > _lines.Length Then
                startIndex = 1
            End If
            SetSelectedTab(GetResultTab(Me), GetPageRankResult(Me))

            If CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2422), False) = 0 Then
                ' This engine needs _isRunning to be set before it can run. Without it the click
                ' is refused and the controls are unlocked.
                If Not _isRunning Then
                    ShowMessage(ResolveFromIndex(34726), MsgBoxStyle.OkOnly, Nothing)
                    EnableControls()
                    Return
                End If
                ' Reading the window handles throws if the browser session is gone. The flag is
                ' then reset and RunRankCheck is called. Each refusal unlocks the controls again.
                Try
                    Dim handle As String = GetWindowHandle(_primaryDriver)
                    Dim windowHandles As ReadOnlyCollection(Of String) = _primaryDriver.WindowHandles
                Catch ex As Exception
                    ShowMessage(ResolveFromIndex(34764), MsgBoxStyle.OkOnly, Nothing)
                    _isRunning = False
                    RunRankCheck()
                    EnableControls()
                    Return
                End Try
            End If

            If CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2506), False) = 0 Then
                ' This block mirrors the one above, using _isCounting and _secondaryDriver for the
                ' engine at index 2506.
                If Not _isCounting Then
                    ShowMessage(ResolveFromIndex(34794), MsgBoxStyle.OkOnly, Nothing)
                    EnableControls()
                    Return
                End If
                Try
                    Dim handle As String = GetWindowHandle(_secondaryDriver)
                    Dim windowHandles As ReadOnlyCollection(Of String) = _secondaryDriver.WindowHandles
                Catch ex As Exception
                    ShowMessage(ResolveFromIndex(34832), MsgBoxStyle.OkOnly, Nothing)
                    _isCounting = False
                    RunRankCheck()
                    EnableControls()
                    Return
                End Try
            End If

            ' When the device text equals the string at index 2442, the CheckEngine*Ranks routines
            ' run. Otherwise the *Alt routines run, except the engine at index 2550, which uses
            ' CheckEngineFourRanks in both branches.
            If CompareStrings(GetComboText(GetDeviceComboBox(Me)), ResolveFromIndex(2442), False) = 0 Then
                Dim engine As String = GetComboText(GetSearchComboBox(Me))
                If CompareStrings(engine, ResolveFromIndex(2422), False) = 0 Then
                    ' Region filters are applied for the first engine only. If they cannot be set,
                    ' the run is abandoned before any checking.
                    If Not SetRegionFilters() Then
                        ShowMessage(ResolveFromIndex(34862), MsgBoxStyle.OkOnly, Nothing)
                        EnableControls()
                        Return
                    End If
                    CheckEngineOneRanks(startIndex)
                    ' And binds tighter than Or, so this reads StopRequested Or (Start disabled
                    ' And Not _isBusy). For example, with StopRequested False, Start disabled and
                    ' _isBusy False, it returns and skips the completion steps below.
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2506), False) = 0 Then
                    CheckEngineTwoRanks(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2526), False) = 0 Then
                    CheckEngineThreeRanks(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2550), False) = 0 Then
                    CheckEngineFourRanks(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                End If
            Else
                ' An engine text matching none of the four strings skips checking and goes
                ' straight to the completion steps.
                Dim engine As String = GetComboText(GetSearchComboBox(Me))
                If CompareStrings(engine, ResolveFromIndex(2422), False) = 0 Then
                    If Not SetRegionFilters() Then
                        ShowMessage(ResolveFromIndex(34862), MsgBoxStyle.OkOnly, Nothing)
                        EnableControls()
                        Return
                    End If
                    CheckEngineOneRanksAlt(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2506), False) = 0 Then
                    CheckEngineTwoRanksAlt(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2526), False) = 0 Then
                    CheckEngineThreeRanksAlt(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                ElseIf CompareStrings(engine, ResolveFromIndex(2550), False) = 0 Then
                    CheckEngineFourRanks(startIndex)
                    If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                        Return
                    End If
                End If
            End If

            ' After a finished run, the controls are unlocked and the window is restored. TopMost
            ' is raised around the message box so it shows above other windows. The message only
            ' appears when _isBusy is False, and TopMost is cleared afterwards.
            EnableControls()
            SetItemText(GetStatusLabel(Me), ResolveFromIndex(34902))
            SetWindowState(Me, FormWindowState.Normal)
            SetTopMost(Me, True)
            If Not _isBusy Then
                ShowMessage(ResolveFromIndex(34916), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
            End If
            SetTopMost(Me, False)
        End Sub
    End Class
End Namespace
