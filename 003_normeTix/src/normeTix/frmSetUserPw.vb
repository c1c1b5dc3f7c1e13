' Loads and saves the Baidu and Sogou promotion user names and passwords, and whether each service
' is checked, through RegistryValueReader. On load, each checkbox state is read with a default of
' "True", and each stored credential goes through TextCipher.Decrypt twice before filling its text
' box. On save, the trimmed fields are checked only for services that are ticked. The values are
' then written back after TextCipher.Encrypt is applied twice, which is the form the load path
' unwraps.
Imports RegistryAccess

Namespace normeTix
Public Class frmSetUserPw

    Private Sub frmSetUserPw_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim user_Baidu As String
        Dim pw_Baidu As String
        Dim user_Sogou As String
        Dim pw_Sogou As String

        ' CBool parses the stored text. When no value is stored, the default "True" is used, so
        ' both services start checked.
        chkBaidu.Checked = CBool(RegistryValueReader.ReadRegistryValue("Baidu", "Checked", "True"))
        chkSogou.Checked = CBool(RegistryValueReader.ReadRegistryValue("Sogou", "Checked", "True"))

        ' Decrypt runs twice to undo the double Encrypt in btnSave_Click. When no value is stored,
        ' an empty string is returned.
        user_Baidu = TextCipher.Decrypt(TextCipher.Decrypt(RegistryValueReader.ReadRegistryValue("Account", "UserName_Baidu", "")))
        txtUser_Baidu.Text = user_Baidu
        pw_Baidu = TextCipher.Decrypt(TextCipher.Decrypt(RegistryValueReader.ReadRegistryValue("Account", "Password_Baidu", "")))
        txtPw_Baidu.Text = pw_Baidu

        user_Sogou = TextCipher.Decrypt(TextCipher.Decrypt(RegistryValueReader.ReadRegistryValue("Account", "UserName_Sogou", "")))
        txtUser_Sogou.Text = user_Sogou
        pw_Sogou = TextCipher.Decrypt(TextCipher.Decrypt(RegistryValueReader.ReadRegistryValue("Account", "Password_Sogou", "")))
        txtPw_Sogou.Text = pw_Sogou

    End Sub

    ''' <summary>
    ''' An exception in any step below shows one generic message and leaves the form open.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim txtGet_User_Baidu As String = Trim(txtUser_Baidu.Text)
            Dim txtGet_pw_Baidu As String = Trim(txtPw_Baidu.Text)

            Dim txtGet_User_Sogou As String = Trim(txtUser_Sogou.Text)
            Dim txtGet_pw_Sogou As String = Trim(txtPw_Sogou.Text)

            '勾选读取
            If chkBaidu.Checked Then
                ' Only a checked service must have both fields filled. The first empty field gets
                ' a message and focus, and the save stops before anything is written.
                If txtGet_User_Baidu = "" Then
                    MsgBox("百度推广账号为空", MsgBoxStyle.OkOnly, "提示")
                    Call txtUser_Baidu.Focus()
                    Exit Sub
                ElseIf txtGet_pw_Baidu = "" Then
                    MsgBox("百度推广登陆密码为空", MsgBoxStyle.OkOnly, "提示")
                    Call txtPw_Baidu.Focus()
                    Exit Sub
                End If
            End If

            If chkSogou.Checked Then
                If txtGet_User_Sogou = "" Then
                    MsgBox("搜狗推广账号为空", MsgBoxStyle.OkOnly, "提示")
                    Call txtUser_Sogou.Focus()
                    Exit Sub
                ElseIf txtGet_pw_Sogou = "" Then
                    MsgBox("搜狗推广登陆密码为空", MsgBoxStyle.OkOnly, "提示")
                    Call txtPw_Sogou.Focus()
                    Exit Sub
                End If
            End If

            ' CStr of a Boolean gives "True" or "False", which CBool in the Load handler reads
            ' back.
            RegistryValueReader.WriteRegistryValue("Baidu", "Checked", CStr(chkBaidu.Checked))
            RegistryValueReader.WriteRegistryValue("Sogou", "Checked", CStr(chkSogou.Checked))

            ' A typed user name is stored even for an unchecked service. An empty box stores an
            ' empty string.
            If txtGet_User_Baidu <> "" Then
                RegistryValueReader.WriteRegistryValue("Account", "UserName_Baidu", TextCipher.Encrypt(TextCipher.Encrypt(txtGet_User_Baidu)))
            Else
                RegistryValueReader.WriteRegistryValue("Account", "UserName_Baidu", "")
            End If

            ' A checked service always has its password written. For an unchecked service, the
            ' stored password is cleared only if the box is empty; otherwise it is left as it was.
            If chkBaidu.Checked Then
                RegistryValueReader.WriteRegistryValue("Account", "Password_Baidu", TextCipher.Encrypt(TextCipher.Encrypt(txtGet_pw_Baidu)))
            ElseIf txtGet_pw_Baidu = "" Then
                RegistryValueReader.WriteRegistryValue("Account", "Password_Baidu", "")
            End If

            If txtGet_User_Sogou <> "" Then
                RegistryValueReader.WriteRegistryValue("Account", "UserName_Sogou", TextCipher.Encrypt(TextCipher.Encrypt(txtGet_User_Sogou)))
            Else
                RegistryValueReader.WriteRegistryValue("Account", "UserName_Sogou", "")
            End If

            If chkSogou.Checked Then
                RegistryValueReader.WriteRegistryValue("Account", "Password_Sogou", TextCipher.Encrypt(TextCipher.Encrypt(txtGet_pw_Sogou)))
            ElseIf txtGet_pw_Sogou = "" Then
                RegistryValueReader.WriteRegistryValue("Account", "Password_Sogou", "")
            End If

            MsgBox("授权信息已保存", MsgBoxStyle.OkOnly, "完成")
            ' This line is reached only after every registry write has returned.
            Me.Close()
        Catch ex As Exception
            MsgBox("保存账号密码时.遇到错误.请反馈软件作者处理.", MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub

End Class
End Namespace
