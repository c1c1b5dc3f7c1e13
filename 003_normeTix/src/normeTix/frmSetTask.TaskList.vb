' Lets the user reorder the task list view and saves the whole list to the registry after every
' reorder. The up and down buttons move the selection, then RenumberItems rewrites each row's
' first-column number and calls SaveTaskList, which flattens every row into one delimited string.
' Changing the search engine choice reloads provinces and may also set the device choice.
Imports System.Data.OleDb
Imports BaiduRank
Imports UserControlDLL
Imports System.Web
Imports Newtonsoft
Imports Newtonsoft.Json
Imports OpenQA.Selenium
Imports System.Linq.Enumerable
Imports System.Management
Imports BaiduRank.cwber
Imports OpenQA.Selenium.PhantomJS
Imports OpenQA.Selenium.Remote
Imports System.Data.SqlClient
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Html5
Namespace normeTix
Partial Public Class frmSetTask

    Private Sub MoveSelectedDown(ByVal mylistView As ListView)
        Dim mySelectedItem As Integer
        Dim mySelectedAtSubitem As Integer
        If mylistView.SelectedItems.Count = 0 Then   'If no item is selected, Exit Sub
            Exit Sub
        End If
        mylistView.BeginUpdate()
        ' The lowest selected row decides whether the block can move at all.
        mySelectedItem = mylistView.SelectedItems(mylistView.SelectedItems.Count - 1).Index
        If mySelectedItem < mylistView.Items.Count - 1 Then  ' if the last selected item is already at bottom, nothing moves
            ' Going from bottom to top means the lower selected row has already moved before the
            ' one above it takes its place. For example, with rows 2 and 3 selected in five rows,
            ' row 3 goes to 4 and then row 2 goes to 3.
            For i = mylistView.SelectedItems.Count - 1 To 0 Step -1
                Dim myItem As ListViewItem = mylistView.SelectedItems(i)
                mySelectedAtSubitem = myItem.Index
                mylistView.Items.RemoveAt(mySelectedAtSubitem)
                mylistView.Items.Insert(mySelectedAtSubitem + 1, myItem)
            Next
        End If
        mylistView.EndUpdate()
        If mylistView.Items.Count > 0 AndAlso mylistView.SelectedItems.Count > 0 Then
            mylistView.Focus()
            ' Focus and scrolling follow the last selected row, so the moved block stays in view.
            mylistView.SelectedItems(mylistView.SelectedItems.Count - 1).Focused = True
            mylistView.SelectedItems(mylistView.SelectedItems.Count - 1).EnsureVisible()
        End If

    End Sub

    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDown.Click
        MoveSelectedDown(lstTask)
        RenumberItems()
    End Sub

    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUp.Click
        MoveSelectedUp(lstTask)
        RenumberItems()
    End Sub

    ''' <summary>
    ''' The first column holds the 1-based position, so it is rewritten after every move and then
    ''' persisted.
    ''' </summary>
    Private Sub RenumberItems()
        For i = 0 To lstTask.Items.Count - 1
            Application.DoEvents()
            ' A delete handled inside DoEvents may have shortened the list and renumbered it.
            If i >= lstTask.Items.Count Then Exit For
            lstTask.Items(i).Text = (i + 1).ToString
        Next
        SaveTaskList()

    End Sub

    ''' <summary>
    ''' Each row joins its number and five sub-item texts with one resource separator, and rows are
    ''' joined with another.
    ''' </summary>
    Private Sub SaveTaskList()
        Dim taskText As String = ""

        If lstTask.Items.Count <> 0 Then
            For n As Integer = 0 To lstTask.Items.Count - 1
                Application.DoEvents()
                Dim taskItem As ListViewItem = lstTask.Items(n)
                If taskText = "" Then
                    ' An empty or blank sixth column is stored as a resource default text so the
                    ' field is never empty.
                    taskText = CStr(taskItem.Text & GetResourceString(35726) & taskItem.SubItems(1).Text & GetResourceString(35726) & taskItem.SubItems(2).Text & GetResourceString(35726) & taskItem.SubItems(3).Text & GetResourceString(35726) & taskItem.SubItems(4).Text & GetResourceString(35726) & IIf(Trim(taskItem.SubItems(5).Text) = "", GetResourceString(45072), taskItem.SubItems(5).Text))
                Else
                    taskText = CStr(taskText & GetResourceString(44820) & taskItem.Text & GetResourceString(35726) & taskItem.SubItems(1).Text & GetResourceString(35726) & taskItem.SubItems(2).Text & GetResourceString(35726) & taskItem.SubItems(3).Text & GetResourceString(35726) & taskItem.SubItems(4).Text & GetResourceString(35726) & IIf(Trim(taskItem.SubItems(5).Text) = "", GetResourceString(45072), taskItem.SubItems(5).Text))
                End If
            Next
        End If
        ' An empty list writes an empty string, which clears the saved list.
        WriteRegistryValue(GetResourceString(44694), GetResourceString(44780), taskText)

    End Sub

    Private Sub cmbSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSearch.SelectedIndexChanged
        LoadProvinces()
        ' For this one search choice, the device combo is also forced to a fixed resource value.
        If cmbSearch.Text = GetResourceString(2550) Then
            cmbDevice.Text = GetResourceString(2442)
        End If
    End Sub

End Class
End Namespace
