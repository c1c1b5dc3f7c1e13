Namespace normeTix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetUserPw
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkBaidu = New System.Windows.Forms.CheckBox()
        Me.txtPw_Baidu = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUser_Baidu = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkSogou = New System.Windows.Forms.CheckBox()
        Me.txtPw_Sogou = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtUser_Sogou = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(266, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "保险不同，竞价账户需要分别授权哦"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(12, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(331, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "本功能用于保险相关搜索引擎|请务必保证填写的账号密码正确"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkBaidu)
        Me.GroupBox1.Controls.Add(Me.txtPw_Baidu)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtUser_Baidu)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 155)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'chkBaidu
        '
        Me.chkBaidu.AutoSize = True
        Me.chkBaidu.Location = New System.Drawing.Point(12, 115)
        Me.chkBaidu.Name = "chkBaidu"
        Me.chkBaidu.Size = New System.Drawing.Size(72, 16)
        Me.chkBaidu.TabIndex = 8
        Me.chkBaidu.Text = "勾此授权"
        Me.chkBaidu.UseVisualStyleBackColor = True
        '
        'txtPw_Baidu
        '
        Me.txtPw_Baidu.Location = New System.Drawing.Point(69, 77)
        Me.txtPw_Baidu.Name = "txtPw_Baidu"
        Me.txtPw_Baidu.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPw_Baidu.Size = New System.Drawing.Size(121, 21)
        Me.txtPw_Baidu.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "登录密码"
        '
        'txtUser_Baidu
        '
        Me.txtUser_Baidu.Location = New System.Drawing.Point(69, 39)
        Me.txtUser_Baidu.Name = "txtUser_Baidu"
        Me.txtUser_Baidu.Size = New System.Drawing.Size(121, 21)
        Me.txtUser_Baidu.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "用户账号"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSogou)
        Me.GroupBox2.Controls.Add(Me.txtPw_Sogou)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtUser_Sogou)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(224, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 155)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'chkSogou
        '
        Me.chkSogou.AutoSize = True
        Me.chkSogou.Location = New System.Drawing.Point(12, 114)
        Me.chkSogou.Name = "chkSogou"
        Me.chkSogou.Size = New System.Drawing.Size(72, 16)
        Me.chkSogou.TabIndex = 13
        Me.chkSogou.Text = "勾此授权"
        Me.chkSogou.UseVisualStyleBackColor = True
        '
        'txtPw_Sogou
        '
        Me.txtPw_Sogou.Location = New System.Drawing.Point(69, 76)
        Me.txtPw_Sogou.Name = "txtPw_Sogou"
        Me.txtPw_Sogou.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPw_Sogou.Size = New System.Drawing.Size(121, 21)
        Me.txtPw_Sogou.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "登录密码"
        '
        'txtUser_Sogou
        '
        Me.txtUser_Sogou.Location = New System.Drawing.Point(69, 38)
        Me.txtUser_Sogou.Name = "txtUser_Sogou"
        Me.txtUser_Sogou.Size = New System.Drawing.Size(121, 21)
        Me.txtUser_Sogou.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "用户账号"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(144, 258)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(148, 50)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "保存授权"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmSetUserPw
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 325)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(452, 363)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(452, 363)
        Me.Name = "frmSetUserPw"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置登录账号密码"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUser_Baidu As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkBaidu As System.Windows.Forms.CheckBox
    Friend WithEvents txtPw_Baidu As System.Windows.Forms.TextBox
    Friend WithEvents chkSogou As System.Windows.Forms.CheckBox
    Friend WithEvents txtPw_Sogou As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtUser_Sogou As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
End Namespace
