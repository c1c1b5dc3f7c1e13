' Reads and writes string values under subkeys of HKEY_CURRENT_USER. A read also creates what is
' missing: if the subkey is absent, it is created empty and the default is returned. If the value
' is absent, the default is stored first and then read back, so the first read seeds the registry.
' Any exception during a read returns the default instead of propagating.
Imports Microsoft.Win32

Namespace RegistryAccess
    Module RegistryValueReader
        Public Function ReadRegistryValue(ByVal keyName As Object, ByVal valueName As Object, ByVal defaultValue As Object) As String
            Try
                Dim currentUserKey As RegistryKey = Registry.CurrentUser
                Dim subKey As RegistryKey = currentUserKey.OpenSubKey(keyName, True)
                If subKey Is Nothing Then
                    currentUserKey.CreateSubKey(keyName).Close()
                    Return defaultValue
                End If
                Dim valueNames As String() = subKey.GetValueNames()
                Dim found As Boolean = False
                ' The loop checks every name and does not stop at a match; DoEvents lets queued UI
                ' messages run while it does.
                For Each name As String In valueNames
                    Application.DoEvents()
                    If name = CStr(valueName) Then
                        found = True
                    End If
                Next
                If Not found Then
                    subKey.SetValue(valueName, defaultValue, RegistryValueKind.String)
                End If
                Dim strValue As String = subKey.GetValue(valueName).ToString.Trim()
                currentUserKey.Close()
                subKey.Close()
                ' A stored value that is empty, or only whitespace before trimming, also gives the
                ' default.
                If strValue = "" Then
                    Return defaultValue
                Else
                    Return strValue
                End If
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        Public Sub WriteRegistryValue(ByVal keyName As Object, ByVal valueName As Object, ByVal value As Object)
            Registry.CurrentUser.CreateSubKey(keyName).SetValue(valueName, value, RegistryValueKind.String)
        End Sub
    End Module
End Namespace
