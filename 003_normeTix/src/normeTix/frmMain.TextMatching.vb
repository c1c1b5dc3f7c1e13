' Pulls a label out of an HTML or text fragment, and looks up a key for a search text in a list
' chosen by type. ExtractSection takes the prov-name span contents or cuts the cleaned text at a
' marker. FindMatchingKey returns the text before the first hyphen of the first matching line.
Imports System.Net.Sockets
Imports System.DateTime
Imports System.Web
Imports System.Data.OleDb
Imports cwber.文件操作类
Imports System.Xml.Linq
Imports cwber
Imports System.Management
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Firefox
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.PhantomJS
Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Function ExtractSection(a As String) As String
        Dim section As String
        section = ""
        ' Removing the opening tag cannot remove a closing tag, so this is true whenever a
        ' contains </span>.
        If InStr(Replace(a, "<span class=""prov-name"">", "", 1, -1), "</span>") > 0 Then
            section = GetBetween(a, "<span class=""prov-name"">", "</span>", "")
        Else
            ' With quotes stripped, the quote prepended below is the only one, marking the start
            ' of the text.
            section = Replace(Replace(a, Chr(34), "", 1, -1), ",", "", 1, -1)
            If InStr(section, "status=$") > 0 Then
                section = GetBetween(Chr(34) & section, Chr(34), "status=$", "")
            End If
            ' Applies after any status=$ cut.
            If InStr(section, ">$") > 0 Then
                section = GetBetween(Chr(34) & section, Chr(34), ">$", "")
            End If
        End If
        ExtractSection = section
    End Function

    Private Function FindMatchingKey(ByVal a As String, ByVal b As String) As String
        Dim arr() As String
        Dim i, aa As Integer
        Dim mz As String
        Dim xmlDoc As XElement
        Dim mr() As String
        mz = ""
        If b = "type1" Then
            xmlDoc = New XElement("divid")
            xmlDoc.Add("list1")
            ' Value is the added text, so mz is the single line list1.
            mz = xmlDoc.Value
        ElseIf b = "type2" Then
            xmlDoc = New XElement("divid")
            xmlDoc.Add("list2")
            mz = xmlDoc.Value
        ElseIf b = "type3" Then
            xmlDoc = New XElement("divid")
            xmlDoc.Add("list3")
            mz = xmlDoc.Value
        End If
        arr = mz.Split(CChar(vbLf))
        mr = New String() {""}
        aa = arr.Length - 1

        For i = 0 To aa
            ' For example a=list with b=type2 matches list2, returned whole since it has no
            ' hyphen.
            If InStr(arr(i), a) > 0 Then
                mr = arr(i).Split("-"c)
                Exit For
            End If
        Next

        ' If no line contains a, or b is none of the three keys, the key is "".
        FindMatchingKey = mr(0)

    End Function

End Class
End Namespace
