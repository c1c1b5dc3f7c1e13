Namespace normeTix
Partial Class frmSetTask
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbKwType = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnPiAdd = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtNum = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbCity = New UserControlDLL.ComCheckBoxList()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbSearch = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbPro = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtJg = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lstTask = New System.Windows.Forms.ListView()
        Me.colMx = New System.Windows.Forms.ColumnHeader()
        Me.colKw = New System.Windows.Forms.ColumnHeader()
        Me.colSD = New System.Windows.Forms.ColumnHeader()
        Me.colFT = New System.Windows.Forms.ColumnHeader()
        Me.colGP = New System.Windows.Forms.ColumnHeader()
        Me.colBR = New System.Windows.Forms.ColumnHeader()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbKwType)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.btnPiAdd)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtNum)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cmbCity)
        Me.GroupBox1.Controls.Add(Me.btnAdd)
        Me.GroupBox1.Controls.Add(Me.cmbDevice)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cmbSearch)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbPro)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = GetResourceString(47712)
        Me.GroupBox1.Size = New System.Drawing.Size(526, 188)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = GetResourceString(49244)
        '
        'cmbKwType
        '
        Me.cmbKwType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKwType.FormattingEnabled = True
        Me.cmbKwType.Location = New System.Drawing.Point(140, 106)
        Me.cmbKwType.Name = GetResourceString(46316)
        Me.cmbKwType.Size = New System.Drawing.Size(135, 20)
        Me.cmbKwType.TabIndex = 121
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(73, 109)
        Me.Label12.Name = GetResourceString(47482)
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 120
        Me.Label12.Text = GetResourceString(45228)
        '
        'btnPiAdd
        '
        Me.btnPiAdd.Location = New System.Drawing.Point(363, 141)
        Me.btnPiAdd.Name = GetResourceString(49256)
        Me.btnPiAdd.Size = New System.Drawing.Size(92, 34)
        Me.btnPiAdd.TabIndex = 119
        Me.btnPiAdd.Text = GetResourceString(49276)
        Me.btnPiAdd.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(337, 152)
        Me.Label11.Name = GetResourceString(47514)
        Me.Label11.Size = New System.Drawing.Size(17, 12)
        Me.Label11.TabIndex = 118
        Me.Label11.Text = GetResourceString(49292)
        '
        'txtNum
        '
        Me.txtNum.Location = New System.Drawing.Point(292, 149)
        Me.txtNum.Name = GetResourceString(49298)
        Me.txtNum.Size = New System.Drawing.Size(39, 21)
        Me.txtNum.TabIndex = 117
        Me.txtNum.Text = GetResourceString(45094)
        Me.txtNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(209, 152)
        Me.Label10.Name = GetResourceString(47644)
        Me.Label10.Size = New System.Drawing.Size(77, 12)
        Me.Label10.TabIndex = 116
        Me.Label10.Text = GetResourceString(49314)
        '
        'cmbCity
        '
        Me.cmbCity.DataSource = Nothing
        Me.cmbCity.Location = New System.Drawing.Point(309, 69)
        Me.cmbCity.Name = GetResourceString(46164)
        Me.cmbCity.Size = New System.Drawing.Size(143, 20)
        Me.cmbCity.TabIndex = 114
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(70, 141)
        Me.btnAdd.Name = GetResourceString(46292)
        Me.btnAdd.Size = New System.Drawing.Size(92, 34)
        Me.btnAdd.TabIndex = 111
        Me.btnAdd.Text = GetResourceString(49330)
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'cmbDevice
        '
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.FormattingEnabled = True
        Me.cmbDevice.Items.AddRange(New Object() {GetResourceString(34288), GetResourceString(2442)})
        Me.cmbDevice.Location = New System.Drawing.Point(140, 27)
        Me.cmbDevice.Name = GetResourceString(46060)
        Me.cmbDevice.Size = New System.Drawing.Size(81, 20)
        Me.cmbDevice.TabIndex = 109
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(73, 30)
        Me.Label8.Name = GetResourceString(46082)
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 108
        Me.Label8.Text = GetResourceString(46098)
        '
        'cmbSearch
        '
        Me.cmbSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearch.FormattingEnabled = True
        Me.cmbSearch.Items.AddRange(New Object() {GetResourceString(2422), GetResourceString(2506), GetResourceString(2526), GetResourceString(2550)})
        Me.cmbSearch.Location = New System.Drawing.Point(309, 27)
        Me.cmbSearch.Name = GetResourceString(46112)
        Me.cmbSearch.Size = New System.Drawing.Size(141, 20)
        Me.cmbSearch.TabIndex = 107
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(238, 30)
        Me.Label7.Name = GetResourceString(46134)
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = GetResourceString(46150)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 72)
        Me.Label2.Name = GetResourceString(720)
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = GetResourceString(46182)
        '
        'cmbPro
        '
        Me.cmbPro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPro.FormattingEnabled = True
        Me.cmbPro.Location = New System.Drawing.Point(140, 69)
        Me.cmbPro.Name = GetResourceString(46196)
        Me.cmbPro.Size = New System.Drawing.Size(81, 20)
        Me.cmbPro.TabIndex = 103
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 72)
        Me.Label1.Name = GetResourceString(68)
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 102
        Me.Label1.Text = GetResourceString(46212)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtJg)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.lstTask)
        Me.GroupBox2.Controls.Add(Me.btnClear)
        Me.GroupBox2.Controls.Add(Me.btnDel)
        Me.GroupBox2.Controls.Add(Me.btnDown)
        Me.GroupBox2.Controls.Add(Me.btnUp)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtTo)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtFrom)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 206)
        Me.GroupBox2.Name = GetResourceString(46356)
        Me.GroupBox2.Size = New System.Drawing.Size(526, 303)
        Me.GroupBox2.TabIndex = 112
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = GetResourceString(49344)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(138, 29)
        Me.Label9.Name = GetResourceString(46460)
        Me.Label9.Size = New System.Drawing.Size(17, 12)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = GetResourceString(45118)
        '
        'txtJg
        '
        Me.txtJg.Location = New System.Drawing.Point(93, 26)
        Me.txtJg.Name = GetResourceString(49356)
        Me.txtJg.Size = New System.Drawing.Size(39, 21)
        Me.txtJg.TabIndex = 34
        Me.txtJg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 29)
        Me.Label6.Name = GetResourceString(47752)
        Me.Label6.Size = New System.Drawing.Size(77, 12)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = GetResourceString(49370)
        '
        'lstTask
        '
        Me.lstTask.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMx, Me.colKw, Me.colSD, Me.colFT, Me.colGP, Me.colBR})
        Me.lstTask.FullRowSelect = True
        Me.lstTask.Location = New System.Drawing.Point(6, 86)
        Me.lstTask.Name = GetResourceString(49386)
        Me.lstTask.Size = New System.Drawing.Size(513, 209)
        Me.lstTask.TabIndex = 32
        Me.lstTask.UseCompatibleStateImageBehavior = False
        Me.lstTask.View = System.Windows.Forms.View.Details
        '
        'colMx
        '
        Me.colMx.Text = GetResourceString(49404)
        Me.colMx.Width = 40
        '
        'colKw
        '
        Me.colKw.Text = GetResourceString(2430)
        Me.colKw.Width = 70
        '
        'colSD
        '
        Me.colSD.Text = GetResourceString(2410)
        Me.colSD.Width = 100
        '
        'colFT
        '
        Me.colFT.Text = GetResourceString(41810)
        Me.colFT.Width = 120
        '
        'colGP
        '
        Me.colGP.Text = GetResourceString(49412)
        Me.colGP.Width = 100
        '
        'colBR
        '
        Me.colBR.Text = GetResourceString(49424)
        Me.colBR.Width = 70
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(459, 57)
        Me.btnClear.Name = GetResourceString(49436)
        Me.btnClear.Size = New System.Drawing.Size(60, 23)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = GetResourceString(49456)
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(390, 57)
        Me.btnDel.Name = GetResourceString(46276)
        Me.btnDel.Size = New System.Drawing.Size(60, 23)
        Me.btnDel.TabIndex = 10
        Me.btnDel.Text = GetResourceString(45406)
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(459, 24)
        Me.btnDown.Name = GetResourceString(49464)
        Me.btnDown.Size = New System.Drawing.Size(60, 23)
        Me.btnDown.TabIndex = 9
        Me.btnDown.Text = GetResourceString(49482)
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(390, 24)
        Me.btnUp.Name = GetResourceString(49490)
        Me.btnUp.Size = New System.Drawing.Size(60, 23)
        Me.btnUp.TabIndex = 8
        Me.btnUp.Text = GetResourceString(49504)
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(194, 61)
        Me.Label5.Name = GetResourceString(910)
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = GetResourceString(49512)
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(149, 58)
        Me.txtTo.Name = GetResourceString(49522)
        Me.txtTo.Size = New System.Drawing.Size(39, 21)
        Me.txtTo.TabIndex = 5
        Me.txtTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(102, 61)
        Me.Label4.Name = GetResourceString(812)
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = GetResourceString(49536)
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(57, 58)
        Me.txtFrom.Name = GetResourceString(47734)
        Me.txtFrom.Size = New System.Drawing.Size(39, 21)
        Me.txtFrom.TabIndex = 3
        Me.txtFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 61)
        Me.Label3.Name = GetResourceString(748)
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = GetResourceString(49546)
        '
        'frmSetTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 12.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 510)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Location = New System.Drawing.Point(566, 534)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(558, 548)
        Me.MinimumSize = New System.Drawing.Size(558, 548)
        Me.Name = GetResourceString(49556)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GetResourceString(46532)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
