' Reads and writes a whole text file in one call each. A byte flag picks the encoding: 0 means the
' system default encoding, any other value means UTF-8. The path is taken as Object and converted
' to a string when the File method is called.
Imports System.IO
Imports System.Text

Namespace ListViewFileTools
    Module ListViewExporter
        Public Function ReadTextFile(ByVal str_Pam_fpath As Object, Optional ByVal str_Pam_iseven As Byte = 0) As String
            'fpath文件路径,str_Pam_iseven编码 0=系统默认编码,其他=utf-8.
            If str_Pam_iseven = 0 Then
                Return File.ReadAllText(str_Pam_fpath, Encoding.Default)
            Else
                Return File.ReadAllText(str_Pam_fpath, Encoding.UTF8)
            End If
        End Function

        Public Sub WriteTextFile(ByVal str_Pam_fpath As Object, ByVal text As String, Optional ByVal append As Boolean = False, Optional ByVal str_Pam_iseven As Byte = 0)
            'The encoding flag is that of ReadTextFile: 0=系统默认编码,其他=utf-8.
            Dim enc As Encoding = If(str_Pam_iseven = 0, Encoding.Default, Encoding.UTF8)
            ' In append mode the text is added to the end of the file, and a missing file is
            ' created; otherwise any existing file is replaced.
            If append Then
                File.AppendAllText(str_Pam_fpath, text, enc)
            Else
                File.WriteAllText(str_Pam_fpath, text, enc)
            End If
        End Sub
    End Module
End Namespace
