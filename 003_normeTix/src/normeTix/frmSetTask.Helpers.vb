Namespace normeTix
    ' frmSetTask's one-line proxies (what the obfuscator left as calls).
    Partial Public Class frmSetTask
        ''' <summary>Windows raises Invalidated once the handle is created, before Load, and the settings are read there; Mono does not, so it is raised here.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' Raised only after the base call, so the handle already exists when Invalidated
            ' handlers read the settings; the whole client rectangle is passed as the invalid
            ' area.
            OnInvalidated(New InvalidateEventArgs(ClientRectangle))
        End Sub

        Private Shared Function GetResourceString(ByVal id As Integer) As String
            ' LoadProvinces fetches every Case value and province entry through here on each call,
            ' so no string is cached on the form.
            Return ResourceLookup.ResourceStrings.GetString(id)
        End Function

        Private Shared Function GetCmbPro(ByVal f As frmSetTask) As ComboBox
            Return f.cmbPro
        End Function

        Private Shared Function GetCmbCity(ByVal f As frmSetTask) As UserControlDLL.ComCheckBoxList
            Return f.cmbCity
        End Function

        Private Shared Function GetCmbSearch(ByVal f As frmSetTask) As ComboBox
            Return f.cmbSearch
        End Function

        Private Shared Function GetCheckListItems(ByVal list As UserControlDLL.ComCheckBoxList) As CheckedListBox.ObjectCollection
            ' Returns the CheckedListBox collection, which derives from ListBox.ObjectCollection,
            ' so it can go straight to GetListBoxItemCount and ClearListBoxItems.
            Return list.Items
        End Function

        Private Shared Function GetListBoxItemCount(ByVal items As ListBox.ObjectCollection) As Integer
            Return items.Count
        End Function

        Private Shared Sub ClearListBoxItems(ByVal items As ListBox.ObjectCollection)
            ' LoadProvinces sets DataSource to Nothing before calling this, because a bound list
            ' rejects direct changes to its Items.
            items.Clear()
        End Sub

        Private Shared Sub SetCheckListItemSelected(ByVal list As UserControlDLL.ComCheckBoxList, ByVal index As Integer, ByVal value As Boolean)
            list.SetSelected(index, value)
        End Sub

        Private Shared Sub SetCheckListDataSource(ByVal list As UserControlDLL.ComCheckBoxList, ByVal source As Object)
            ' Passing Nothing drops any binding, which leaves Items free to be cleared.
            list.DataSource = source
        End Sub

        Private Shared Sub ProcessPendingEvents()
            ' Runs other queued events before returning, so handlers such as a second click can
            ' run in the middle of the caller's loop.
            Application.DoEvents()
        End Sub

        Private Shared Function ReadRegistryValue(ByVal section As Object, ByVal key As Object, ByVal defaultValue As Object) As String
            Return RegistryAccess.RegistryValueReader.ReadRegistryValue(section, key, defaultValue)
        End Function

        Private Shared Sub WriteRegistryValue(ByVal section As Object, ByVal key As Object, ByVal value As Object)
            RegistryAccess.RegistryValueReader.WriteRegistryValue(section, key, value)
        End Sub

        Private Shared Function ReadIni(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal path As String) As String
            Return IniFileInterop.IniFileNative.ReadIni(section, key, defaultValue, path)
        End Function

        Private Sub RefreshTaskList()
            ' FillTaskList calls this after adding rows, so the list is renumbered once every row
            ' is in place.
            RenumberItems()
        End Sub

        Private Sub UpdateTaskList()
            RenumberItems()
        End Sub
    End Class
End Namespace
