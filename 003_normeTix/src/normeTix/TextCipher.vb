Imports ConfigClient.ConfigLoader
Imports ResourceLookup

Namespace normeTix
Public Class TextCipher
    ''' <summary>
    ''' The key text is loaded once, when the class is first used; its UTF-16 bytes serve as both
    ''' DES key and IV, and DES takes 8 bytes, so the text must be four characters long.
    ''' </summary>
    Private Shared keyText As String = CStr(GetResourceObject(60192))
    ''' <summary>
    ''' DES加密
    ''' </summary>
    ''' <param name="str">要加密的字符串</param>
    ''' <returns>加密后的字符串</returns>
    Public Shared Function Encrypt(ByVal str As String) As String
        Dim rijndaelProvider As New Security.Cryptography.DESCryptoServiceProvider
        Dim key As Byte() = Text.Encoding.Unicode.GetBytes(keyText)
        Dim inputByterray() As Byte
        inputByterray = Text.Encoding.Unicode.GetBytes(str)
        Dim mStream As New IO.MemoryStream()
        Dim cStream As New Security.Cryptography.CryptoStream(mStream, rijndaelProvider.CreateEncryptor(key, key), Security.Cryptography.CryptoStreamMode.Write)
        cStream.Write(inputByterray, 0, inputByterray.Length)
        ' FlushFinalBlock writes the padded last block; without it the memory stream would lack
        ' the final bytes, e.g. 3 characters give 6 bytes, padded to one 8-byte block, which
        ' becomes 12 Base64 characters.
        cStream.FlushFinalBlock()
        Encrypt = Convert.ToBase64String(mStream.ToArray())
    End Function

    ''' <summary>
    ''' DES解密
    ''' </summary>
    ''' <param name="str">要解密的字符串</param>
    ''' <returns>解密后的字符串</returns>
    Public Shared Function Decrypt(ByVal str As String) As String
        ' Blank or whitespace-only input returns an empty string without decrypting; text that is
        ' not valid Base64 throws to the caller.
        If Trim(str) = "" Then
            Decrypt = ""
        Else
            Dim rijndaelProvider As New Security.Cryptography.DESCryptoServiceProvider
            Dim key As Byte() = Text.Encoding.Unicode.GetBytes(keyText)
            Dim inputByterray() As Byte
            inputByterray = Convert.FromBase64String(str)
            Dim mStream As New IO.MemoryStream
            Dim cStream As New Security.Cryptography.CryptoStream(mStream, rijndaelProvider.CreateDecryptor(key, key), Security.Cryptography.CryptoStreamMode.Write)
            cStream.Write(inputByterray, 0, inputByterray.Length)
            cStream.FlushFinalBlock()
            ' The bytes are decoded as UTF-16, matching the encoding Encrypt used.
            Decrypt = Text.Encoding.Unicode.GetString(mStream.ToArray)
        End If
    End Function

    Friend Shared Function GetResourceObject(ByVal id As Integer) As Object
        Return ResourceStrings.GetString(id)
    End Function
End Class
End Namespace
