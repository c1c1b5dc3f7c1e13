' Handles the part of the task-setup form that builds the task list and edits the row range and
' interval boxes. The Add button turns the device, search, keyword-type and pro selections into
' rows of lstTask: one row per checked city, or a single row with a fixed resource text in the
' city column when the city list is empty. The From and To boxes accept only digits, store their
' combined text on every change, and are checked on key-up against the row count and each other.
' The interval box is also digit-only and writes its trimmed text to the configuration file on
' each change.
Namespace normeTix
Partial Public Class frmSetTask
    Inherits Form

    Private Sub FilterDigitKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFrom.KeyPress
        Select Case True
            ' Keys.Back is 8 and Keys.D0 to Keys.D9 are 48 to 57, matching the character codes of
            ' backspace and '0' to '9', so only these keys pass through unchanged.
            Case Asc(e.KeyChar) = Keys.Back

            Case Asc(e.KeyChar) >= Keys.D0 AndAlso Asc(e.KeyChar) <= Keys.D9

            Case Else
                ' Replacing the character with NullChar drops the keystroke, so pasted text is the
                ' only way a non-digit can reach the box.
                e.KeyChar = ControlChars.NullChar
        End Select
    End Sub

    Private Sub FilterNumericKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTo.KeyPress
        Select Case True
            Case Asc(e.KeyChar) = Keys.Back

            Case Asc(e.KeyChar) >= Keys.D0 AndAlso Asc(e.KeyChar) <= Keys.D9

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select
    End Sub

    Private Sub txtFrom_TextChanged(sender As Object, e As EventArgs) Handles txtFrom.TextChanged
        ' From and To are saved together as one value joined by a separator, so the same line runs
        ' in both TextChanged handlers to keep the stored pair current.
        WriteRegistryValue(GetResourceString(44830), GetResourceString(44922), Me.txtFrom.Text & GetResourceString(44948) & Me.txtTo.Text)
    End Sub
    Private Sub txtTo_TextChanged(sender As Object, e As EventArgs) Handles txtTo.TextChanged
        WriteRegistryValue(GetResourceString(44830), GetResourceString(44922), Me.txtFrom.Text & GetResourceString(44948) & Me.txtTo.Text)
    End Sub
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' And binds tighter than Or, so the city test means the list has cities but none is
        ' checked. Or does not short-circuit, so CountMatchingRows runs on every click.
        Dim isEmpty As Boolean = Me.cmbDevice.Text = "" Or Me.cmbSearch.Text = "" Or Me.cmbPro.Text = "" Or Me.cmbCity.Items.Count > 0 And CountMatchingRows() = 0 Or Me.cmbKwType.Text = ""
        If isEmpty Then
            MsgBox(GetResourceString(59584), MsgBoxStyle.OkOnly, GetResourceString(34594))
            Return
        End If

        If Me.cmbCity.Items.Count = 0 Then
            ' The row text is its 1-based position when added. With 3 rows already present the new
            ' row shows "4".
            Me.lstTask.Items.Add(CStr(Me.lstTask.Items.Count + 1))
            Dim y As ListViewItem = Me.lstTask.Items(Me.lstTask.Items.Count - 1)
            y.SubItems.Add(Me.cmbDevice.Text)
            y.SubItems.Add(Me.cmbSearch.Text)
            y.SubItems.Add(Me.cmbKwType.Text)
            y.SubItems.Add(Me.cmbPro.Text)
            y.SubItems.Add(GetResourceString(2634))
        Else
            ' Each checked city adds its own row with the same four selections, so checking 3
            ' cities adds 3 rows.
            For x As Integer = 0 To Me.cmbCity.Items.Count - 1
                Application.DoEvents()
                If Me.cmbCity.GetItemChecked(x) Then
                    Me.lstTask.Items.Add(CStr(Me.lstTask.Items.Count + 1))
                    Dim cityItem As ListViewItem = Me.lstTask.Items(Me.lstTask.Items.Count - 1)
                    cityItem.SubItems.Add(Me.cmbDevice.Text)
                    cityItem.SubItems.Add(Me.cmbSearch.Text)
                    cityItem.SubItems.Add(Me.cmbKwType.Text)
                    cityItem.SubItems.Add(Me.cmbPro.Text)
                    cityItem.SubItems.Add(Me.cmbCity.GetItemText(Me.cmbCity.Items(x)))
                End If
            Next
        End If
        UpdateTaskList()
    End Sub
    Private Function CountMatchingRows() As Integer
        If Me.cmbCity.Items.Count = 0 Then
            Return 0
        End If

        Dim checkedCount As Integer = 0
        For kn As Integer = 0 To Me.cmbCity.Items.Count - 1
            Application.DoEvents()
            If Me.cmbCity.GetItemChecked(kn) Then
                checkedCount += 1
            End If
        Next
        Return checkedCount
    End Function

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Only a Yes answer clears the list. Any other answer leaves the rows untouched.
        Dim confirmed As Boolean = MsgBox(GetResourceString(59598), MsgBoxStyle.YesNo, GetResourceString(500)) = MsgBoxResult.Yes
        If Not confirmed Then
            Return
        End If
        Me.lstTask.Items.Clear()
        UpdateTaskList()
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        Dim count As Integer = Me.lstTask.SelectedItems.Count
        Dim hasSelection As Boolean = count > 0
        If hasSelection = False Then
            MsgBox(GetResourceString(59638), MsgBoxStyle.OkOnly, GetResourceString(500))
            Return
        End If
        Dim confirmed As Boolean = MsgBox(GetResourceString(59612), MsgBoxStyle.YesNo, GetResourceString(500)) = MsgBoxResult.Yes
        If confirmed Then
            For Each selectedItem As ListViewItem In Me.lstTask.SelectedItems
                Application.DoEvents()
                selectedItem.Remove()
            Next
            ' Row numbers were fixed when each row was added, so deleting row 2 of 4 leaves 1, 3,
            ' 4 until this call renumbers them.
            RenumberItems()
        End If
    End Sub
    Private Sub RefreshSelection(sender As Object, e As EventArgs) Handles lstTask.MouseEnter
        ' Moving focus to the list when the pointer enters or presses on it sends the following
        ' keys and wheel input to the list.
        Me.lstTask.Focus()
    End Sub

    Private Sub HandleMouseSelect(sender As Object, e As MouseEventArgs) Handles lstTask.MouseDown
        Me.lstTask.Focus()
    End Sub

    Private Sub CheckStartIndex(sender As Object, e As KeyEventArgs) Handles txtFrom.KeyUp
        If Me.txtFrom.Text = GetResourceString(1180) Then
            Me.txtFrom.Text = GetResourceString(1530)
        End If
        ' Val reads an empty or overlong box without throwing; empty counts as 0.
        If Val(Me.txtFrom.Text) > Me.lstTask.Items.Count Then
            MsgBox(GetResourceString(59654), MsgBoxStyle.OkOnly, GetResourceString(500))
        End If
        ' Val reads an empty box as 0. With From "7" and To still empty, 7 > 0 shows the warning
        ' while typing.
        If Val(Me.txtFrom.Text) > Val(Me.txtTo.Text) Then
            MsgBox(GetResourceString(59672), MsgBoxStyle.OkOnly, GetResourceString(500))
        End If
    End Sub
    Private Sub HandleRankKeyUp(sender As Object, e As KeyEventArgs) Handles txtTo.KeyUp
        If Me.txtTo.Text = GetResourceString(1180) Then
            Me.txtTo.Text = GetResourceString(1530)
        End If
        ' Checks the same limits as the From box from the other side. Typing a To value above the
        ' row count or below From warns without changing the text.
        If Val(Me.txtTo.Text) > Me.lstTask.Items.Count Then
            MsgBox(GetResourceString(59654), MsgBoxStyle.OkOnly, GetResourceString(500))
        End If
        If Val(Me.txtTo.Text) < Val(Me.txtFrom.Text) Then
            MsgBox(GetResourceString(59700), MsgBoxStyle.OkOnly, GetResourceString(500))
        End If
    End Sub

    Private Sub SuppressInvalidKeys(sender As Object, e As KeyPressEventArgs) Handles txtJg.KeyPress
        ' Char.IsDigit also accepts non-ASCII decimal digits such as Arabic-Indic ones, which the
        ' From and To filters reject. Setting Handled drops the key instead of rewriting it.
        Dim flag As Boolean = Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back
        If flag Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SaveRunIndex(sender As Object, e As EventArgs) Handles txtJg.TextChanged
        ' Runs on every keystroke, so the file always holds the box's latest trimmed text,
        ' including an empty value.
        WriteIni(GetResourceString(1164), GetResourceString(45082), Trim(Me.txtJg.Text), AppSettings.BindingOptions.ConfigFilePath)
    End Sub

End Class
End Namespace
