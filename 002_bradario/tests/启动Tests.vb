<TestFixture>
Public Class 启动Tests

    ''' <summary>
    ''' FormSerial shows the serial (the drive does not answer here, so zqhse's own fallback), runs
    ''' the start and opens Form1; closing Form1 closes FormSerial, the form that holds 002 open.
    ''' </summary>
    <Test>
    Public Sub FormSerial启动并随Form1关闭()
        安装样本()
        窗体.Dispose()
        picture_step = 0
        Dim 主窗体 As FormSerial = Global.bradario.My.MyProject.Forms.FormSerial
        主窗体.Show()
        Application.DoEvents()
        Assert.That(主窗体.TextBox1.Text, Iz.EqualTo(se39))
        Assert.That(se39, Does.StartWith("555555555555555555"))
        Assert.That(窗体.Visible, Iz.True)
        Assert.That(iii, Iz.GreaterThan(1000))
        Assert.That(窗体.Text, Does.Contain("[sh1a0001  日K线]"))
        窗体.Close()
        Assert.That(主窗体.IsDisposed, Iz.True)
    End Sub
End Class
