Namespace normeTix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSet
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.num_Baidu = New System.Windows.Forms.NumericUpDown()
        Me.num_Sogou = New System.Windows.Forms.NumericUpDown()
        Me.num_360 = New System.Windows.Forms.NumericUpDown()
        Me.num_Sm = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        CType(Me.num_Baidu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Sogou, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_360, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Sm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(23, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(245, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "重要：数值不要设置太大，否则很容易被封"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(59, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(197, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "采集多少个链接就窗口自动关闭；有些关键词的结果比较少，想要达到最大值就要值越小越好，但也慎重，建议值略小，也有有些关键词你怎么改值都没有用，这有待各位尝试改" &
    "值搜索一下看看"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "百度："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "搜狗："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "360："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 175)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "神马："
        '
        'num_Baidu
        '
        Me.num_Baidu.Location = New System.Drawing.Point(59, 84)
        Me.num_Baidu.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.num_Baidu.Minimum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.num_Baidu.Name = "num_Baidu"
        Me.num_Baidu.Size = New System.Drawing.Size(76, 21)
        Me.num_Baidu.TabIndex = 6
        Me.num_Baidu.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.num_Baidu.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'num_Sogou
        '
        Me.num_Sogou.Location = New System.Drawing.Point(59, 113)
        Me.num_Sogou.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_Sogou.Minimum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.num_Sogou.Name = "num_Sogou"
        Me.num_Sogou.Size = New System.Drawing.Size(76, 21)
        Me.num_Sogou.TabIndex = 7
        Me.num_Sogou.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.num_Sogou.Value = New Decimal(New Integer() {3000, 0, 0, 0})
        '
        'num_360
        '
        Me.num_360.Location = New System.Drawing.Point(59, 142)
        Me.num_360.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_360.Minimum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.num_360.Name = "num_360"
        Me.num_360.Size = New System.Drawing.Size(76, 21)
        Me.num_360.TabIndex = 8
        Me.num_360.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.num_360.Value = New Decimal(New Integer() {3000, 0, 0, 0})
        '
        'num_Sm
        '
        Me.num_Sm.Location = New System.Drawing.Point(59, 171)
        Me.num_Sm.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_Sm.Minimum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.num_Sm.Name = "num_Sm"
        Me.num_Sm.Size = New System.Drawing.Size(76, 21)
        Me.num_Sm.TabIndex = 9
        Me.num_Sm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.num_Sm.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(148, 175)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 12)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "PC"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(148, 146)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "PC"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(148, 117)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "PC"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(148, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 12)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "PC"
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(193, 84)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(120, 108)
        Me.btnDefault.TabIndex = 14
        Me.btnDefault.Text = "设定为默认值"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(87, 217)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(150, 41)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmSet
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 274)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.num_Sm)
        Me.Controls.Add(Me.num_360)
        Me.Controls.Add(Me.num_Sogou)
        Me.Controls.Add(Me.num_Baidu)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(341, 312)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(341, 312)
        Me.Name = "frmSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置"
        CType(Me.num_Baidu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Sogou, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_360, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Sm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents num_Baidu As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Sogou As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_360 As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Sm As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
End Namespace
