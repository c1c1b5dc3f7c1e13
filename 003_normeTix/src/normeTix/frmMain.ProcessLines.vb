' Runs a browser-driven lookup for each entry in _lines, starting at a 1-based position, and
' records what comes back. For each non-blank line it fills in a region from the combo boxes, runs
' a fixed sequence of scripts in _browser, then polls a script until it returns text. The returned
' text is split into records, parsed into fields, shown in the rank and alt list views, and
' appended to two files under the startup path. The loop exits early on a stop request, a disabled
' start button, a missing page marker or a matching error marker in the result.
Namespace normeTix
    Partial Public Class frmMain
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' startLine is 1-based and is only read. pageMarker and parseKey are lookup numbers handed
        ''' to ResolveFromIndex, not raw values, so callers can swap the page check text and the
        ''' field parsing key.
        ''' </summary>
        Private Sub ProcessLines(ByRef startLine As Integer, Optional ByVal pageMarker As Integer = 33958, Optional ByVal parseKey As Integer = 2514)
            Dim firstIndex, lineIndex As Integer
            Dim pageSource, region, result As String
            Dim retry, resultCount As Byte
            Dim records() As String
            Dim recordIndex As Byte
            Dim rankItem As Object
            Dim rankLine As String
            Dim rankWriter As System.IO.StreamWriter
            Dim fields() As String
            Dim altItem As Object
            Dim altLine As String
            Dim altWriter As System.IO.StreamWriter
            Dim args() As Object
            Dim copyBack() As Boolean
            Dim altIndex, rankIndex As Byte

            firstIndex = startLine - 1
            ' If startLine is past the end of _lines the loop body never runs, so nothing is
            ' changed and the controls are not re-enabled here.
            For lineIndex = firstIndex To _lines.Length - 1
                ' Pumping events on each pass keeps the form responsive and lets a stop click or
                ' button change be seen by the check below.
                ProcessEvents()

                ' Or does not short-circuit, so both conditions are always evaluated. A disabled
                ' start button only ends the run when _isBusy is false.
                If AppSettings.BindingOptions.StopRequested Or (Not IsControlEnabled(GetStartButton(Me)) And Not _isBusy) Then
                    EnableControls()
                    Return
                End If

                ' The status shows a 1-based position and the total, e.g. lineIndex 4 of 10 lines
                ' shows 5 and 10.
                SetItemText(GetStatusLabel(Me), ConcatFourStrings(ResolveFromIndex(35156), IntToText(lineIndex + 1), ResolveFromIndex(35170), IntToText(_lines.Length)))

                pageSource = GetPageSource(_browser)
                ' FindSubstringIndex returns 0 when the text is absent. A page without the marker
                ' ends the run, and TopMost is switched on and off around the message so it
                ' appears in front.
                If FindSubstringIndex(pageSource, ResolveFromIndex(pageMarker), CompareMethod.Binary) = 0 Then
                    EnableControls()
                    SetWindowState(Me, FormWindowState.Normal)
                    SetTopMost(Me, True)
                    ShowMessage(ResolveFromIndex(35950), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                    SetTopMost(Me, False)
                    Return
                End If

                ' A line that is empty after removing the resolved text and trimming is not looked
                ' up. Only the configured delay from the INI file is applied, so blank lines still
                ' pace the run.
                If CompareStrings(TrimText(ReplaceText(_lines(lineIndex), ResolveFromIndex(2590), "", 1, -1, CompareMethod.Binary)), "", False) = 0 Then
                    Pause(ParseInt(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(36008), ResolveFromIndex(36022), AppSettings.BindingOptions.ConfigFilePath)))
                Else
                    ' The city combo wins when it has text; otherwise the pro combo text is used,
                    ' even if that is empty too.
                    region = ToText(SelectIf(CompareStrings(GetComboText(GetCityComboBox(Me)), "", False) = 0, GetComboText(GetProComboBox(Me)), GetComboText(GetCityComboBox(Me))))

                    RunBrowserScript(_browser, ResolveFromIndex(36034))
                    RunBrowserScript(_browser, ConcatThreeStrings(ResolveFromIndex(36120), region, ResolveFromIndex(36152)))
                    RunBrowserScript(_browser, ResolveFromIndex(36200))
                    RunBrowserScript(_browser, ResolveFromIndex(36844))
                    _isClosing = False
                    ' _isClosing is cleared just before the script carrying the trimmed line is
                    ' run, so any handler that sets it can only react to this submission.
                    RunBrowserScript(_browser, ConcatThreeStrings(ResolveFromIndex(36366), TrimText(_lines(lineIndex)), ResolveFromIndex(36458)))
                    Pause(ParseInt(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(36008), ResolveFromIndex(36022), AppSettings.BindingOptions.ConfigFilePath)))

                    result = Nothing
                    retry = 0
                    ' Polling: the script is evaluated once, then retried up to 10 more times with
                    ' a 1000 ms pause between tries, so about ten seconds at most. Exceptions are
                    ' swallowed and count as no result.
                    Do
                        ProcessEvents()
                        ' This Return skips EnableControls, unlike the other exits.
                        If AppSettings.BindingOptions.StopRequested Then Return

                        Try
                            result = ToText(EvaluateBrowserScript(_browser, ResolveFromIndex(36918)))
                        Catch ex As Exception
                        End Try

                        ' Comparing with Nothing treats an empty string the same as Nothing, so an
                        ' empty result also keeps polling.
                        If CompareStrings(result, Nothing, False) <> 0 Then Exit Do

                        ' After the 11th failed try the browser is stopped and Continue For moves
                        ' to the next line, which also skips the From box update at the end of the
                        ' loop.
                        If retry >= 10 Then
                            StopBrowser(_browser)
                            Continue For
                        End If

                        retry = CByte(retry + 1)
                        Pause(1000)
                    Loop

                    If CompareStrings(result, Nothing, False) <> 0 Then
                        ' A result containing the resolved error text ends the whole run with a
                        ' message rather than skipping the line.
                        If FindSubstringIndex(result, ResolveFromIndex(36640), CompareMethod.Binary) > 0 Then
                            EnableControls()
                            SetWindowState(Me, FormWindowState.Normal)
                            SetTopMost(Me, True)
                            ShowMessage(ResolveFromIndex(36656), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                            SetTopMost(Me, False)
                            Return
                        End If

                        ' The number of closing delimiters gives the record count. CByte throws an
                        ' OverflowException above 255.
                        resultCount = CByte(CountOccurrences(result, CStr(ResolveFromIndex(36818))))

                        ' Lines with no records are collected in the no-rank box: the first is
                        ' stored alone and later ones are joined with the resolved separator.
                        If resultCount = 0 Then
                            If CompareStrings(TrimText(GetTextBoxText(GetNoRankTextBox(Me))), "", False) = 0 Then
                                SetTextBoxText(GetNoRankTextBox(Me), TrimText(_lines(lineIndex)))
                            Else
                                SetTextBoxText(GetNoRankTextBox(Me), ConcatThreeStrings(GetTextBoxText(GetNoRankTextBox(Me)), ResolveFromIndex(3360), TrimText(_lines(lineIndex))))
                            End If
                        Else
                            ' With one record the separator is appended after extraction; with
                            ' several, ExtractBetween is given the separator as its fourth
                            ' argument. Either way the text is then split on that same separator,
                            ' and empty pieces are skipped below.
                            If resultCount = 1 Then
                                records = CType(SplitText(ConcatStrings(ExtractBetween(result, CStr(ResolveFromIndex(37018)), CStr(ResolveFromIndex(36818)), ""), ResolveFromIndex(3940)), ResolveFromIndex(3940), -1, CompareMethod.Binary), String())
                            Else
                                records = CType(SplitText(ExtractBetween(result, CStr(ResolveFromIndex(37018)), CStr(ResolveFromIndex(36818)), CStr(ResolveFromIndex(3940))), ResolveFromIndex(3940), -1, CompareMethod.Binary), String())
                            End If

                            ' One rank row is added per line that has records. Each record then
                            ' adds two subitems, fields(4) then fields(0), to this same last row.
                            AddListItem(GetListItems(GetRankList(Me)), TrimText(_lines(lineIndex)))

                            For recordIndex = 0 To records.Length - 1
                                ProcessEvents()

                                If CompareStrings(TrimText(records(recordIndex)), "", False) <> 0 Then
                                    ' The record is rewrapped with the resolved prefix and the
                                    ' closing delimiter before parsing. ParseRecordFields must
                                    ' return at least six elements, since indexes 0 to 5 are read.
                                    records(recordIndex) = ConcatThreeStrings(ResolveFromIndex(37060), records(recordIndex), ResolveFromIndex(36818))
                                    fields = ParseRecordFields(records(recordIndex), CStr(ResolveFromIndex(parseKey)))

                                    AddSubItem(GetSubItems(GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)), fields(4))
                                    AddSubItem(GetSubItems(GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)), fields(0))

                                    ' Unlike the rank list, the alt list gets one row per record,
                                    ' each headed by the trimmed line.
                                    AddListItem(GetListItems(GetAltList(Me)), TrimText(_lines(lineIndex)))
                                    altItem = GetListItemAt(GetListItems(GetAltList(Me)), GetListItemCount(GetListItems(GetAltList(Me))) - 1)

                                    args = New Object() {fields(4)}
                                    copyBack = New Boolean() {True}
                                    ' Late-bound calls pass their argument as if ByRef:
                                    ' copyBack(0) reports whether the callee wrote it back, and if
                                    ' so the field is updated. Values are added in the order 4, 1,
                                    ' 2, record number, 3, 0, 5, and the saved line keeps that
                                    ' order.
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(4) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    args = New Object() {fields(1)}
                                    copyBack = New Boolean() {True}
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(1) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    args = New Object() {fields(2)}
                                    copyBack = New Boolean() {True}
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(2) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    ' The record number is recordIndex + 1, so it is 1-based: the
                                    ' first record is 1.
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {recordIndex + 1}, Nothing, Nothing, Nothing, True)

                                    args = New Object() {fields(3)}
                                    copyBack = New Boolean() {True}
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(3) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    args = New Object() {fields(0)}
                                    copyBack = New Boolean() {True}
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(0) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    args = New Object() {fields(5)}
                                    copyBack = New Boolean() {True}
                                    LateCallMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), args, Nothing, Nothing, copyBack, True)
                                    If copyBack(0) Then fields(5) = CStr(ConvertToType(GetObjectValue(args(0)), GetType(String)))

                                    ' The saved line starts with the item's own text, then the
                                    ' loop adds members 1 to count-1, each after the resolved
                                    ' separator. Index 0 is left out, presumably because the
                                    ' leading text already covers it.
                                    altLine = ToText(LateGetMember(altItem, Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing))

                                    For altIndex = 1 To ToByteValue(SubtractValues(LateGetMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35712), New Object() {}, Nothing, Nothing, Nothing), 1))
                                        ProcessEvents()
                                        args = New Object() {altIndex}
                                        copyBack = New Boolean() {True}
                                        altLine = ToText(ConcatObjects(ConcatStrings(altLine, ResolveFromIndex(35726)), LateGetMember(LateGetMember(altItem, Nothing, ResolveFromIndex(35670), args, Nothing, Nothing, copyBack), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)))
                                        ' A write-back through the late-bound call can change the
                                        ' loop counter itself.
                                        If copyBack(0) Then altIndex = CByte(ConvertToType(GetObjectValue(args(0)), GetType(Byte)))
                                    Next

                                    ' True opens the file in append mode, so earlier runs are
                                    ' kept. The writer is opened and closed once per record.
                                    altWriter = New System.IO.StreamWriter(ConcatStrings(GetStartupPath(), ResolveFromIndex(35732)), True, CType(GetDefaultEncoding(), System.Text.Encoding))
                                    WriteLineToWriter(altWriter, altLine)
                                    CloseWriter(altWriter)
                                End If
                            Next

                            ' The rank row is written once per line, after all its records have
                            ' added their subitems, so it holds the line followed by two values
                            ' per record.
                            rankItem = GetListItemAt(GetListItems(GetRankList(Me)), GetListItemCount(GetListItems(GetRankList(Me))) - 1)
                            rankLine = ToText(LateGetMember(rankItem, Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing))

                            For rankIndex = 1 To ToByteValue(SubtractValues(LateGetMember(LateGetMember(rankItem, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35712), New Object() {}, Nothing, Nothing, Nothing), 1))
                                ProcessEvents()
                                args = New Object() {rankIndex}
                                copyBack = New Boolean() {True}
                                rankLine = ToText(ConcatObjects(ConcatStrings(rankLine, ResolveFromIndex(35726)), LateGetMember(LateGetMember(rankItem, Nothing, ResolveFromIndex(35670), args, Nothing, Nothing, copyBack), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)))
                                If copyBack(0) Then rankIndex = CByte(ConvertToType(GetObjectValue(args(0)), GetType(Byte)))
                            Next

                            rankWriter = New System.IO.StreamWriter(ConcatStrings(GetStartupPath(), ResolveFromIndex(35768)), True, CType(GetDefaultEncoding(), System.Text.Encoding))
                            WriteLineToWriter(rankWriter, rankLine)
                            CloseWriter(rankWriter)
                        End If
                    End If
                End If

                ' The From box shows the 1-based number of the line just handled, or the resolved
                ' text once the last line is reached.
                SetTextBoxText(GetFromTextBox(Me), IntToText(lineIndex + 1))
                If lineIndex + 1 = _lines.Length Then
                    SetTextBoxText(GetFromTextBox(Me), ResolveFromIndex(1530))
                End If
            Next
        End Sub

    End Class
End Namespace
