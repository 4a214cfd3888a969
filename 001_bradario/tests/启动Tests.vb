<TestFixture>
Public Class 启动Tests

    ''' <summary>Form1 is made anew, so its Load runs the start once more.</summary>
    Private Sub 重新启动()
        窗体.Dispose()
        窗体.Show()
        Application.DoEvents()
    End Sub

    <Test>
    Public Sub 启动后显示上证综指日K()
        安装样本()
        picture_step = 0
        重新启动()
        Assert.That(iii, Iz.GreaterThan(1000))
        Assert.That(窗体.Text, Does.Contain("[sh1a0001  日K线]"))
        Assert.That(点数(画面(窗体.PictureBox1), XLine.Xline11_y, 窗体.line1.Top, Color.Red, Color.Lime), Iz.GreaterThan(500))
    End Sub

    ''' <summary>
    ''' Days after u_期限 are not loaded: at 0, as on a plain start, the frame shows no candles.
    ''' </summary>
    <Test>
    Public Sub 使用期限之后的数据不载入()
        安装样本()
        Try
            u_期限 = 0
            重新启动()
            Assert.That(iii, Iz.EqualTo(0))
            Assert.That(点数(画面(窗体.PictureBox1), XLine.Xline11_y, 窗体.line1.Top, Color.Red, Color.Lime), Iz.EqualTo(0))
            u_期限 = 11000
            返回上一主页()
            Assert.That(CDate(stockdate(1)), Iz.LessThanOrEqualTo(DateAdd("d", 11000, datebeg)))
            Assert.That(CDate(stockdate(1)), Iz.GreaterThan(DateAdd("d", 10990, datebeg)))
        Finally
            u_期限 = 11580
        End Try
    End Sub
End Class
