Partial Class Form1
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Pic1_width = New System.Windows.Forms.SplitContainer
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.line2 = New System.Windows.Forms.Label
        Me.line1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.text_jishushuoming = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Pic_CloseInfo2 = New System.Windows.Forms.PictureBox
        Me.Pic_CloseInfo1 = New System.Windows.Forms.PictureBox
        Me.List4 = New System.Windows.Forms.ListBox
        Me.Text_InputCode = New System.Windows.Forms.TextBox
        Me.Text_InputName = New System.Windows.Forms.TextBox
        Me.常规功能ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.分析周期ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.日ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.周ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.月ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.退出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.特色指标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.波段乖离线ToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator
        Me.买卖Ｋ线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ＡmoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.每日追涨ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.预备股票池ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.波段寻底ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.盛波组合提示须经验控制风险ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.数据管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.收盘数据安装ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.免责条款ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.备忘录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.操作按键指南ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.关于本系统ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Pic1_width.Panel1.SuspendLayout()
        Me.Pic1_width.Panel2.SuspendLayout()
        Me.Pic1_width.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_CloseInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_CloseInfo1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pic1_width
        '
        Me.Pic1_width.BackColor = System.Drawing.Color.White
        Me.Pic1_width.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic1_width.Location = New System.Drawing.Point(0, 25)
        Me.Pic1_width.Name = "Pic1_width"
        '
        'Pic1_width.Panel1
        '
        Me.Pic1_width.Panel1.Controls.Add(Me.Label2)
        Me.Pic1_width.Panel1.Controls.Add(Me.Label1)
        Me.Pic1_width.Panel1.Controls.Add(Me.line2)
        Me.Pic1_width.Panel1.Controls.Add(Me.line1)
        Me.Pic1_width.Panel1.Controls.Add(Me.PictureBox1)
        '
        'Pic1_width.Panel2
        '
        Me.Pic1_width.Panel2.Controls.Add(Me.text_jishushuoming)
        Me.Pic1_width.Panel2.Controls.Add(Me.TextBox1)
        Me.Pic1_width.Panel2.Controls.Add(Me.Pic_CloseInfo2)
        Me.Pic1_width.Panel2.Controls.Add(Me.Pic_CloseInfo1)
        Me.Pic1_width.Panel2.Controls.Add(Me.List4)
        Me.Pic1_width.Panel2.Controls.Add(Me.Text_InputCode)
        Me.Pic1_width.Panel2.Controls.Add(Me.Text_InputName)
        Me.Pic1_width.Size = New System.Drawing.Size(932, 687)
        Me.Pic1_width.SplitterDistance = 609
        Me.Pic1_width.TabIndex = 7
        Me.Pic1_width.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Red
        Me.Label2.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(5, 372)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 17)
        Me.Label2.TabIndex = 74
        Me.Label2.Text = "窗"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Green
        Me.Label1.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(4, 248)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 16)
        Me.Label1.TabIndex = 73
        Me.Label1.Text = "窗"
        '
        'line2
        '
        Me.line2.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.line2.Location = New System.Drawing.Point(-65, 359)
        Me.line2.Name = "line2"
        Me.line2.Size = New System.Drawing.Size(568, 2)
        Me.line2.TabIndex = 3
        '
        'line1
        '
        Me.line1.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.line1.Location = New System.Drawing.Point(-63, 237)
        Me.line1.Name = "line1"
        Me.line1.Size = New System.Drawing.Size(568, 2)
        Me.line1.TabIndex = 2
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(609, 687)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'text_jishushuoming
        '
        Me.text_jishushuoming.BackColor = System.Drawing.SystemColors.Window
        Me.text_jishushuoming.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.text_jishushuoming.Font = New System.Drawing.Font("KaiTi", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.text_jishushuoming.ForeColor = System.Drawing.SystemColors.WindowText
        Me.text_jishushuoming.Location = New System.Drawing.Point(25, 135)
        Me.text_jishushuoming.MaxLength = 0
        Me.text_jishushuoming.Multiline = True
        Me.text_jishushuoming.Name = "text_jishushuoming"
        Me.text_jishushuoming.ReadOnly = True
        Me.text_jishushuoming.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.text_jishushuoming.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.text_jishushuoming.Size = New System.Drawing.Size(197, 275)
        Me.text_jishushuoming.TabIndex = 196
        Me.text_jishushuoming.TabStop = False
        Me.text_jishushuoming.Text = resources.GetString("text_jishushuoming.Text")
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.Font = New System.Drawing.Font("SimSun", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(172, 448)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(67, 26)
        Me.TextBox1.TabIndex = 72
        Me.TextBox1.Visible = False
        '
        'Pic_CloseInfo2
        '
        Me.Pic_CloseInfo2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_CloseInfo2.Location = New System.Drawing.Point(81, 36)
        Me.Pic_CloseInfo2.Name = "Pic_CloseInfo2"
        Me.Pic_CloseInfo2.Size = New System.Drawing.Size(139, 93)
        Me.Pic_CloseInfo2.TabIndex = 71
        Me.Pic_CloseInfo2.TabStop = False
        '
        'Pic_CloseInfo1
        '
        Me.Pic_CloseInfo1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_CloseInfo1.Location = New System.Drawing.Point(24, 36)
        Me.Pic_CloseInfo1.Name = "Pic_CloseInfo1"
        Me.Pic_CloseInfo1.Size = New System.Drawing.Size(55, 92)
        Me.Pic_CloseInfo1.TabIndex = 70
        Me.Pic_CloseInfo1.TabStop = False
        '
        'List4
        '
        Me.List4.FormattingEnabled = True
        Me.List4.ItemHeight = 12
        Me.List4.Location = New System.Drawing.Point(228, 358)
        Me.List4.Name = "List4"
        Me.List4.Size = New System.Drawing.Size(72, 52)
        Me.List4.Sorted = True
        Me.List4.TabIndex = 69
        Me.List4.Visible = False
        '
        'Text_InputCode
        '
        Me.Text_InputCode.BackColor = System.Drawing.Color.White
        Me.Text_InputCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text_InputCode.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Text_InputCode.Location = New System.Drawing.Point(86, 424)
        Me.Text_InputCode.Multiline = True
        Me.Text_InputCode.Name = "Text_InputCode"
        Me.Text_InputCode.Size = New System.Drawing.Size(134, 21)
        Me.Text_InputCode.TabIndex = 68
        '
        'Text_InputName
        '
        Me.Text_InputName.BackColor = System.Drawing.Color.White
        Me.Text_InputName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text_InputName.Location = New System.Drawing.Point(25, 424)
        Me.Text_InputName.Multiline = True
        Me.Text_InputName.Name = "Text_InputName"
        Me.Text_InputName.ReadOnly = True
        Me.Text_InputName.Size = New System.Drawing.Size(62, 21)
        Me.Text_InputName.TabIndex = 67
        Me.Text_InputName.Text = "输入代码:"
        '
        '常规功能ToolStripMenuItem
        '
        Me.常规功能ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.分析周期ToolStripMenuItem, Me.退出ToolStripMenuItem})
        Me.常规功能ToolStripMenuItem.Name = "常规功能ToolStripMenuItem"
        Me.常规功能ToolStripMenuItem.Size = New System.Drawing.Size(68, 21)
        Me.常规功能ToolStripMenuItem.Text = "常规功能"
        '
        '分析周期ToolStripMenuItem
        '
        Me.分析周期ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.日ToolStripMenuItem, Me.周ToolStripMenuItem, Me.月ToolStripMenuItem})
        Me.分析周期ToolStripMenuItem.Name = "分析周期ToolStripMenuItem"
        Me.分析周期ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.分析周期ToolStripMenuItem.Text = "分析周期"
        '
        '日ToolStripMenuItem
        '
        Me.日ToolStripMenuItem.Name = "日ToolStripMenuItem"
        Me.日ToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.日ToolStripMenuItem.Text = "日 (F8)"
        '
        '周ToolStripMenuItem
        '
        Me.周ToolStripMenuItem.Name = "周ToolStripMenuItem"
        Me.周ToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.周ToolStripMenuItem.Text = "周 (F8)"
        '
        '月ToolStripMenuItem
        '
        Me.月ToolStripMenuItem.Name = "月ToolStripMenuItem"
        Me.月ToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.月ToolStripMenuItem.Text = "月 (F8)"
        '
        '退出ToolStripMenuItem
        '
        Me.退出ToolStripMenuItem.Name = "退出ToolStripMenuItem"
        Me.退出ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.退出ToolStripMenuItem.Text = "退出"
        '
        '特色指标ToolStripMenuItem
        '
        Me.特色指标ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripMenuItem1, Me.波段乖离线ToolStripMenuItem, Me.买卖Ｋ线ToolStripMenuItem, Me.ＡmoutToolStripMenuItem, Me.VolToolStripMenuItem})
        Me.特色指标ToolStripMenuItem.Name = "特色指标ToolStripMenuItem"
        Me.特色指标ToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.特色指标ToolStripMenuItem.Text = "指标"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItem7.Text = "UpTrend Flow (做多量能)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItem1.Text = "DownTrend Flow  (做空量能)"
        '
        '波段乖离线ToolStripMenuItem
        '
        Me.波段乖离线ToolStripMenuItem.Name = "波段乖离线ToolStripMenuItem"
        Me.波段乖离线ToolStripMenuItem.Size = New System.Drawing.Size(234, 6)
        '
        '买卖Ｋ线ToolStripMenuItem
        '
        Me.买卖Ｋ线ToolStripMenuItem.Name = "买卖Ｋ线ToolStripMenuItem"
        Me.买卖Ｋ线ToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.买卖Ｋ线ToolStripMenuItem.Text = "买卖Ｋ线"
        '
        'ＡmoutToolStripMenuItem
        '
        Me.ＡmoutToolStripMenuItem.Name = "ＡmoutToolStripMenuItem"
        Me.ＡmoutToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.ＡmoutToolStripMenuItem.Text = "Amount"
        '
        'VolToolStripMenuItem
        '
        Me.VolToolStripMenuItem.Name = "VolToolStripMenuItem"
        Me.VolToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.VolToolStripMenuItem.Text = "Vol"
        '
        '每日追涨ToolStripMenuItem
        '
        Me.每日追涨ToolStripMenuItem.Name = "每日追涨ToolStripMenuItem"
        Me.每日追涨ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.每日追涨ToolStripMenuItem.Text = "每日追涨"
        '
        '预备股票池ToolStripMenuItem
        '
        Me.预备股票池ToolStripMenuItem.Name = "预备股票池ToolStripMenuItem"
        Me.预备股票池ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.预备股票池ToolStripMenuItem.Text = "小波段追涨"
        '
        '波段寻底ToolStripMenuItem
        '
        Me.波段寻底ToolStripMenuItem.Name = "波段寻底ToolStripMenuItem"
        Me.波段寻底ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.波段寻底ToolStripMenuItem.Text = "波段寻底"
        '
        '富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem
        '
        Me.富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem.Name = "富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem"
        Me.富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem.Size = New System.Drawing.Size(334, 22)
        Me.富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem.Text = "富贵险中求(仅适合敢冒风险求暴利有经验投资人)"
        '
        '黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1
        '
        Me.黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1.Name = "黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1"
        Me.黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1.Size = New System.Drawing.Size(334, 22)
        Me.黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1.Text = "黄金搭挡粗略提示(须经验控制风险)"
        '
        '盛波组合提示须经验控制风险ToolStripMenuItem1
        '
        Me.盛波组合提示须经验控制风险ToolStripMenuItem1.Name = "盛波组合提示须经验控制风险ToolStripMenuItem1"
        Me.盛波组合提示须经验控制风险ToolStripMenuItem1.Size = New System.Drawing.Size(334, 22)
        Me.盛波组合提示须经验控制风险ToolStripMenuItem1.Text = "盛波组合提示(须经验控制风险)"
        '
        '数据管理ToolStripMenuItem
        '
        Me.数据管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.收盘数据安装ToolStripMenuItem})
        Me.数据管理ToolStripMenuItem.Name = "数据管理ToolStripMenuItem"
        Me.数据管理ToolStripMenuItem.Size = New System.Drawing.Size(68, 21)
        Me.数据管理ToolStripMenuItem.Text = "收盘作业"
        '
        '收盘数据安装ToolStripMenuItem
        '
        Me.收盘数据安装ToolStripMenuItem.Name = "收盘数据安装ToolStripMenuItem"
        Me.收盘数据安装ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.收盘数据安装ToolStripMenuItem.Text = "安装收盘数据"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.常规功能ToolStripMenuItem, Me.特色指标ToolStripMenuItem, Me.数据管理ToolStripMenuItem, Me.ToolStripMenuItem2, Me.备忘录ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(932, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.免责条款ToolStripMenuItem1})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(68, 21)
        Me.ToolStripMenuItem2.Text = "免责条款"
        '
        '免责条款ToolStripMenuItem1
        '
        Me.免责条款ToolStripMenuItem1.Name = "免责条款ToolStripMenuItem1"
        Me.免责条款ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.免责条款ToolStripMenuItem1.Text = "免责条款"
        '
        '备忘录ToolStripMenuItem
        '
        Me.备忘录ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.操作按键指南ToolStripMenuItem1, Me.关于本系统ToolStripMenuItem})
        Me.备忘录ToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.备忘录ToolStripMenuItem.Name = "备忘录ToolStripMenuItem"
        Me.备忘录ToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.备忘录ToolStripMenuItem.Text = "帮助"
        '
        '操作按键指南ToolStripMenuItem1
        '
        Me.操作按键指南ToolStripMenuItem1.Name = "操作按键指南ToolStripMenuItem1"
        Me.操作按键指南ToolStripMenuItem1.Size = New System.Drawing.Size(148, 22)
        Me.操作按键指南ToolStripMenuItem1.Text = "操作按键指南"
        '
        '关于本系统ToolStripMenuItem
        '
        Me.关于本系统ToolStripMenuItem.Name = "关于本系统ToolStripMenuItem"
        Me.关于本系统ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.关于本系统ToolStripMenuItem.Text = "关于本系统"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(932, 712)
        Me.Controls.Add(Me.Pic1_width)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Pic1_width.Panel1.ResumeLayout(False)
        Me.Pic1_width.Panel2.ResumeLayout(False)
        Me.Pic1_width.Panel2.PerformLayout()
        Me.Pic1_width.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_CloseInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_CloseInfo1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pic1_width As System.Windows.Forms.SplitContainer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Text_InputCode As System.Windows.Forms.TextBox
    Friend WithEvents Text_InputName As System.Windows.Forms.TextBox
    Friend WithEvents line2 As System.Windows.Forms.Label
End Class
