Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports vb= Microsoft.VisualBasic
Imports AppSettings
Imports ResourceLookup

Namespace ConfigClient
Module ConfigLoader
    ''' <summary>
    ''' 读取账户配置
    ''' </summary>
    ''' <param name="kw"></param>
    ''' <param name="pc"></param>
    ''' <returns></returns>
    Public Function LoadSettings(kw, pc) As Integer
        Try
            ' LoadSettings builds the request URL by joining resource text with kw and pc, then
            ' fetches it in mode 1, which decodes the reply with the system's default code page.
            Dim str = ResponseRe(GetMessageText(60204) & kw & GetMessageText(60332) & pc, 1)
            Dim o As Newtonsoft.Json.Linq.JObject
            Dim kwResult As String
            Dim msg As String
            Dim flag As Boolean
            ' InStr returns 0 when the reply lacks the result-field text, which also covers the
            ' empty string ResponseRe gives on failure; this case returns 0, which differs from
            ' the -1 used for exceptions.
            flag = InStr(str, GetMessageText(60344), CompareMethod.Binary) = 0
            If flag Then
                msg = GetMessageText(60368)
                MsgBox(msg, MsgBoxStyle.OkOnly, GetMessageText(500))
                Return 0
            End If
            ' If the result or message field is absent, the indexer yields Nothing and ToString
            ' throws, and the Catch turns that into -1.
            o = JsonConvert.DeserializeObject(str)
            kwResult = o(GetMessageText(60344)).ToString
            msg = o(GetMessageText(60402)).ToString
            ' Both of these result codes only show the server's message; CInt then turns the code
            ' text into the return value, and a non-numeric code throws and becomes -1.
            If kwResult = GetMessageText(60420) OrElse kwResult = GetMessageText(1180) Then
                MsgBox(msg, MsgBoxStyle.OkOnly, GetMessageText(500))
                Return CInt(kwResult)
            ElseIf kwResult = GetMessageText(1530) OrElse kwResult = GetMessageText(45094) Then
                ' The data field holds JSON as a string, so it is parsed a second time before its
                ' six fields fill the shared BindingOptions; a failed conversion partway leaves
                ' the earlier fields already assigned and returns -1.
                Dim dataText As String = o(GetMessageText(60428)).ToString
                Dim data As Newtonsoft.Json.Linq.JObject = JsonConvert.DeserializeObject(dataText)
                BindingOptions.ExpireDate = CDate(data(GetMessageText(60442)).ToString)
                BindingOptions.BiddingAccount = CInt(data(GetMessageText(60460)))
                BindingOptions.AccountName = CStr(data(GetMessageText(60478)))
                BindingOptions.UnusedAccount = CInt(data(GetMessageText(60494)))
                BindingOptions.QueryLimit = CInt(data(GetMessageText(60516)))
                BindingOptions.QueryInterval = CInt(data(GetMessageText(60538)))
                Return CInt(kwResult)
            End If
        Catch ex As Exception
            Return -1
        End Try
        ' A result code that matches neither branch ends here with -1.
        Return -1
    End Function

    Public Function ValidateLicense(kw As Object) As Integer
        Try
            ' The URL includes BindingOptions.PCVersion, so that must be set before this call;
            ' mode 2 reads the reply as UTF-8.
            Dim str = ResponseRe(GetMessageText(60568) & kw & GetMessageText(60708) & BindingOptions.PCVersion, 2)
            Dim o As Newtonsoft.Json.Linq.JObject
            Dim kwResult As String
            Dim msg As String
            Dim flag As Boolean
            ' Unlike LoadSettings, a reply without the result field returns -1 here, not 0.
            flag = InStr(str, GetMessageText(60344), CompareMethod.Binary) = 0
            If flag Then
                msg = GetMessageText(60368)
                MsgBox(msg, MsgBoxStyle.OkOnly, GetMessageText(500))
                Return -1
            End If
            o = JsonConvert.DeserializeObject(str)
            kwResult = o(GetMessageText(60344)).ToString
            msg = o(GetMessageText(60402)).ToString
            If kwResult = GetMessageText(60420) Then
                MsgBox(msg, MsgBoxStyle.OkOnly, GetMessageText(500))
                Return CInt(kwResult)
            ElseIf kwResult = GetMessageText(1180) Then
                ' This code shows a fixed message with the current PCVersion embedded instead of
                ' the server's message.
                MsgBox(GetMessageText(60720) & BindingOptions.PCVersion & GetMessageText(60738), MsgBoxStyle.OkOnly, GetMessageText(500))
                Return CInt(kwResult)
            ElseIf kwResult = GetMessageText(1530) Then
                Return CInt(kwResult)
            End If
        Catch ex As Exception
            Return -1
        End Try
        ' Unmatched result codes return 0 here, where LoadSettings returns -1.
        Return 0
    End Function

    ''' <summary>
    ''' 读取指定URL返回的内容
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="authenticationType"></param>
    ''' <returns></returns>
    Private Function ResponseRe(ByVal url As String, Optional ByVal authenticationType As Byte = 1) As String
        ' DoEvents lets pending window messages run before the download blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()
        Try
            Dim wc As New System.Net.WebClient()
            ' The mode only picks the text decoding; any other value skips both branches and
            ' returns Nothing, while a failed download returns the empty string.
            If authenticationType = 1 Then
                Dim streamReader As New IO.StreamReader(wc.OpenRead(url), System.Text.Encoding.Default)
                Dim resultGes As String = streamReader.ReadToEnd
                Return resultGes
            ElseIf authenticationType = 2 Then
                Dim streamRe As New IO.StreamReader(wc.OpenRead(url), System.Text.Encoding.UTF8)
                Dim resultGes02 As String = streamRe.ReadToEnd
                Return resultGes02
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return Nothing
    End Function

    Friend Function GetMessageText(ByVal id As Integer) As String
        ' Each text comes from ResourceStrings by numeric id, converted with CStr.
        Return CStr(ResourceStrings.GetString(id))
    End Function
End Module
End Namespace
