''' <summary>
''' Drives Form1's scrolling and zooming keys through its KeyDown and KeyUp handlers and checks
''' draw_beg, picture_step and what Esc restores. Each test starts from 打开主页 with draw_beg at 1, the
''' newest bar, and iii as the oldest; every move clamps to that range.
''' </summary>
<TestFixture>
Public Class 移动Tests

    <SetUp>
    Public Sub 主页()
        打开主页()
    End Sub

    ''' <summary>Each auto-repeated KeyDown moves the view one bar further than the last.</summary>
    Private Sub 按住(ByVal k As Keys, ByVal 次数 As Integer)
        For i As Integer = 1 To 次数
            引发(窗体, "KeyDown", New KeyEventArgs(k))
        Next
        引发(窗体, "KeyUp", New KeyEventArgs(k))
        ' KeyUp must zero the counter, or the next hold would start at the old speed.
        Assert.That(n_移动K线速率, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub 渐快式左右移不越过首尾()
        按住(Keys.Control Or Keys.Left, 3)
        ' Each KeyDown's step equals the counter, 1, 2, 3, so the view moves 6 bars, from 1 to 7.
        Assert.That(draw_beg, Iz.EqualTo(1 + 1 + 2 + 3))
        按住(Keys.Control Or Keys.Right, 2)
        Assert.That(draw_beg, Iz.EqualTo(7 - 1 - 2))
        按住(Keys.Control Or Keys.Right, 3)
        ' 4 - 1 - 2 - 3 would fall below 1, so the move stops at the newest bar.
        Assert.That(draw_beg, Iz.EqualTo(1))
        draw_beg = iii - 2
        按住(Keys.Control Or Keys.Left, 3)
        Assert.That(draw_beg, Iz.EqualTo(iii))
    End Sub

    <Test>
    Public Sub 大渐快式左右移步子更大()
        按住(Keys.Shift Or Keys.Left, 2)
        ' Shift steps are five bars per count: 5, then 10.
        Assert.That(draw_beg, Iz.EqualTo(1 + 5 + 10))
        按住(Keys.Shift Or Keys.Right, 1)
        Assert.That(draw_beg, Iz.EqualTo(16 - 5))
        按住(Keys.Shift Or Keys.Right, 2)
        Assert.That(draw_beg, Iz.EqualTo(1))
        ' One five-bar step from iii - 4 would overshoot, so draw_beg stops at iii.
        draw_beg = iii - 4
        按住(Keys.Shift Or Keys.Left, 1)
        Assert.That(draw_beg, Iz.EqualTo(iii))
    End Sub

    <Test>
    Public Sub 上页下页翻一屏()
        Dim 一屏 As Integer = view_i
        按键(Keys.PageUp)
        Assert.That(draw_beg, Iz.EqualTo(1 + 一屏))
        Assert.That(CDate(stockdate(draw_beg)), Iz.LessThan(CDate(stockdate(1))))
        按键(Keys.PageDown)
        按键(Keys.PageDown)
        Assert.That(draw_beg, Iz.EqualTo(1))
        ' From the oldest bar PageUp has nowhere to go and leaves draw_beg unchanged.
        draw_beg = iii
        RefreshScreen()
        按键(Keys.PageUp)
        Assert.That(draw_beg, Iz.EqualTo(iii))
    End Sub

    <Test>
    Public Sub 向上放大向下缩小到头为止()
        Dim i As Integer
        ' Up raises picture_step by one up to 10, then by four, and stops at 22.
        For Each 步 As Integer In {9, 10, 14, 18, 22, 22}
            按键(Keys.Up)
            Assert.That(picture_step, Iz.EqualTo(步))
        Next
        For i = 1 To 20
            按键(Keys.Down)
        Next
        Assert.That(picture_step, Iz.EqualTo(1))
        按键(Keys.Up)
        Assert.That(picture_step, Iz.EqualTo(2))
        ' Up and Down zoom only while no Left or Right key is held.
        引发(窗体, "KeyDown", New KeyEventArgs(Keys.Left))
        引发(窗体, "KeyDown", New KeyEventArgs(Keys.Up))
        Assert.That(picture_step, Iz.EqualTo(2))
        引发(窗体, "KeyUp", New KeyEventArgs(Keys.Left))
    End Sub

    <Test>
    Public Sub Esc回到开始的主页()
        按键(Keys.F8)
        按住(Keys.Control Or Keys.Left, 2)
        按键(Keys.Left)
        ' Another code is left current, yet Esc must still reload sh1a0001.
        stockcode = "sh600000"
        get_snamei_on = 0
        按键(Keys.Escape)
        Assert.That(zq_开关, Iz.EqualTo("日"))
        Assert.That(str标题, Iz.EqualTo("养老金大盘分析系统日K"))
        Assert.That(draw_beg, Iz.EqualTo(1))
        Assert.That(FindPriceState, Iz.False)
        Assert.That(窗体.Text, Does.Contain("[sh1a0001  日K线]"))
    End Sub
End Class
