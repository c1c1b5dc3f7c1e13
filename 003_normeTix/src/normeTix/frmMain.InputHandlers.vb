' Handles keyboard and button events on the main form: Ctrl+A selects all text in the keyword box,
' the from box accepts only digits and saves each change to the configuration file, the clear
' button empties the result lists and two files under the startup folder, and the export button
' builds a report. The handlers share no state beyond the form's controls and the _isBusy flag
' that is read when clearing.
Imports System.IO
Imports System.Text
Imports cwCaptchaRec
Imports cwCaptchaRec.vercode
Imports cwSPS_WebDriverLib
Imports cwSPS_SevUtilsLib
Imports OpenQA.Selenium
Imports System.IO.Compression

Namespace normeTix
Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' 全部选中数据
    ''' </summary>
    Private Sub HandleKeyDownSelectAll(ByVal a As Object, ByVal b As KeyEventArgs) Handles txtKw.KeyDown
        ' The equality test means Ctrl must be the only modifier held, so Ctrl+Shift+A does not
        ' match.
        Dim ctrl_a As Boolean = (GetKeyModifiers(b) = System.Windows.Forms.Keys.Control) And (GetKeyCode(b) = System.Windows.Forms.Keys.A)
        If ctrl_a Then
            SelectAllText(GetKwTextBox(Me))
        End If
    End Sub

    Private Sub HandleKeyPressSuppress(ByVal a As Object, ByVal b As KeyPressEventArgs) Handles txtFrom.KeyPress
        ' Only characters accepted by IsDigitChar and Backspace get through. Marking any other key
        ' as handled stops it from reaching the text box.
        Dim isAllowed As Boolean = IsDigitChar(GetKeyChar(b)) Or GetKeyChar(b) = ControlChars.Back
        If Not isAllowed Then
            SetKeyHandled(b, True)
        Else
            SetKeyHandled(b, False)
        End If
    End Sub

    Private Sub txtFrom_TextChanged(ByVal a As Object, ByVal b As EventArgs) Handles txtFrom.TextChanged
        ' This runs on every text change, so each keystroke rewrites the stored setting with the
        ' trimmed text.
        WriteIni(ResolveFromIndex(1164), ResolveFromIndex(2478), TrimText(GetTextBoxText(GetFromTextBox(Me))), AppSettings.BindingOptions.ConfigFilePath)
    End Sub

    Private Sub btnClearResult_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnClearResult.Click
        Dim sw As System.IO.StreamWriter
        Dim writer As System.IO.StreamWriter
        ' Confirmation is asked only when no run is in progress. While busy, clearing goes ahead
        ' without asking.
        If Not _isBusy Then
            If ShowMessage(ResolveFromIndex(39466), MsgBoxStyle.YesNo, ResolveFromIndex(500)) = MsgBoxResult.No Then
                Return
            End If
        End If
        ClearListItems(GetListItems(GetRankList(Me)))
        ClearListItems(GetListItems(GetAltList(Me)))
        ClearListItems(GetListItems(GetRankCount(Me)))
        ' Passing False overwrites the file instead of appending, so it ends up holding one empty
        ' line rather than being deleted. The second file below is reset the same way.
        sw = New StreamWriter(ConcatStrings(GetStartupPath(), ResolveFromIndex(35768)), False, GetDefaultEncoding())
        WriteLineToWriter(sw, "")
        sw.Close()
        writer = New StreamWriter(ConcatStrings(GetStartupPath(), ResolveFromIndex(35732)), False, GetDefaultEncoding())
        WriteLineToWriter(writer, "")
        writer.Close()
        SetTextBoxText(GetNoRankTextBox(Me), "")
    End Sub

    Private Sub btnExp_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnExp.Click
        Try
            GenerateReport()
        Catch ex As Exception
            ShowMessage(ResolveFromIndex(39534), MsgBoxStyle.OkOnly, ResolveFromIndex(34594))
        End Try
    End Sub

End Class
End Namespace
