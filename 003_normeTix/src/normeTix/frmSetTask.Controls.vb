' Builds a queue of task rows for a ListView from the form's combo-box selections and a typed
' repeat count. A KeyPress handler keeps the repeat-count box to digits and backspace, and
' FillTaskList relies on that when it converts the box to an integer. FillTaskList adds the rows
' and then calls RefreshTaskList.
Namespace normeTix
Partial Class frmSetTask
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbPro As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Each row has a 1-based sequence number as its text, then five subitems in this order:
    ''' device, search, keyword type, pro and city.
    ''' </summary>
    Friend WithEvents lstTask As System.Windows.Forms.ListView
    Friend WithEvents colFT As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSD As System.Windows.Forms.ColumnHeader
    Friend WithEvents colKw As System.Windows.Forms.ColumnHeader
    Friend WithEvents colBR As System.Windows.Forms.ColumnHeader
    Friend WithEvents colGP As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents colMx As System.Windows.Forms.ColumnHeader

    ''' <summary>
    ''' Setting e.Handled to True drops the key, so only digits and backspace reach txtNum.
    ''' </summary>
    Private Sub HandleNumberKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNum.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub FillTaskList(sender As Object, e As EventArgs) Handles btnPiAdd.Click
        ' VB's And binds tighter than Or, so the city test is "list has cities And
        ' CountMatchingRows() = 0". Or and And do not short-circuit, so CountMatchingRows() always
        ' runs. An empty repeat count is refused here too.
        If cmbDevice.Text = "" Or cmbSearch.Text = "" Or cmbPro.Text = "" Or cmbCity.Items.Count > 0 And CountMatchingRows() = 0 Or cmbKwType.Text = "" Or txtNum.Text = "" Then
            ' When any check fails, a blank message box is shown and no rows are added.
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Return
        End If
        ' A count of 0 skips both loops, so no rows are added, but RefreshTaskList still runs.
        Dim num As Integer = CInt(txtNum.Text)
        If cmbCity.Items.Count = 0 Then
            For i As Integer = 1 To num
                ' DoEvents keeps the form responsive while a large count adds many rows.
                Application.DoEvents()
                ' Numbering continues from the current row count, so with 3 rows already present
                ' and num=2, the new rows are "4" and "5".
                lstTask.Items.Add(CStr(lstTask.Items.Count + 1))
                Dim item As ListViewItem = lstTask.Items(lstTask.Items.Count - 1)
                item.SubItems.Add(cmbDevice.Text)
                item.SubItems.Add(cmbSearch.Text)
                item.SubItems.Add(cmbKwType.Text)
                item.SubItems.Add(cmbPro.Text)
                ' The empty city column keeps these rows the same width as rows that have a city.
                item.SubItems.Add("")
            Next
        Else
            ' Cities repeat inside each pass, so with num=2 and cities A and B checked, the order
            ' is A, B, A, B.
            For n As Integer = 1 To num
                Application.DoEvents()
                For i As Integer = 0 To cmbCity.Items.Count - 1
                    Application.DoEvents()
                    If cmbCity.GetItemChecked(i) Then
                        lstTask.Items.Add(CStr(lstTask.Items.Count + 1))
                        Dim cityItem As ListViewItem = lstTask.Items(lstTask.Items.Count - 1)
                        cityItem.SubItems.Add(cmbDevice.Text)
                        cityItem.SubItems.Add(cmbSearch.Text)
                        cityItem.SubItems.Add(cmbKwType.Text)
                        cityItem.SubItems.Add(cmbPro.Text)
                        cityItem.SubItems.Add(cmbCity.GetItemText(cmbCity.Items(i)))
                    End If
                Next
            Next
        End If
        ' Runs once, after all rows have been added.
        RefreshTaskList()
    End Sub
End Class
End Namespace
