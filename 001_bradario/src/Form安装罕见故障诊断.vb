''' <summary>
''' On load, clears TextBox1, then lists every non-empty WrongInfo entry from indices 1 to 16, each
''' followed by 换行符, and appends 密码二进制全文 last.
''' </summary>
Public Class Form安装罕见故障诊断

    Private Sub Form安装罕见故障诊断_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mIndex As Integer
        Me.TextBox1.Text = ""
        For mIndex = 1 To 16
            If WrongInfo(mIndex) <> "" Then Me.TextBox1.Text = Me.TextBox1.Text & WrongInfo(mIndex) & 换行符
        Next
        Me.TextBox1.Text = Me.TextBox1.Text & 密码二进制全文
    End Sub
End Class
