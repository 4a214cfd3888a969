Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents line1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents List4 As System.Windows.Forms.ListBox
    Friend WithEvents Pic_CloseInfo2 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_CloseInfo1 As System.Windows.Forms.PictureBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents 常规功能ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 分析周期ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 日ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 周ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 月ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 退出ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 特色指标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 波段乖离线ToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 买卖Ｋ线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ＡmoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 数据管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 收盘数据安装ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents 商业用选股系统ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 每日追涨ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 波段寻底ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 高技巧类选股系统ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 富贵险中求仅适合敢冒风险求暴利有经验投资人ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 黄金搭挡粗略提示须经验控制风险ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 盛波组合提示须经验控制风险ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 预备股票池ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 备忘录ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 操作按键指南ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于本系统ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents text_jishushuoming As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 免责条款ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents aea01 As Class4
End Class
