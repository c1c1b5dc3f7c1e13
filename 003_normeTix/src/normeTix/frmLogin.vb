' Runs a login form that restores an encrypted account and password from the registry, shows the
' machine code taken from the MAC address, and checks the account against the configuration
' loader. The first Invalidated, raised from OnHandleCreated, fills the text boxes before Load
' sets the machine code, so Shown finds all three ready and can log in at once.
' MyApp.BindingOptions is the shared state: Load writes MachineCode, btnLogin_Click reads it, and
' DoLogin sets the trial and logged-in flags. Every edit of either text box writes the encrypted
' value back to the registry.
Imports System.Text
Imports System.IO

Namespace normeTix
Public Class frmLogin

    ''' <summary>
    ''' btnLogin_Click has no Handles clause, so it is wired here. frmLogin_Shown also calls it
    ''' directly.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler btnLogin.Click, AddressOf btnLogin_Click
    End Sub

    ''' <summary>Windows raises Invalidated once the handle is created, before Load, and the settings are read there; Mono does not, so it is raised here.</summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        OnInvalidated(New InvalidateEventArgs(ClientRectangle))
    End Sub

#Region "其他函数"
    ''' <summary>
    ''' 获得网页源码
    ''' </summary>
    ''' <param name="URL"></param>
    ''' <param name="Encode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HttpSocket_GetSource(ByVal URL As String, Optional ByVal Encode As Byte = 1) As String
        ' When Encode is 1 the page is decoded with Encoding.Default, the system code page. Any
        ' other value decodes it as UTF-8. Any exception returns an empty string, so a failed
        ' download and an empty page look the same to the caller.
        Dim sSource As String
        ' Lets pending window messages run before the blocking download starts.
        Application.DoEvents()
        Try
            Using c As New NewWebClient(10000)
                If Encode = 1 Then
                    Using s_Reader As StreamReader = New StreamReader(c.OpenRead(URL), Encoding.Default)
                        Dim s_Source1 As String
                        s_Source1 = s_Reader.ReadToEnd
                        sSource = s_Source1
                    End Using
                Else
                    Using s_Reader As StreamReader = New StreamReader(c.OpenRead(URL), Encoding.UTF8)
                        Dim s_Source2 As String
                        s_Source2 = s_Reader.ReadToEnd
                        sSource = s_Source2
                    End Using
                End If
            End Using
        Catch ex As Exception
            sSource = ""
        End Try

        Return sSource
    End Function


    ''' <summary>
    ''' 复制机器码到剪贴板
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub llblMac_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblMac.LinkClicked
        Clipboard.Clear()
        Clipboard.SetText(llblMac.Text)
        MsgBox(llblMac.Text, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
    End Sub



    ''' <summary>
    ''' 从注册表读取保存的账号和密码
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmLogin_Invalidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        ' This runs on the first invalidation only, when the window opens, so a later repaint
        ' does not reload the boxes while the user types. Setting Text raises TextChanged, which
        ' writes the values straight back.
        RemoveHandler Me.Invalidated, AddressOf frmLogin_Invalidated
        ' The value name comes from message entry 1144, the same entry txtUser_TextChanged writes
        ' under, so the two must stay paired. A missing value reads as the default empty string
        ' before decryption.
        txtUser.Text = TextCipher.Decrypt(RegistryAccess.RegistryValueReader.ReadRegistryValue("Key", ConfigClient.ConfigLoader.GetMessageText(1144), ""))
        ' This pairs with txtPw_TextChanged through entry 1156. Unlike the account, the password
        ' is saved untrimmed.
        txtPw.Text = TextCipher.Decrypt(RegistryAccess.RegistryValueReader.ReadRegistryValue("Key", ConfigClient.ConfigLoader.GetMessageText(1156), ""))
    End Sub

    ''' <summary>
    ''' 初始化窗体，显示机器码
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The machine code is kept in the shared options, where btnLogin_Click reads it. It is
        ' also shown in llblMac, which frmLogin_Shown checks.
        MyApp.BindingOptions.MachineCode = MachineInfo.MacAddressReader.GetMacAddress()
        llblMac.Text = MyApp.BindingOptions.MachineCode
        ' When the INI lookup in the configured file yields an empty string, the status label and
        ' both links are hidden.
        If IniFileInterop.IniFileNative.ReadIniValue("", "", "", MyApp.BindingOptions.ConfigFilePath) = "" Then
            Label5.Visible = False
            LinkLabel1.Visible = False
            LinkLabel2.Visible = False
        End If
    End Sub

#End Region

#Region ""
    Private Function GetFixedText()
        Return "qwe83637365qwe"
    End Function
#End Region

#Region "操作"
    ''' <summary>
    ''' Writes under the fixed name "reg" in "Key". DoLogin passes an empty string here.
    ''' </summary>
    Private Sub SaveRegValue(ByVal value As String)
        RegistryAccess.RegistryValueReader.WriteRegistryValue("Key", "reg", value)
    End Sub

#End Region

