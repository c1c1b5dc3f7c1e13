' Runs a browser-driven search for each line of _lines and records where matches appear, driving
' an embedded browser with injected scripts and reading back a result string. Each non-blank line
' adds one row to the rank list and one row per parsed record to the alternate list. Every new row
' is also appended as a separator-joined text line to one of two files under the startup path. The
' run ends early on a stop request, on a missing page marker, or on a marker found in a result.
' After each line, the From box records progress.
Imports System.IO
Imports System.Management
Imports System.Web
Imports Newtonsoft.Json.Linq

Namespace normeTix
Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' startIndex is 1-based, so a value of 1 starts at _lines(0); pageMarker and parseKey choose
    ''' the strings used for the page check and for field parsing.
    ''' </summary>
    Private Sub ProcessRankings(ByRef startIndex As Integer, Optional ByVal pageMarker As Integer = 33958, Optional ByVal parseKey As Integer = 2506)
        Dim i As Integer
        Dim pageSource As String
        Dim area As String
        Dim result As String
        Dim retry As Byte
        Dim matchCount As Byte
        Dim items As String()
        Dim j As Byte
        Dim rankItem As Object
        Dim rankLine As String
        Dim rankWriter As StreamWriter
        Dim fields As String()
        Dim altItem As Object
        Dim altLine As String
        Dim altWriter As StreamWriter
        Dim subCount As Byte
        Dim k As Byte
        Dim m As Byte

        For i = startIndex - 1 To _lines.Length - 1
            ProcessEvents()
            ' And binds tighter than Or: the run stops if StopRequested is set, or if the start button
            ' is disabled while _isBusy is false.
            If AppSettings.BindingOptions.StopRequested Or Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy Then
                EnableControls()
                Exit Sub
            End If
            ' The status shows the 1-based line position against the total, e.g. line index 4 of
            ' 20 lines shows 5 and 20.
            SetItemText(GetStatusLabel(Me), ResolveFromIndex(35156) & CStr(i + 1) & ResolveFromIndex(35170) & CStr(_lines.Length))
            pageSource = GetPageSource(_browser)
            ' The page must contain the marker resolved from pageMarker; otherwise the window is
            ' restored and brought to the front for the message, and the whole run ends rather
            ' than skipping the line.
            If InStr(pageSource, ResolveFromIndex(pageMarker), CompareMethod.Binary) = 0 Then
                EnableControls()
                Me.WindowState = FormWindowState.Normal
                Me.TopMost = True
                MsgBox(ResolveFromIndex(35950), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                Me.TopMost = False
                Exit Sub
            End If
            ' A line that is empty once a resolved substring is removed is not searched, but it
            ' still waits the configured INI delay.
            If Trim(Replace(_lines(i), ResolveFromIndex(2590), "", 1, -1, CompareMethod.Binary)) = "" Then
                Pause(CInt(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(36008), ResolveFromIndex(36022), AppSettings.BindingOptions.ConfigFilePath)))
            Else
                ' The city combo's text is used when it is non-empty; otherwise the province
                ' combo's text is used.
                area = CStr(IIf(GetComboText(GetCityComboBox(Me)) = "", GetComboText(GetProComboBox(Me)), GetComboText(GetCityComboBox(Me))))
                RunBrowserScript(_browser, ResolveFromIndex(36034))
                RunBrowserScript(_browser, ResolveFromIndex(36120) & area & ResolveFromIndex(36152))
                RunBrowserScript(_browser, ResolveFromIndex(36200))
                RunBrowserScript(_browser, ResolveFromIndex(36296))
                _isClosing = False
                ' The scripts run in a fixed order: setup, area, two further steps, then the
                ' trimmed search line, followed by the configured delay.
                RunBrowserScript(_browser, ResolveFromIndex(36366) & Trim(_lines(i)) & ResolveFromIndex(36458))
                Pause(CInt(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(36008), ResolveFromIndex(36022), AppSettings.BindingOptions.ConfigFilePath)))
                result = Nothing
                retry = 0
                ' Polls for the result: the first evaluation plus up to ten retries one second
                ' apart, so about ten seconds of waiting, before giving up on this line.
                Do
                    ProcessEvents()
                    If AppSettings.BindingOptions.StopRequested Then
                        Exit Sub
                    End If
                    Try
                        ' Script errors are swallowed, so a failed evaluation counts the same as
                        ' an empty result and is simply retried.
                        result = CStr(EvaluateBrowserScript(_browser, ResolveFromIndex(36532)))
                    Catch ex As Exception
                    End Try
                    ' For strings, comparison with Nothing treats Nothing as "", so an empty
                    ' result string also keeps the loop polling.
                    If result <> Nothing Then
                        Exit Do
                    End If
                    If retry >= 10 Then
                        StopBrowser(_browser)
                        ' Continue For skips the rest of this line, including the From box update,
                        ' and moves on to the next line.
                        Continue For
                    End If
                    retry += 1
                    Pause(1000)
                Loop
                If result <> Nothing Then
                    ' A result containing this marker ends the whole run with a message instead of
                    ' being parsed.
                    If InStr(result, ResolveFromIndex(36640), CompareMethod.Binary) > 0 Then
                        EnableControls()
                        Me.WindowState = FormWindowState.Normal
                        Me.TopMost = True
                        MsgBox(ResolveFromIndex(36656), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                        Me.TopMost = False
                        Exit Sub
                    End If
                    ' The count is stored in a Byte, so more than 255 occurrences raises an
                    ' OverflowException.
                    matchCount = CByte(CountOccurrences(result, ResolveFromIndex(36736)))
                    If matchCount = 0 Then
                        ' Lines with no matches are collected in the no-rank box, joined by the
                        ' resolved separator, with no leading separator on the first entry.
                        If Trim(GetTextBoxText(GetNoRankTextBox(Me))) = "" Then
                            SetTextBoxText(GetNoRankTextBox(Me), Trim(_lines(i)))
                        Else
                            SetTextBoxText(GetNoRankTextBox(Me), GetTextBoxText(GetNoRankTextBox(Me)) & ResolveFromIndex(3360) & Trim(_lines(i)))
                        End If
                    Else
                        If matchCount = 1 Then
                            ' With a single match, the separator is appended before splitting, so
                            ' Split yields the item plus an empty trailing element that the blank
                            ' check below skips.
                            items = Split(ExtractBetween(result, ResolveFromIndex(36736), ResolveFromIndex(36818), "") & ResolveFromIndex(3940), ResolveFromIndex(3940), -1, CompareMethod.Binary)
                        Else
                            items = Split(ExtractBetween(result, ResolveFromIndex(36736), ResolveFromIndex(36818), ResolveFromIndex(3940)), ResolveFromIndex(3940), -1, CompareMethod.Binary)
                        End If
                        AddListItem(GetListItems(GetRankList(Me)), Trim(_lines(i)))
                        ' j is a Byte, so the item index also stands for the 1-based position
                        ' written below as j + 1; a blank element still takes up a position
                        ' number.
                        For j = 0 To items.Length - 1
                            ProcessEvents()
                            If Trim(items(j)) <> "" Then
                                ' The start and end delimiters are added back around the item so
                                ' that ParseRecordFields sees a whole record; at least six fields
                                ' (indexes 0 to 5) are needed.
                                items(j) = ResolveFromIndex(36736) & items(j) & ResolveFromIndex(36818)
                                fields = ParseRecordFields(items(j), ResolveFromIndex(parseKey))
                                ' Each match adds fields 4 and 0 to the last rank row, the one
                                ' added above for this line, so that row grows by two sub-items
                                ' per match.
                                AddSubItem(GetSubItems(GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)), fields(4))
                                AddSubItem(GetSubItems(GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)), fields(0))
                                ' Every match gets its own alternate row with seven sub-items, in
                                ' the order fields 4, 1, 2, position, 3, 0, 5.
                                AddListItem(GetListItems(GetAltList(Me)), Trim(_lines(i)))
                                altItem = GetListItemAt(GetListItems(GetAltList(Me)), GetListItemCount(GetListItems(GetAltList(Me))) - 1)
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(4))
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(1))
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(2))
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, j + 1)
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(3))
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(0))
                                CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35690), CallType.Method, fields(5))
                                ' The file line starts from the row's own text, and the loop
                                ' appends each sub-item from index 1 onward, each preceded by the
                                ' separator.
                                altLine = CStr(CallByName(altItem, ResolveFromIndex(35700), CallType.Get))
                                subCount = CByte(CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35712), CallType.Get))
                                For k = 1 To CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35712), CallType.Get) - 1
                                    ProcessEvents()
                                    altLine = CStr(altLine & ResolveFromIndex(35726) & CallByName(CallByName(altItem, ResolveFromIndex(35670), CallType.Get, k), ResolveFromIndex(35700), CallType.Get))
                                Next
                                ' The file is opened in append mode and closed after each line, so
                                ' rows from earlier runs are kept.
                                altWriter = New StreamWriter(GetStartupPath() & ResolveFromIndex(35732), True, GetDefaultEncoding())
                                WriteLineToWriter(altWriter, altLine)
                                CloseWriter(altWriter)
                            End If
                        Next
                        ' The rank row is written once per search line, after all its matches have
                        ' been added.
                        rankItem = GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)
                        rankLine = CStr(CallByName(rankItem, ResolveFromIndex(35700), CallType.Get))
                        For m = 1 To CallByName(CallByName(rankItem, ResolveFromIndex(35670), CallType.Get), ResolveFromIndex(35712), CallType.Get) - 1
                            ProcessEvents()
                            rankLine = CStr(rankLine & ResolveFromIndex(35726) & CallByName(CallByName(rankItem, ResolveFromIndex(35670), CallType.Get, m), ResolveFromIndex(35700), CallType.Get))
                        Next
                        rankWriter = New StreamWriter(GetStartupPath() & ResolveFromIndex(35768), True, GetDefaultEncoding())
                        WriteLineToWriter(rankWriter, rankLine)
                        CloseWriter(rankWriter)
                    End If
                End If
            End If
            ' Records the 1-based number of the line just finished; after the last line, the value
            ' is replaced with a resolved string.
            SetTextBoxText(GetFromTextBox(Me), CStr(i + 1))
            If i + 1 = _lines.Length Then
                SetTextBoxText(GetFromTextBox(Me), ResolveFromIndex(1530))
            End If
        Next
    End Sub
End Class
End Namespace
