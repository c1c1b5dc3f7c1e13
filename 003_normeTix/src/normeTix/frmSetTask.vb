' Fills a task-setup form from saved settings and lets the user reorder its task list. When the
' form loads, saved task records from the registry become rows in lstTask, and keyword types fill
' cmbKwType, with the last choice read back from the INI file. On first paint, the from and to
' boxes are filled from one registry value and txtJg from the INI file. MoveSelectedUp shifts the
' selected rows of a list view up by one place.
Namespace normeTix
    Partial Public Class frmSetTask
        Inherits System.Windows.Forms.Form

        Friend WithEvents cmbCity As UserControlDLL.ComCheckBoxList
        Friend WithEvents Label9 As System.Windows.Forms.Label
        Friend WithEvents txtJg As System.Windows.Forms.TextBox
        Friend WithEvents btnPiAdd As System.Windows.Forms.Button
        Friend WithEvents Label11 As System.Windows.Forms.Label
        Friend WithEvents txtNum As System.Windows.Forms.TextBox
        Friend WithEvents Label10 As System.Windows.Forms.Label
        Friend WithEvents cmbKwType As System.Windows.Forms.ComboBox

        Private Sub HandleInvalidated(sender As System.Object, e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
            ' Read once, when the window opens, so a later repaint does not overwrite the boxes.
            RemoveHandler Me.Invalidated, AddressOf HandleInvalidated
            Dim str As String = ReadRegistryValue(GetResourceString(44830), GetResourceString(44922), GetResourceString(44938))
            ' The stored value must hold at least two parts split by the separator: the first
            ' fills txtFrom and the second fills txtTo.
            Dim t() As String = Split(str, GetResourceString(44948))

            txtFrom.Text = t(0)
            txtTo.Text = t(1)
            txtJg.Text = ReadIni(GetResourceString(1164), GetResourceString(45082), GetResourceString(45094), AppSettings.BindingOptions.ConfigFilePath)
        End Sub

        Private Sub HandleFormLoad(sender As System.Object, e As System.EventArgs) Handles Me.Load
            Dim str As String = ReadRegistryValue(GetResourceString(44694), GetResourceString(44780), "")

            ' An empty registry value means no tasks were saved, so the list stays empty.
            Dim needDo As Boolean = (str <> "")

            If needDo Then
                ' Each record must split into at least six columns. Column 0 becomes the row text
                ' and columns 1 to 5 become sub-items, with a marker string removed from the last
                ' one.
                Dim t() As String = Split(str, GetResourceString(44820))

                For i As Integer = 0 To t.Length - 1
                    ' Yields to the message loop on each record so the window stays responsive
                    ' while a long list loads.
                    Application.DoEvents()
                    Dim columns() As String = Split(t(i), GetResourceString(35726))
                    lstTask.Items.Add(columns(0))
                    lstTask.Items(lstTask.Items.Count - 1).SubItems.Add(columns(1))
                    lstTask.Items(lstTask.Items.Count - 1).SubItems.Add(columns(2))
                    lstTask.Items(lstTask.Items.Count - 1).SubItems.Add(columns(3))
                    lstTask.Items(lstTask.Items.Count - 1).SubItems.Add(columns(4))
                    lstTask.Items(lstTask.Items.Count - 1).SubItems.Add(Replace(columns(5), GetResourceString(45072), ""))
                Next
            End If

            Dim kwTypes As String = ReadRegistryValue(GetResourceString(41728), GetResourceString(41798), "")

            Dim hasTypes As Boolean = (kwTypes <> "")

            ' With no saved types, this early return also skips restoring the saved cmbKwType
            ' choice.
            If Not hasTypes Then
                Exit Sub
            End If

            Dim types() As String = Split(kwTypes, GetResourceString(3940))

            For i As Integer = 0 To types.Length - 1
                Application.DoEvents()
                cmbKwType.Items.Add(types(i))
            Next

            Dim page As String = ReadIni(GetResourceString(1164), GetResourceString(41810), "", AppSettings.BindingOptions.ConfigFilePath)

            ' The saved choice is applied only when it is not empty, so cmbKwType otherwise keeps
            ' no selection.
            If page <> "" Then
                cmbKwType.Text = page
            End If
        End Sub

        ''' <summary>
        ''' Moves the selection up one place only if the first selected row is not at the top. Rows
        ''' at indexes 2 and 3 move to 1 and 2, keeping their order, while a selection that starts
        ''' at index 0 does not move.
        ''' </summary>
        Private Sub MoveSelectedUp(lst As ListView)
            Dim noSelection As Boolean = (lst.SelectedItems.Count = 0)

            If noSelection Then
                Exit Sub
            End If

            ' Suspends redraw so the remove and insert steps do not flicker. The matching
            ' EndUpdate runs on both paths.
            lst.BeginUpdate()

            Dim canMove As Boolean = (lst.SelectedItems(0).Index > 0)

            If canMove Then
                For Each item As ListViewItem In lst.SelectedItems
                    Dim moved As ListViewItem = item
                    Dim index As Integer = item.Index
                    lst.Items.RemoveAt(index)
                    lst.Items.Insert(index - 1, moved)
                Next
            End If

            lst.EndUpdate()

            ' Focuses the moved row and scrolls it into view so the keyboard and display follow
            ' it.
            If lst.Items.Count > 0 AndAlso lst.SelectedItems.Count > 0 Then
                lst.Focus()
                lst.SelectedItems(0).Focused = True
                lst.SelectedItems(0).EnsureVisible()
            End If
        End Sub

    End Class
End Namespace
