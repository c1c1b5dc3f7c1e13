Namespace IniFileInterop
    ''' <summary>
    ''' Reads and writes key=value entries in INI-style text files by loading the whole file as a
    ''' list of lines in the system default code page, finding the wanted key, and for writes saving
    ''' all lines back. Reads and writes both go through ReadLines and FindKey, so key lookup in
    ''' both is case-insensitive and ignores surrounding whitespace. ReadIni only forwards to
    ''' ReadIniValue.
    ''' </summary>
    Module IniFileNative
        ''' <summary>
        ''' These are the ANSI variants, so strings pass through the system code page.
        ''' </summary>
        Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        ''' <summary>
        ''' Reads a key of a section; a missing file, section or key gives the default.
        ''' </summary>
        Public Function ReadIniValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal path As String) As String
            Dim lines As List(Of String) = ReadLines(path)
            Dim index As Integer = FindKey(lines, section, key)
            If index < 0 Then Return defaultValue
            ' The value is everything after the first "=", trimmed, so the line "Port = 80=x" read
            ' for key "Port" gives "80=x".
            Return lines(index).Substring(lines(index).IndexOf("=") + 1).Trim()
        End Function

        Public Function ReadIni(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal path As String) As String
            Return ReadIniValue(section, key, defaultValue, path)
        End Function

        ''' <summary>
        ''' Writes a key of a section, replacing its value or adding the key (and the section).
        ''' </summary>
        Public Sub WriteIni(ByVal section As String, ByVal key As String, ByVal value As String, ByVal path As String)
            Dim lines As List(Of String) = ReadLines(path)
            Dim index As Integer = FindKey(lines, section, key)
            If index >= 0 Then
                ' The whole line is replaced, so the original spacing and key casing give way to
                ' the caller's key, as in "key=value".
                lines(index) = key & "=" & value
            Else
                ' This header match compares exactly and is case-sensitive, unlike FindKey. An
                ' existing "[main]" is not matched for section "Main", and a new "[Main]" section
                ' is added at the end.
                Dim start As Integer = lines.FindIndex(Function(l) l.Trim() = "[" & section & "]")
                If start < 0 Then
                    lines.Add("[" & section & "]")
                    lines.Add(key & "=" & value)
                Else
                    Dim last As Integer = start
                    ' Stops before the next header line or at the end of the list, so the new key
                    ' goes after the section's last line, even if that line is blank.
                    While last + 1 < lines.Count AndAlso Not lines(last + 1).Trim().StartsWith("[")
                        last += 1
                    End While
                    lines.Insert(last + 1, key & "=" & value)
                End If
            End If
            ' Writes the full list back in the same encoding ReadLines uses, and creates the file
            ' if it was missing.
            IO.File.WriteAllLines(path, lines, Text.Encoding.Default)
        End Sub

        Private Function ReadLines(ByVal path As String) As List(Of String)
            ' A missing file gives an empty list, so reads return the default and writes start a
            ' new file.
            If Not IO.File.Exists(path) Then Return New List(Of String)
            Return New List(Of String)(IO.File.ReadAllLines(path, Text.Encoding.Default))
        End Function

        Private Function FindKey(ByVal lines As List(Of String), ByVal section As String, ByVal key As String) As Integer
            Dim inSection As Boolean = False
            For i As Integer = 0 To lines.Count - 1
                Dim line As String = lines(i).Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    ' Every header resets the flag. Repeated sections are all searched, and the
                    ' first matching key wins.
                    inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso line.IndexOf("=") > 0 AndAlso String.Equals(line.Substring(0, line.IndexOf("=")).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
            Return -1
        End Function
    End Module
End Namespace
