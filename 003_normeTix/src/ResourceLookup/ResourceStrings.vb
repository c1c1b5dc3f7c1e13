Imports System.IO
Imports System.Text.RegularExpressions

Namespace ResourceLookup
    ''' <summary>
    ''' The program's string table, read once from normeTix.strings beside the program:
    ''' one entry a line, id TAB text, with \n, \r, \t and \\ escapes. An id not in the file gives "".
    ''' </summary>
    Public Class ResourceStrings
        Private Shared table As Dictionary(Of Integer, String)

        Public Shared Function GetString(ByVal id As Integer) As String
            If table Is Nothing Then
                Dim loaded As New Dictionary(Of Integer, String)
                Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ResourceStrings).Assembly.Location), "normeTix.strings")
                If File.Exists(path) Then
                    For Each line As String In File.ReadAllLines(path, System.Text.Encoding.UTF8)
                        Dim tab As Integer = line.IndexOf(vbTab)
                        Dim key As Integer
                        If tab > 0 AndAlso Integer.TryParse(line.Substring(0, tab), key) Then
                            loaded(key) = Regex.Replace(line.Substring(tab + 1), "\\([nrt\\])", Function(m) If(m.Groups(1).Value = "n", vbLf, If(m.Groups(1).Value = "r", vbCr, If(m.Groups(1).Value = "t", vbTab, "\"))))
                        End If
                    Next
                End If
                table = loaded
            End If
            Dim value As String = Nothing
            Return If(table.TryGetValue(id, value), value, "")
        End Function
    End Class
End Namespace
