Namespace normeTix
    Partial Public Class frmMain
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' 方法 - Windows 窗体设计器支持所必需的
        ''' 不要使用代码编辑器修改此方法的内容。
        ''' </summary>
        ''' <remarks></remarks>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
            Me.tabSet = New System.Windows.Forms.TabControl()
            Me.TabPage1 = New System.Windows.Forms.TabPage()
            Me.Label17 = New System.Windows.Forms.Label()
            Me.Label16 = New System.Windows.Forms.Label()
            Me.btnChromeBug = New System.Windows.Forms.Button()
            Me.btnChangeMac = New System.Windows.Forms.Button()
            Me.btnSetUser = New System.Windows.Forms.Button()
            Me.cmbDevice = New System.Windows.Forms.ComboBox()
            Me.Label8 = New System.Windows.Forms.Label()
            Me.cmbSearch = New System.Windows.Forms.ComboBox()
            Me.Label7 = New System.Windows.Forms.Label()
            Me.cmbCity = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.cmbPro = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.tabMain = New System.Windows.Forms.TabControl()
            Me.pageRank = New System.Windows.Forms.TabPage()
            Me.btnDel = New System.Windows.Forms.Button()
            Me.btnAdd = New System.Windows.Forms.Button()
            Me.cmbKwType = New System.Windows.Forms.ComboBox()
            Me.Label15 = New System.Windows.Forms.Label()
            Me.GroupBox2 = New System.Windows.Forms.GroupBox()
            Me.btnSetDir = New System.Windows.Forms.Button()
            Me.btnOpenDir = New System.Windows.Forms.Button()
            Me.Label9 = New System.Windows.Forms.Label()
            Me.lblTask = New System.Windows.Forms.Label()
            Me.btnSetTask = New System.Windows.Forms.Button()
            Me.btnStartMulti = New System.Windows.Forms.Button()
            Me.btnExpTxt = New System.Windows.Forms.Button()
            Me.btnCount = New System.Windows.Forms.Button()
            Me.btnExp = New System.Windows.Forms.Button()
            Me.btnClearResult = New System.Windows.Forms.Button()
            Me.btnStart = New System.Windows.Forms.Button()
            Me.tabResult = New System.Windows.Forms.TabControl()
            Me.pageRankResult = New System.Windows.Forms.TabPage()
            Me.rankList = New System.Windows.Forms.ListView()
            Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.pageCollection = New System.Windows.Forms.TabPage()
            Me.chuangyiList = New System.Windows.Forms.ListView()
            Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader17 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.pageRankCount = New System.Windows.Forms.TabPage()
            Me.rankCountList = New System.Windows.Forms.ListView()
            Me.ColumnHeader20 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader22 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader23 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader24 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader25 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader26 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader27 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.ColumnHeader28 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.pageNoRank = New System.Windows.Forms.TabPage()
            Me.GroupBox4 = New System.Windows.Forms.GroupBox()
            Me.btnSplit = New System.Windows.Forms.Button()
            Me.txtResultKw = New System.Windows.Forms.TextBox()
            Me.Label14 = New System.Windows.Forms.Label()
            Me.txtSplit = New System.Windows.Forms.TextBox()
            Me.Label13 = New System.Windows.Forms.Label()
            Me.txtWaitSplitKw = New System.Windows.Forms.TextBox()
            Me.Label12 = New System.Windows.Forms.Label()
            Me.Label11 = New System.Windows.Forms.Label()
            Me.GroupBox3 = New System.Windows.Forms.GroupBox()
            Me.txtNoRank = New System.Windows.Forms.TextBox()
            Me.Label10 = New System.Windows.Forms.Label()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.txtFrom = New System.Windows.Forms.TextBox()
            Me.Label6 = New System.Windows.Forms.Label()
            Me.Label5 = New System.Windows.Forms.Label()
            Me.btnClearKw = New System.Windows.Forms.Button()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.lblKwCount = New System.Windows.Forms.Label()
            Me.txtKw = New System.Windows.Forms.TextBox()
            Me.pageBaiduBack = New System.Windows.Forms.TabPage()
            Me.Label21 = New System.Windows.Forms.Label()
            Me.Label20 = New System.Windows.Forms.Label()
            Me.Label19 = New System.Windows.Forms.Label()
            Me.Label18 = New System.Windows.Forms.Label()
            Me.btnSureLogin = New System.Windows.Forms.Button()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
            Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
            Me.TabPage3 = New System.Windows.Forms.TabPage()
            Me.TabPage4 = New System.Windows.Forms.TabPage()
            Me.TabPage2 = New System.Windows.Forms.TabPage()
            Me.btnClearRes = New System.Windows.Forms.Button()
            Me.btnExport = New System.Windows.Forms.Button()
            Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
            Me.mnuMenu = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuInterval = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuLogin = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuPromo = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuBrowser = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
            Me.tmrRank = New System.Windows.Forms.Timer(Me._components)
            Me.tmrPage = New System.Windows.Forms.Timer(Me._components)
            Me.tmrCount = New System.Windows.Forms.Timer(Me._components)
            Me.tmrStatus = New System.Windows.Forms.Timer(Me._components)
            Me.tabSet.SuspendLayout()
            Me.TabPage1.SuspendLayout()
            Me.tabMain.SuspendLayout()
            Me.pageRank.SuspendLayout()
            Me.GroupBox2.SuspendLayout()
            Me.tabResult.SuspendLayout()
            Me.pageRankResult.SuspendLayout()
            Me.pageCollection.SuspendLayout()
            Me.pageRankCount.SuspendLayout()
            Me.pageNoRank.SuspendLayout()
            Me.GroupBox4.SuspendLayout()
            Me.GroupBox3.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            Me.pageBaiduBack.SuspendLayout()
            Me.StatusStrip1.SuspendLayout()
            Me.MenuStrip1.SuspendLayout()
            Me.SuspendLayout()
            '
            'tabSet
            '
            Me.tabSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.tabSet.Controls.Add(Me.TabPage1)
            Me.tabSet.Location = New System.Drawing.Point(12, 31)
            Me.tabSet.Name = "tabSet"
            Me.tabSet.SelectedIndex = 0
            Me.tabSet.Size = New System.Drawing.Size(1308, 90)
            Me.tabSet.TabIndex = 4
            '
            'TabPage1
            '
            Me.TabPage1.Controls.Add(Me.Label17)
            Me.TabPage1.Controls.Add(Me.Label16)
            Me.TabPage1.Controls.Add(Me.btnChromeBug)
            Me.TabPage1.Controls.Add(Me.btnChangeMac)
            Me.TabPage1.Controls.Add(Me.btnSetUser)
            Me.TabPage1.Controls.Add(Me.cmbDevice)
            Me.TabPage1.Controls.Add(Me.Label8)
            Me.TabPage1.Controls.Add(Me.cmbSearch)
            Me.TabPage1.Controls.Add(Me.Label7)
            Me.TabPage1.Controls.Add(Me.cmbCity)
            Me.TabPage1.Controls.Add(Me.Label2)
            Me.TabPage1.Controls.Add(Me.cmbPro)
            Me.TabPage1.Controls.Add(Me.Label1)
            Me.TabPage1.Location = New System.Drawing.Point(4, 22)
            Me.TabPage1.Name = "TabPage1"
            Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage1.Size = New System.Drawing.Size(1300, 64)
            Me.TabPage1.TabIndex = 0
            Me.TabPage1.Text = ""
            Me.TabPage1.UseVisualStyleBackColor = True
            '
            'Label17
            '
            Me.Label17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Label17.AutoSize = True
            Me.Label17.ForeColor = System.Drawing.Color.Red
            Me.Label17.Location = New System.Drawing.Point(1032, 35)
            Me.Label17.Name = "Label17"
            Me.Label17.Size = New System.Drawing.Size(173, 12)
            Me.Label17.TabIndex = 107
            Me.Label17.Text = ""
            Me.Label17.Visible = False
            '
            'Label16
            '
            Me.Label16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Label16.AutoSize = True
            Me.Label16.ForeColor = System.Drawing.Color.Red
            Me.Label16.Location = New System.Drawing.Point(1032, 19)
            Me.Label16.Name = "Label16"
            Me.Label16.Size = New System.Drawing.Size(173, 12)
            Me.Label16.TabIndex = 106
            Me.Label16.Text = ""
            Me.Label16.Visible = False
            '
            'btnChromeBug
            '
            Me.btnChromeBug.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnChromeBug.Location = New System.Drawing.Point(905, 19)
            Me.btnChromeBug.Name = "btnChromeBug"
            Me.btnChromeBug.Size = New System.Drawing.Size(117, 30)
            Me.btnChromeBug.TabIndex = 104
            Me.btnChromeBug.Text = ""
            Me.btnChromeBug.UseVisualStyleBackColor = True
            '
            'btnChangeMac
            '
            Me.btnChangeMac.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnChangeMac.Location = New System.Drawing.Point(1217, 19)
            Me.btnChangeMac.Name = "btnChangeMac"
            Me.btnChangeMac.Size = New System.Drawing.Size(69, 30)
            Me.btnChangeMac.TabIndex = 103
            Me.btnChangeMac.Text = ""
            Me.btnChangeMac.UseVisualStyleBackColor = True
            Me.btnChangeMac.Visible = False
            '
            'btnSetUser
            '
            Me.btnSetUser.ForeColor = System.Drawing.Color.Red
            Me.btnSetUser.Location = New System.Drawing.Point(15, 19)
            Me.btnSetUser.Name = "btnSetUser"
            Me.btnSetUser.Size = New System.Drawing.Size(164, 30)
            Me.btnSetUser.TabIndex = 102
            Me.btnSetUser.Text = ""
            Me.btnSetUser.UseVisualStyleBackColor = True
            '
            'cmbDevice
            '
            Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbDevice.FormattingEnabled = True
            Me.cmbDevice.Items.AddRange(New Object() {ResolveFromIndex(34288), ResolveFromIndex(2442)})
            Me.cmbDevice.Location = New System.Drawing.Point(247, 25)
            Me.cmbDevice.Name = "cmbDevice"
            Me.cmbDevice.Size = New System.Drawing.Size(73, 20)
            Me.cmbDevice.TabIndex = 101
            '
            'Label8
            '
            Me.Label8.AutoSize = True
            Me.Label8.Location = New System.Drawing.Point(185, 28)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(65, 12)
            Me.Label8.TabIndex = 100
            Me.Label8.Text = ""
            '
            'cmbSearch
            '
            Me.cmbSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbSearch.FormattingEnabled = True
            Me.cmbSearch.Items.AddRange(New Object() {ResolveFromIndex(2422), ResolveFromIndex(2506), ResolveFromIndex(2526), ResolveFromIndex(2550)})
            Me.cmbSearch.Location = New System.Drawing.Point(407, 25)
            Me.cmbSearch.Name = "cmbSearch"
            Me.cmbSearch.Size = New System.Drawing.Size(81, 20)
            Me.cmbSearch.TabIndex = 99
            '
            'Label7
            '
            Me.Label7.AutoSize = True
            Me.Label7.Location = New System.Drawing.Point(340, 28)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(65, 12)
            Me.Label7.TabIndex = 98
            Me.Label7.Text = ""
            '
            'cmbCity
            '
            Me.cmbCity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbCity.FormattingEnabled = True
            Me.cmbCity.Location = New System.Drawing.Point(741, 25)
            Me.cmbCity.Name = "cmbCity"
            Me.cmbCity.Size = New System.Drawing.Size(141, 20)
            Me.cmbCity.TabIndex = 97
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Location = New System.Drawing.Point(674, 28)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(65, 12)
            Me.Label2.TabIndex = 96
            Me.Label2.Text = ""
            '
            'cmbPro
            '
            Me.cmbPro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbPro.FormattingEnabled = True
            Me.cmbPro.Location = New System.Drawing.Point(572, 25)
            Me.cmbPro.Name = "cmbPro"
            Me.cmbPro.Size = New System.Drawing.Size(81, 20)
            Me.cmbPro.TabIndex = 95
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(505, 28)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(65, 12)
            Me.Label1.TabIndex = 3
            Me.Label1.Text = ""
            '
            'tabMain
            '
            Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.tabMain.Controls.Add(Me.pageRank)
            Me.tabMain.Controls.Add(Me.pageBaiduBack)
            Me.tabMain.Location = New System.Drawing.Point(12, 127)
            Me.tabMain.Name = "tabMain"
            Me.tabMain.SelectedIndex = 0
            Me.tabMain.Size = New System.Drawing.Size(1308, 622)
            Me.tabMain.TabIndex = 5
            '
            'pageRank
            '
            Me.pageRank.Controls.Add(Me.btnDel)
            Me.pageRank.Controls.Add(Me.btnAdd)
            Me.pageRank.Controls.Add(Me.cmbKwType)
            Me.pageRank.Controls.Add(Me.Label15)
            Me.pageRank.Controls.Add(Me.GroupBox2)
            Me.pageRank.Controls.Add(Me.GroupBox1)
            Me.pageRank.Location = New System.Drawing.Point(4, 22)
            Me.pageRank.Name = "pageRank"
            Me.pageRank.Padding = New System.Windows.Forms.Padding(3)
            Me.pageRank.Size = New System.Drawing.Size(1300, 596)
            Me.pageRank.TabIndex = 0
            Me.pageRank.Text = ""
            Me.pageRank.UseVisualStyleBackColor = True
            '
            'btnDel
            '
            Me.btnDel.Location = New System.Drawing.Point(233, 12)
            Me.btnDel.Name = "btnDel"
            Me.btnDel.Size = New System.Drawing.Size(45, 23)
            Me.btnDel.TabIndex = 105
            Me.btnDel.Text = ""
            Me.btnDel.UseVisualStyleBackColor = True
            '
            'btnAdd
            '
            Me.btnAdd.Location = New System.Drawing.Point(184, 12)
            Me.btnAdd.Name = "btnAdd"
            Me.btnAdd.Size = New System.Drawing.Size(45, 23)
            Me.btnAdd.TabIndex = 104
            Me.btnAdd.Text = ""
            Me.btnAdd.UseVisualStyleBackColor = True
            '
            'cmbKwType
            '
            Me.cmbKwType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbKwType.FormattingEnabled = True
            Me.cmbKwType.Location = New System.Drawing.Point(67, 14)
            Me.cmbKwType.Name = "cmbKwType"
            Me.cmbKwType.Size = New System.Drawing.Size(112, 20)
            Me.cmbKwType.TabIndex = 102
            '
            'Label15
            '
            Me.Label15.AutoSize = True
            Me.Label15.Location = New System.Drawing.Point(4, 17)
            Me.Label15.Name = "Label15"
            Me.Label15.Size = New System.Drawing.Size(65, 12)
            Me.Label15.TabIndex = 9
            Me.Label15.Text = ""
            '
            'GroupBox2
            '
            Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox2.Controls.Add(Me.btnSetDir)
            Me.GroupBox2.Controls.Add(Me.btnOpenDir)
            Me.GroupBox2.Controls.Add(Me.Label9)
            Me.GroupBox2.Controls.Add(Me.lblTask)
            Me.GroupBox2.Controls.Add(Me.btnSetTask)
            Me.GroupBox2.Controls.Add(Me.btnStartMulti)
            Me.GroupBox2.Controls.Add(Me.btnExpTxt)
            Me.GroupBox2.Controls.Add(Me.btnCount)
            Me.GroupBox2.Controls.Add(Me.btnExp)
            Me.GroupBox2.Controls.Add(Me.btnClearResult)
            Me.GroupBox2.Controls.Add(Me.btnStart)
            Me.GroupBox2.Controls.Add(Me.tabResult)
            Me.GroupBox2.Location = New System.Drawing.Point(283, 6)
            Me.GroupBox2.Name = "GroupBox2"
            Me.GroupBox2.Size = New System.Drawing.Size(1011, 584)
            Me.GroupBox2.TabIndex = 2
            Me.GroupBox2.TabStop = False
            Me.GroupBox2.Text = ""
            '
            'btnSetDir
            '
            Me.btnSetDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnSetDir.Location = New System.Drawing.Point(509, 549)
            Me.btnSetDir.Name = "btnSetDir"
            Me.btnSetDir.Size = New System.Drawing.Size(71, 26)
            Me.btnSetDir.TabIndex = 61
            Me.btnSetDir.Text = ""
            Me.btnSetDir.UseVisualStyleBackColor = True
            '
            'btnOpenDir
            '
            Me.btnOpenDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnOpenDir.Location = New System.Drawing.Point(425, 549)
            Me.btnOpenDir.Name = "btnOpenDir"
            Me.btnOpenDir.Size = New System.Drawing.Size(71, 26)
            Me.btnOpenDir.TabIndex = 60
            Me.btnOpenDir.Text = ""
            Me.btnOpenDir.UseVisualStyleBackColor = True
            '
            'Label9
            '
            Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label9.AutoSize = True
            Me.Label9.Location = New System.Drawing.Point(599, 557)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(59, 12)
            Me.Label9.TabIndex = 59
            Me.Label9.Text = ""
            '
            'lblTask
            '
            Me.lblTask.AutoSize = True
            Me.lblTask.Location = New System.Drawing.Point(832, 556)
            Me.lblTask.Name = "lblTask"
            Me.lblTask.Size = New System.Drawing.Size(0, 12)
            Me.lblTask.TabIndex = 58
            '
            'btnSetTask
            '
            Me.btnSetTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnSetTask.Location = New System.Drawing.Point(751, 549)
            Me.btnSetTask.Name = "btnSetTask"
            Me.btnSetTask.Size = New System.Drawing.Size(71, 26)
            Me.btnSetTask.TabIndex = 56
            Me.btnSetTask.Text = ""
            Me.btnSetTask.UseVisualStyleBackColor = True
            '
            'btnStartMulti
            '
            Me.btnStartMulti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnStartMulti.Location = New System.Drawing.Point(662, 549)
            Me.btnStartMulti.Name = "btnStartMulti"
            Me.btnStartMulti.Size = New System.Drawing.Size(71, 26)
            Me.btnStartMulti.TabIndex = 54
            Me.btnStartMulti.Text = ""
            Me.btnStartMulti.UseVisualStyleBackColor = True
            '
            'btnExpTxt
            '
            Me.btnExpTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnExpTxt.Location = New System.Drawing.Point(257, 549)
            Me.btnExpTxt.Name = "btnExpTxt"
            Me.btnExpTxt.Size = New System.Drawing.Size(71, 26)
            Me.btnExpTxt.TabIndex = 51
            Me.btnExpTxt.Text = ""
            Me.btnExpTxt.UseVisualStyleBackColor = True
            '
            'btnCount
            '
            Me.btnCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnCount.Location = New System.Drawing.Point(89, 549)
            Me.btnCount.Name = "btnCount"
            Me.btnCount.Size = New System.Drawing.Size(71, 26)
            Me.btnCount.TabIndex = 49
            Me.btnCount.Text = ""
            Me.btnCount.UseVisualStyleBackColor = True
            '
            'btnExp
            '
            Me.btnExp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnExp.Location = New System.Drawing.Point(341, 549)
            Me.btnExp.Name = "btnExp"
            Me.btnExp.Size = New System.Drawing.Size(71, 26)
            Me.btnExp.TabIndex = 52
            Me.btnExp.Text = ""
            Me.btnExp.UseVisualStyleBackColor = True
            '
            'btnClearResult
            '
            Me.btnClearResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnClearResult.Location = New System.Drawing.Point(173, 549)
            Me.btnClearResult.Name = "btnClearResult"
            Me.btnClearResult.Size = New System.Drawing.Size(71, 26)
            Me.btnClearResult.TabIndex = 50
            Me.btnClearResult.Text = ""
            Me.btnClearResult.UseVisualStyleBackColor = True
            '
            'btnStart
            '
            Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnStart.Location = New System.Drawing.Point(5, 549)
            Me.btnStart.Name = "btnStart"
            Me.btnStart.Size = New System.Drawing.Size(71, 26)
            Me.btnStart.TabIndex = 48
            Me.btnStart.Text = ResolveFromIndex(34278)
            Me.btnStart.UseVisualStyleBackColor = True
            '
            'tabResult
            '
            Me.tabResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.tabResult.Controls.Add(Me.pageRankResult)
            Me.tabResult.Controls.Add(Me.pageCollection)
            Me.tabResult.Controls.Add(Me.pageRankCount)
            Me.tabResult.Controls.Add(Me.pageNoRank)
            Me.tabResult.Location = New System.Drawing.Point(6, 20)
            Me.tabResult.Name = "tabResult"
            Me.tabResult.SelectedIndex = 0
            Me.tabResult.Size = New System.Drawing.Size(999, 522)
            Me.tabResult.TabIndex = 1
            '
            'pageRankResult
            '
            Me.pageRankResult.Controls.Add(Me.rankList)
            Me.pageRankResult.Location = New System.Drawing.Point(4, 22)
            Me.pageRankResult.Name = "pageRankResult"
            Me.pageRankResult.Padding = New System.Windows.Forms.Padding(3)
            Me.pageRankResult.Size = New System.Drawing.Size(991, 496)
            Me.pageRankResult.TabIndex = 0
            Me.pageRankResult.Text = ""
            Me.pageRankResult.UseVisualStyleBackColor = True
            '
            'rankList
            '
            Me.rankList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.rankList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
            Me.rankList.FullRowSelect = True
            Me.rankList.Location = New System.Drawing.Point(6, 6)
            Me.rankList.MultiSelect = False
            Me.rankList.Name = "rankList"
            Me.rankList.Size = New System.Drawing.Size(979, 484)
            Me.rankList.TabIndex = 25
            Me.rankList.UseCompatibleStateImageBehavior = False
            Me.rankList.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader1
            '
            Me.ColumnHeader1.Text = ""
            Me.ColumnHeader1.Width = 150
            '
            'ColumnHeader2
            '
            Me.ColumnHeader2.Text = ""
            Me.ColumnHeader2.Width = 100
            '
            'ColumnHeader3
            '
            Me.ColumnHeader3.Text = ""
            Me.ColumnHeader3.Width = 100
            '
            'ColumnHeader4
            '
            Me.ColumnHeader4.Text = ""
            Me.ColumnHeader4.Width = 100
            '
            'ColumnHeader5
            '
            Me.ColumnHeader5.Text = ""
            Me.ColumnHeader5.Width = 100
            '
            'ColumnHeader6
            '
            Me.ColumnHeader6.Text = ""
            Me.ColumnHeader6.Width = 100
            '
            'ColumnHeader7
            '
            Me.ColumnHeader7.Text = ""
            Me.ColumnHeader7.Width = 100
            '
            'ColumnHeader8
            '
            Me.ColumnHeader8.Text = ""
            Me.ColumnHeader8.Width = 100
            '
            'ColumnHeader9
            '
            Me.ColumnHeader9.Text = ""
            Me.ColumnHeader9.Width = 100
            '
            'ColumnHeader10
            '
            Me.ColumnHeader10.Text = ""
            Me.ColumnHeader10.Width = 100
            '
            'ColumnHeader11
            '
            Me.ColumnHeader11.Text = ""
            Me.ColumnHeader11.Width = 100
            '
            'pageCollection
            '
            Me.pageCollection.Controls.Add(Me.chuangyiList)
            Me.pageCollection.Location = New System.Drawing.Point(4, 22)
            Me.pageCollection.Name = "pageCollection"
            Me.pageCollection.Padding = New System.Windows.Forms.Padding(3)
            Me.pageCollection.Size = New System.Drawing.Size(991, 496)
            Me.pageCollection.TabIndex = 1
            Me.pageCollection.Text = ""
            Me.pageCollection.UseVisualStyleBackColor = True
            '
            'chuangyiList
            '
            Me.chuangyiList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.chuangyiList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader18, Me.ColumnHeader19})
            Me.chuangyiList.FullRowSelect = True
            Me.chuangyiList.Location = New System.Drawing.Point(6, 6)
            Me.chuangyiList.MultiSelect = False
            Me.chuangyiList.Name = "chuangyiList"
            Me.chuangyiList.Size = New System.Drawing.Size(979, 484)
            Me.chuangyiList.TabIndex = 27
            Me.chuangyiList.UseCompatibleStateImageBehavior = False
            Me.chuangyiList.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader12
            '
            Me.ColumnHeader12.Text = ""
            Me.ColumnHeader12.Width = 150
            '
            'ColumnHeader13
            '
            Me.ColumnHeader13.Text = ""
            Me.ColumnHeader13.Width = 0
            '
            'ColumnHeader14
            '
            Me.ColumnHeader14.Text = ""
            Me.ColumnHeader14.Width = 150
            '
            'ColumnHeader15
            '
            Me.ColumnHeader15.Text = ""
            Me.ColumnHeader15.Width = 200
            '
            'ColumnHeader16
            '
            Me.ColumnHeader16.Text = ""
            Me.ColumnHeader16.Width = 0
            '
            'ColumnHeader17
            '
            Me.ColumnHeader17.Text = ""
            Me.ColumnHeader17.Width = 250
            '
            'ColumnHeader18
            '
            Me.ColumnHeader18.Text = ""
            Me.ColumnHeader18.Width = 200
            '
            'ColumnHeader19
            '
            Me.ColumnHeader19.Text = ""
            Me.ColumnHeader19.Width = 0
            '
            'pageRankCount
            '
            Me.pageRankCount.Controls.Add(Me.rankCountList)
            Me.pageRankCount.Location = New System.Drawing.Point(4, 22)
            Me.pageRankCount.Name = "pageRankCount"
            Me.pageRankCount.Padding = New System.Windows.Forms.Padding(3)
            Me.pageRankCount.Size = New System.Drawing.Size(991, 496)
            Me.pageRankCount.TabIndex = 2
            Me.pageRankCount.Text = ""
            Me.pageRankCount.UseVisualStyleBackColor = True
            '
            'rankCountList
            '
            Me.rankCountList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.rankCountList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader20, Me.ColumnHeader21, Me.ColumnHeader22, Me.ColumnHeader23, Me.ColumnHeader24, Me.ColumnHeader25, Me.ColumnHeader26, Me.ColumnHeader27, Me.ColumnHeader28})
            Me.rankCountList.FullRowSelect = True
            Me.rankCountList.Location = New System.Drawing.Point(6, 6)
            Me.rankCountList.MultiSelect = False
            Me.rankCountList.Name = "rankCountList"
            Me.rankCountList.Size = New System.Drawing.Size(979, 484)
            Me.rankCountList.TabIndex = 31
            Me.rankCountList.UseCompatibleStateImageBehavior = False
            Me.rankCountList.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader20
            '
            Me.ColumnHeader20.Text = ""
            Me.ColumnHeader20.Width = 150
            '
            'ColumnHeader21
            '
            Me.ColumnHeader21.Text = ""
            Me.ColumnHeader21.Width = 250
            '
            'ColumnHeader22
            '
            Me.ColumnHeader22.Text = ""
            '
            'ColumnHeader23
            '
            Me.ColumnHeader23.Text = ""
            '
            'ColumnHeader24
            '
            Me.ColumnHeader24.Text = ""
            '
            'ColumnHeader25
            '
            Me.ColumnHeader25.Text = ""
            '
            'ColumnHeader26
            '
            Me.ColumnHeader26.Text = ""
            Me.ColumnHeader26.Width = 113
            '
            'ColumnHeader27
            '
            Me.ColumnHeader27.Text = ""
            Me.ColumnHeader27.Width = 113
            '
            'ColumnHeader28
            '
            Me.ColumnHeader28.Text = ""
            Me.ColumnHeader28.Width = 113
            '
            'pageNoRank
            '
            Me.pageNoRank.Controls.Add(Me.GroupBox4)
            Me.pageNoRank.Controls.Add(Me.GroupBox3)
            Me.pageNoRank.Location = New System.Drawing.Point(4, 22)
            Me.pageNoRank.Name = "pageNoRank"
            Me.pageNoRank.Padding = New System.Windows.Forms.Padding(3)
            Me.pageNoRank.Size = New System.Drawing.Size(991, 496)
            Me.pageNoRank.TabIndex = 3
            Me.pageNoRank.Text = ""
            Me.pageNoRank.UseVisualStyleBackColor = True
            '
            'GroupBox4
            '
            Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox4.Controls.Add(Me.btnSplit)
            Me.GroupBox4.Controls.Add(Me.txtResultKw)
            Me.GroupBox4.Controls.Add(Me.Label14)
            Me.GroupBox4.Controls.Add(Me.txtSplit)
            Me.GroupBox4.Controls.Add(Me.Label13)
            Me.GroupBox4.Controls.Add(Me.txtWaitSplitKw)
            Me.GroupBox4.Controls.Add(Me.Label12)
            Me.GroupBox4.Controls.Add(Me.Label11)
            Me.GroupBox4.Location = New System.Drawing.Point(345, 6)
            Me.GroupBox4.Name = "GroupBox4"
            Me.GroupBox4.Size = New System.Drawing.Size(640, 484)
            Me.GroupBox4.TabIndex = 10
            Me.GroupBox4.TabStop = False
            Me.GroupBox4.Text = ""
            '
            'btnSplit
            '
            Me.btnSplit.Location = New System.Drawing.Point(207, 74)
            Me.btnSplit.Name = "btnSplit"
            Me.btnSplit.Size = New System.Drawing.Size(75, 23)
            Me.btnSplit.TabIndex = 45
            Me.btnSplit.Text = ""
            Me.btnSplit.UseVisualStyleBackColor = True
            '
            'txtResultKw
            '
            Me.txtResultKw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtResultKw.Location = New System.Drawing.Point(18, 133)
            Me.txtResultKw.Multiline = True
            Me.txtResultKw.Name = "txtResultKw"
            Me.txtResultKw.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.txtResultKw.Size = New System.Drawing.Size(604, 345)
            Me.txtResultKw.TabIndex = 44
            Me.txtResultKw.WordWrap = False
            '
            'Label14
            '
            Me.Label14.AutoSize = True
            Me.Label14.Location = New System.Drawing.Point(16, 107)
            Me.Label14.Name = "Label14"
            Me.Label14.Size = New System.Drawing.Size(65, 12)
            Me.Label14.TabIndex = 15
            Me.Label14.Text = ""
            '
            'txtSplit
            '
            Me.txtSplit.Location = New System.Drawing.Point(87, 75)
            Me.txtSplit.Name = "txtSplit"
            Me.txtSplit.Size = New System.Drawing.Size(107, 21)
            Me.txtSplit.TabIndex = 14
            Me.txtSplit.Text = ""
            '
            'Label13
            '
            Me.Label13.AutoSize = True
            Me.Label13.Location = New System.Drawing.Point(16, 78)
            Me.Label13.Name = "Label13"
            Me.Label13.Size = New System.Drawing.Size(65, 12)
            Me.Label13.TabIndex = 13
            Me.Label13.Text = ""
            '
            'txtWaitSplitKw
            '
            Me.txtWaitSplitKw.Location = New System.Drawing.Point(87, 48)
            Me.txtWaitSplitKw.Name = "txtWaitSplitKw"
            Me.txtWaitSplitKw.Size = New System.Drawing.Size(535, 21)
            Me.txtWaitSplitKw.TabIndex = 12
            '
            'Label12
            '
            Me.Label12.AutoSize = True
            Me.Label12.Location = New System.Drawing.Point(16, 51)
            Me.Label12.Name = "Label12"
            Me.Label12.Size = New System.Drawing.Size(65, 12)
            Me.Label12.TabIndex = 10
            Me.Label12.Text = ""
            '
            'Label11
            '
            Me.Label11.AutoSize = True
            Me.Label11.Location = New System.Drawing.Point(16, 26)
            Me.Label11.Name = "Label11"
            Me.Label11.Size = New System.Drawing.Size(389, 12)
            Me.Label11.TabIndex = 9
            Me.Label11.Text = ""
            '
            'GroupBox3
            '
            Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.GroupBox3.Controls.Add(Me.txtNoRank)
            Me.GroupBox3.Controls.Add(Me.Label10)
            Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
            Me.GroupBox3.Name = "GroupBox3"
            Me.GroupBox3.Size = New System.Drawing.Size(333, 484)
            Me.GroupBox3.TabIndex = 9
            Me.GroupBox3.TabStop = False
            Me.GroupBox3.Text = ""
            '
            'txtNoRank
            '
            Me.txtNoRank.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtNoRank.Location = New System.Drawing.Point(6, 51)
            Me.txtNoRank.Multiline = True
            Me.txtNoRank.Name = "txtNoRank"
            Me.txtNoRank.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.txtNoRank.Size = New System.Drawing.Size(321, 427)
            Me.txtNoRank.TabIndex = 43
            Me.txtNoRank.WordWrap = False
            '
            'Label10
            '
            Me.Label10.AutoSize = True
            Me.Label10.Location = New System.Drawing.Point(16, 26)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(281, 12)
            Me.Label10.TabIndex = 9
            Me.Label10.Text = ""
            '
            'GroupBox1
            '
            Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.GroupBox1.Controls.Add(Me.txtFrom)
            Me.GroupBox1.Controls.Add(Me.Label6)
            Me.GroupBox1.Controls.Add(Me.Label5)
            Me.GroupBox1.Controls.Add(Me.btnClearKw)
            Me.GroupBox1.Controls.Add(Me.Label4)
            Me.GroupBox1.Controls.Add(Me.lblKwCount)
            Me.GroupBox1.Controls.Add(Me.txtKw)
            Me.GroupBox1.Location = New System.Drawing.Point(6, 48)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(271, 542)
            Me.GroupBox1.TabIndex = 1
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = ""
            '
            'txtFrom
            '
            Me.txtFrom.ForeColor = System.Drawing.Color.Red
            Me.txtFrom.Location = New System.Drawing.Point(68, 17)
            Me.txtFrom.Name = "txtFrom"
            Me.txtFrom.Size = New System.Drawing.Size(21, 21)
            Me.txtFrom.TabIndex = 99
            Me.txtFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'Label6
            '
            Me.Label6.AutoSize = True
            Me.Label6.Location = New System.Drawing.Point(94, 21)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(89, 12)
            Me.Label6.TabIndex = 51
            Me.Label6.Text = ""
            '
            'Label5
            '
            Me.Label5.AutoSize = True
            Me.Label5.Location = New System.Drawing.Point(34, 21)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(29, 12)
            Me.Label5.TabIndex = 49
            Me.Label5.Text = ""
            '
            'btnClearKw
            '
            Me.btnClearKw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnClearKw.Location = New System.Drawing.Point(202, 507)
            Me.btnClearKw.Name = "btnClearKw"
            Me.btnClearKw.Size = New System.Drawing.Size(63, 26)
            Me.btnClearKw.TabIndex = 47
            Me.btnClearKw.Text = ""
            Me.btnClearKw.UseVisualStyleBackColor = True
            '
            'Label4
            '
            Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label4.AutoSize = True
            Me.Label4.Location = New System.Drawing.Point(117, 515)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(83, 12)
            Me.Label4.TabIndex = 46
            Me.Label4.Text = ""
            '
            'lblKwCount
            '
            Me.lblKwCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblKwCount.AutoSize = True
            Me.lblKwCount.ForeColor = System.Drawing.Color.Red
            Me.lblKwCount.Location = New System.Drawing.Point(3, 515)
            Me.lblKwCount.Name = "lblKwCount"
            Me.lblKwCount.Size = New System.Drawing.Size(95, 12)
            Me.lblKwCount.TabIndex = 44
            Me.lblKwCount.Text = ""
            '
            'txtKw
            '
            Me.txtKw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtKw.Location = New System.Drawing.Point(6, 42)
            Me.txtKw.Multiline = True
            Me.txtKw.Name = "txtKw"
            Me.txtKw.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.txtKw.Size = New System.Drawing.Size(259, 458)
            Me.txtKw.TabIndex = 42
            Me.txtKw.WordWrap = False
            '
            'pageBaiduBack
            '
            Me.pageBaiduBack.Controls.Add(Me.Label21)
            Me.pageBaiduBack.Controls.Add(Me.Label20)
            Me.pageBaiduBack.Controls.Add(Me.Label19)
            Me.pageBaiduBack.Controls.Add(Me.Label18)
            Me.pageBaiduBack.Controls.Add(Me.btnSureLogin)
            Me.pageBaiduBack.Controls.Add(Me.Label3)
            Me.pageBaiduBack.Location = New System.Drawing.Point(4, 22)
            Me.pageBaiduBack.Name = "pageBaiduBack"
            Me.pageBaiduBack.Padding = New System.Windows.Forms.Padding(3)
            Me.pageBaiduBack.Size = New System.Drawing.Size(1300, 596)
            Me.pageBaiduBack.TabIndex = 1
            Me.pageBaiduBack.Text = ""
            Me.pageBaiduBack.UseVisualStyleBackColor = True
            '
            'Label21
            '
            Me.Label21.AutoSize = True
            Me.Label21.Font = New System.Drawing.Font("SimSun", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
            Me.Label21.ForeColor = System.Drawing.Color.Red
            Me.Label21.Location = New System.Drawing.Point(198, 286)
            Me.Label21.Name = "Label21"
            Me.Label21.Size = New System.Drawing.Size(226, 24)
            Me.Label21.TabIndex = 16
            Me.Label21.Text = ""
            Me.Label21.Visible = False
            '
            'Label20
            '
            Me.Label20.AutoSize = True
            Me.Label20.Font = New System.Drawing.Font("SimSun", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
            Me.Label20.ForeColor = System.Drawing.Color.Red
            Me.Label20.Location = New System.Drawing.Point(198, 366)
            Me.Label20.Name = "Label20"
            Me.Label20.Size = New System.Drawing.Size(226, 24)
            Me.Label20.TabIndex = 15
            Me.Label20.Text = ""
            '
            'Label19
            '
            Me.Label19.AutoSize = True
            Me.Label19.Font = New System.Drawing.Font("SimSun", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
            Me.Label19.ForeColor = System.Drawing.Color.Red
            Me.Label19.Location = New System.Drawing.Point(198, 286)
            Me.Label19.Name = "Label19"
            Me.Label19.Size = New System.Drawing.Size(1102, 24)
            Me.Label19.TabIndex = 14
            Me.Label19.Text = ""
            '
            'Label18
            '
            Me.Label18.AutoSize = True
            Me.Label18.Font = New System.Drawing.Font("SimSun", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
            Me.Label18.ForeColor = System.Drawing.Color.Red
            Me.Label18.Location = New System.Drawing.Point(198, 206)
            Me.Label18.Name = "Label18"
            Me.Label18.Size = New System.Drawing.Size(226, 24)
            Me.Label18.TabIndex = 13
            Me.Label18.Text = ""
            '
            'btnSureLogin
            '
            Me.btnSureLogin.Location = New System.Drawing.Point(595, 8)
            Me.btnSureLogin.Name = "btnSureLogin"
            Me.btnSureLogin.Size = New System.Drawing.Size(81, 23)
            Me.btnSureLogin.TabIndex = 12
            Me.btnSureLogin.Text = ""
            Me.btnSureLogin.UseVisualStyleBackColor = True
            '
            'Label3
            '
            Me.Label3.AutoSize = True
            Me.Label3.Font = New System.Drawing.Font("SimSun", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
            Me.Label3.ForeColor = System.Drawing.Color.Red
            Me.Label3.Location = New System.Drawing.Point(198, 126)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(586, 24)
            Me.Label3.TabIndex = 8
            Me.Label3.Text = ""
            '
            'StatusStrip1
            '
            Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
            Me.StatusStrip1.Location = New System.Drawing.Point(0, 752)
            Me.StatusStrip1.Name = "StatusStrip1"
            Me.StatusStrip1.Size = New System.Drawing.Size(1332, 22)
            Me.StatusStrip1.TabIndex = 6
            Me.StatusStrip1.Text = "StatusStrip1"
            '
            'lblStatus
            '
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Size = New System.Drawing.Size(0, 17)
            '
            'TabPage3
            '
            Me.TabPage3.Location = New System.Drawing.Point(4, 22)
            Me.TabPage3.Name = "TabPage3"
            Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage3.Size = New System.Drawing.Size(1300, 615)
            Me.TabPage3.TabIndex = 1
            Me.TabPage3.Text = ""
            Me.TabPage3.UseVisualStyleBackColor = True
            '
            'TabPage4
            '
            Me.TabPage4.Location = New System.Drawing.Point(4, 22)
            Me.TabPage4.Name = "TabPage4"
            Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage4.Size = New System.Drawing.Size(991, 515)
            Me.TabPage4.TabIndex = 0
            Me.TabPage4.Text = ""
            Me.TabPage4.UseVisualStyleBackColor = True
            '
            'TabPage2
            '
            Me.TabPage2.Location = New System.Drawing.Point(4, 22)
            Me.TabPage2.Name = "TabPage2"
            Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage2.Size = New System.Drawing.Size(991, 515)
            Me.TabPage2.TabIndex = 1
            Me.TabPage2.Text = ""
            Me.TabPage2.UseVisualStyleBackColor = True
            '
            'btnClearRes
            '
            Me.btnClearRes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnClearRes.Location = New System.Drawing.Point(830, 569)
            Me.btnClearRes.Name = "btnClearRes"
            Me.btnClearRes.Size = New System.Drawing.Size(63, 26)
            Me.btnClearRes.TabIndex = 49
            Me.btnClearRes.Text = ""
            Me.btnClearRes.UseVisualStyleBackColor = True
            '
            'btnExport
            '
            Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnExport.Location = New System.Drawing.Point(922, 569)
            Me.btnExport.Name = "btnExport"
            Me.btnExport.Size = New System.Drawing.Size(63, 26)
            Me.btnExport.TabIndex = 50
            Me.btnExport.Text = ""
            Me.btnExport.UseVisualStyleBackColor = True
            '
            'MenuStrip1
            '
            Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMenu, Me.mnuAbout})
            Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
            Me.MenuStrip1.Name = "MenuStrip1"
            Me.MenuStrip1.Size = New System.Drawing.Size(1332, 25)
            Me.MenuStrip1.TabIndex = 7
            Me.MenuStrip1.Text = "MenuStrip1"
            '
            'mnuMenu
            '
            Me.mnuMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInterval, Me.mnuLogin, Me.mnuPromo, Me.mnuBrowser})
            Me.mnuMenu.Name = "mnuMenu"
            Me.mnuMenu.Size = New System.Drawing.Size(44, 21)
            Me.mnuMenu.Text = ""
            '
            'mnuInterval
            '
            Me.mnuInterval.Name = "mnuInterval"
            Me.mnuInterval.Size = New System.Drawing.Size(160, 22)
            Me.mnuInterval.Text = ""
            '
            'mnuLogin
            '
            Me.mnuLogin.Name = "mnuLogin"
            Me.mnuLogin.Size = New System.Drawing.Size(160, 22)
            Me.mnuLogin.Text = ""
            '
            'mnuPromo
            '
            Me.mnuPromo.Name = "mnuPromo"
            Me.mnuPromo.Size = New System.Drawing.Size(160, 22)
            Me.mnuPromo.Text = ""
            '
            'mnuBrowser
            '
            Me.mnuBrowser.Name = "mnuBrowser"
            Me.mnuBrowser.Size = New System.Drawing.Size(160, 22)
            Me.mnuBrowser.Text = ""
            '
            'mnuAbout
            '
            Me.mnuAbout.Name = "mnuAbout"
            Me.mnuAbout.Size = New System.Drawing.Size(68, 21)
            Me.mnuAbout.Text = ""
            '
            'tmrRank
            '
            Me.tmrRank.Interval = 10
            '
            'tmrStatus
            '
            Me.tmrStatus.Interval = 5000
            '
            'frmMain
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = GetDefaultBackColor()
            Me.ClientSize = New System.Drawing.Size(1332, 774)
            Me.Controls.Add(Me.StatusStrip1)
            Me.Controls.Add(Me.MenuStrip1)
            Me.Controls.Add(Me.tabMain)
            Me.Controls.Add(Me.tabSet)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MainMenuStrip = Me.MenuStrip1
            Me.Name = "frmMain"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "店铺查排名"
            Me.tabSet.ResumeLayout(False)
            Me.TabPage1.ResumeLayout(False)
            Me.TabPage1.PerformLayout()
            Me.tabMain.ResumeLayout(False)
            Me.pageRank.ResumeLayout(False)
            Me.pageRank.PerformLayout()
            Me.GroupBox2.ResumeLayout(False)
            Me.GroupBox2.PerformLayout()
            Me.tabResult.ResumeLayout(False)
            Me.pageRankResult.ResumeLayout(False)
            Me.pageCollection.ResumeLayout(False)
            Me.pageRankCount.ResumeLayout(False)
            Me.pageNoRank.ResumeLayout(False)
            Me.GroupBox4.ResumeLayout(False)
            Me.GroupBox4.PerformLayout()
            Me.GroupBox3.ResumeLayout(False)
            Me.GroupBox3.PerformLayout()
            Me.GroupBox1.ResumeLayout(False)
            Me.GroupBox1.PerformLayout()
            Me.pageBaiduBack.ResumeLayout(False)
            Me.pageBaiduBack.PerformLayout()
            Me.StatusStrip1.ResumeLayout(False)
            Me.StatusStrip1.PerformLayout()
            Me.MenuStrip1.ResumeLayout(False)
            Me.MenuStrip1.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class
End Namespace
