Imports Microsoft.Win32

Namespace RegistryAccess
    Module RegistryValueReader
        Public Function ReadRegistryValue(ByVal item1 As Object, ByVal item2 As Object, ByVal item4 As Object) As String
            Try
                Dim currentUserKey As RegistryKey = Registry.CurrentUser
                ' The key is opened writable so a missing value can be stored below.
                Dim subKey As RegistryKey = currentUserKey.OpenSubKey(item1, True)
                If subKey Is Nothing Then
                    ' A new key gets no value on this call. The default is written on the next
                    ' call.
                    currentUserKey.CreateSubKey(item1).Close()
                    Return item4
                End If
                Dim valueNames As String() = subKey.GetValueNames()
                Dim found As Boolean = False
                For Each valueName As String In valueNames
                    ' Pending UI messages run while the names are scanned.
                    Application.DoEvents()
                    If valueName = CStr(item2) Then
                        found = True
                    End If
                Next
                If Not found Then
                    ' Only a missing value is written, so later calls keep user edits.
                    subKey.SetValue(item2, item4, RegistryValueKind.String)
                End If
                Dim strValue As String = subKey.GetValue(item2).ToString.Trim()
                currentUserKey.Close()
                subKey.Close()
                ' A blank value returns the default but stays stored.
                If strValue = "" Then
                    Return item4
                Else
                    Return strValue
                End If
            Catch ex As Exception
                ' Any failure, such as denied access, returns the default.
                Return item4
            End Try
        End Function

        Public Sub WriteRegistryValue(ByVal item1 As Object, ByVal item2 As Object, ByVal value As Object)
            Registry.CurrentUser.CreateSubKey(item1).SetValue(item2, value, RegistryValueKind.String)
        End Sub
    End Module
End Namespace