#Region "时间处理"
    ''' <summary>
    ''' 返回一个内容UTF8内容
    ''' </summary>
    ''' <param name="strUrl"></param>
    ''' <param name="strPostData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function HttpPost(ByVal strUrl As String, ByVal strPostData As String) As String
        Dim rntData As String
        ' ContentLength must be the byte count, not the character count. For example, "a=中" is 3
        ' characters but 5 UTF-8 bytes.
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(strPostData)

        Dim getReq As System.Net.HttpWebRequest = CType(System.Net.HttpWebRequest.Create(strUrl), System.Net.HttpWebRequest)
        getReq.Method = "Post"
        getReq.ContentType = "application/x-www-form-urlencoded"
        getReq.ContentLength = bytes.Length
        ' The body is written and its stream closed before GetResponse, which then sends the
        ' request.
        Dim reqStream As System.IO.Stream = getReq.GetRequestStream()
        Try
            reqStream.Write(bytes, 0, bytes.Length)
        Finally
            If reqStream IsNot Nothing Then reqStream.Dispose()
        End Try
        ' There is no Catch here, unlike HttpSocket_GetSource. Network failures and error statuses
        ' raised as WebException reach the caller.
        Dim webResp As System.Net.WebResponse = getReq.GetResponse()
        Try
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(webResp.GetResponseStream(), System.Text.Encoding.GetEncoding("UTF-8"))
            rntData = sr.ReadToEnd
            sr.Close()
            sr.Dispose()
        Finally
            If webResp IsNot Nothing Then webResp.Dispose()
        End Try

        Return rntData
    End Function

    Private Function FormatSeconds(ByVal totalSeconds As Long) As String
        Dim _Day As Integer
        Dim _hours As Integer
        Dim _minutes As Integer
        Dim _seconds As Integer

        Dim remainingTime As Integer

        Dim _SecondsChar As String
        Dim _result As String

        ' Integer division splits the total step by step. For example, 90061 gives 1 day with 3661
        ' left, then 1 hour with 61 left, then 1 minute, so the result is "1天1小时1分钟". A negative
        ' total gives negative parts, because \ and Mod truncate toward zero.
        _Day = CInt(totalSeconds \ 86400)
        remainingTime = CInt(totalSeconds Mod 86400)

        _hours = remainingTime \ 3600

        remainingTime = remainingTime Mod 3600

        '分的计算：

        _minutes = remainingTime \ 60

        '秒的计算：
        _seconds = remainingTime Mod 60

        If (_seconds < 10) Then
            _SecondsChar = "" & _seconds
        Else
            _SecondsChar = CStr(_seconds)
        End If

        _result = _Day & "天" & _hours & "小时" & _minutes & "分钟"
        Return _result

    End Function

#End Region

#Region "登录互动"

    ''' <summary>
    ''' 点查看状态 获得软件处理中状态
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Copies and shows a fixed trial message whatever the value of IsTrial.
        Clipboard.Clear()
        Clipboard.SetText("您的账号属于试用状态")
        MsgBox("您的账号属于试用状态", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
    End Sub

    ''' <summary>
    ''' 拷贝我的机器码
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Copies the same machine code as llblMac, but with a message asking the user to paste it
        ' to the vendor.
        Clipboard.Clear()
        Clipboard.SetText(Me.llblMac.Text)
        MsgBox("已经把机器码复制到剪切板，请粘贴给我们", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
    End Sub

    Private Sub frmLogin_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

#End Region

#Region "登录"

    Private Sub DoLogin()
        ' DoLogin clears the trial flag and empties the "reg" registry value. It blanks the button
        ' text and marks it red, sets IsLoggedIn and re-enables both boxes. It then hides three
        ' controls on frmMain's default instance.
        MyApp.BindingOptions.IsTrial = False
        SaveRegValue("")
        btnLogin.Text = ""
        btnLogin.ForeColor = Color.Red
        lblDaoqi.Text = ""
        MyApp.BindingOptions.IsLoggedIn = True
        txtUser.Enabled = True
        txtPw.Enabled = True
        ' Accessing My.Forms.frmMain creates the default instance if it does not exist yet.
        My.Forms.frmMain.btnChangeMac.Visible = False
        My.Forms.frmMain.Label16.Visible = False
        My.Forms.frmMain.Label17.Visible = False
        Me.Show()
    End Sub

    ''' <summary>
    ''' 登录：通过 LoadSettings 校验账号和机器码，成功时 DoLogin
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Trim makes a whitespace-only account count as empty. Only the account and the machine
        ' code go to LoadSettings, not the password.
        If Trim(txtUser.Text) = "" Then
            MsgBox("请输入账号", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' Success is what LoadSettings itself treats as success: the codes of table entries 1530 and 45094.
        Dim result As String = CStr(ConfigClient.ConfigLoader.LoadSettings(Trim(txtUser.Text), MyApp.BindingOptions.MachineCode))
        ' Any other result leaves the form unchanged, and this handler shows no message.
        If result = ConfigClient.ConfigLoader.GetMessageText(1530) OrElse result = ConfigClient.ConfigLoader.GetMessageText(45094) Then
            DoLogin()
        End If
    End Sub


    ''' <summary>
    ''' 账号、密码和机器码都有内容时自动登录
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmLogin_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim hello As Boolean = False

        ' All three must be non-blank after trimming. In practice this means the registry supplied
        ' both the account and the password, because Load has already set the machine code.
        hello = Trim(txtUser.Text) <> "" And Trim(txtPw.Text) <> "" And Trim(llblMac.Text) <> ""
        If hello = True Then

            ' Both arguments are passed as Nothing, which btnLogin_Click does not read.
            btnLogin_Click(Nothing, Nothing)

        End If
    End Sub

    Private Sub frmLogin_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged


    End Sub

    ''' <summary>
    ''' 保存加密后的账号
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUser.TextChanged
        ' The account is trimmed before encryption so the stored value matches what btnLogin_Click
        ' sends. This runs on every keystroke, as well as on the restore in frmLogin_Invalidated.
        RegistryAccess.RegistryValueReader.WriteRegistryValue("Key", ConfigClient.ConfigLoader.GetMessageText(1144), TextCipher.Encrypt(Trim(txtUser.Text)))
    End Sub

    Private Sub txtPw_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPw.TextChanged
        RegistryAccess.RegistryValueReader.WriteRegistryValue("Key", ConfigClient.ConfigLoader.GetMessageText(1156), TextCipher.Encrypt(txtPw.Text))
    End Sub

#End Region

End Class
End Namespace
