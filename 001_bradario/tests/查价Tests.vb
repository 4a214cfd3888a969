<TestFixture>
Public Class 查价Tests

    <SetUp>
    Public Sub 主页()
        打开主页()
    End Sub

    ''' <summary>
    ''' The first Left or Right puts the cursor on draw_beg; Left then goes to older bars up to
    ''' draw_beg + view_i - 1 - picture_beg, Right back but not past draw_beg; Home and End jump.
    ''' </summary>
    <Test>
    Public Sub 左右键与Home和End的光标边界()
        按键(Keys.Right)
        Assert.That(FindPriceState, Iz.True)
        Assert.That(find_k, Iz.EqualTo(draw_beg))
        按键(Keys.Left)
        按键(Keys.Left)
        Assert.That(find_k, Iz.EqualTo(3))
        Assert.That(FindpriceLine_x, Iz.EqualTo(x00 - 2 * picture_step))
        For i As Integer = 1 To 4
            按键(Keys.Right)
        Next
        Assert.That(find_k, Iz.EqualTo(draw_beg))
        按键(Keys.Home)
        Assert.That(find_k, Iz.EqualTo(draw_beg + view_i - 1 - picture_beg))
        Assert.That(FindpriceLine_x, Iz.EqualTo(i_x(find_k)))
        按键(Keys.Left)
        按键(Keys.Left)
        Assert.That(find_k, Iz.EqualTo(draw_beg + view_i - 1 - picture_beg))
        按键(Keys.End)
        Assert.That(find_k, Iz.EqualTo(draw_beg))
        Assert.That(FindpriceLine_x, Iz.EqualTo(x00))
    End Sub

    ''' <summary>
    ''' The info box shows the change from the bar before: a + sign in red when the close rose, a -
    ''' sign otherwise, with a leading space above +1 %. The oldest bar has none before it: no change.
    ''' </summary>
    <Test>
    Public Sub 信息框的涨跌幅()
        find_k = 1
        For Each 例 As String() In {({"110", "100", " +10%"}), ({"100.5", "100", "+.5%"}), ({"90", "100", "-10%"})}
            price(1) = 例(0)
            price(2) = 例(1)
            画面(窗体.Pic_CloseInfo2).Dispose()
            Assert.That(ms(2), Iz.EqualTo(例(2)))
        Next
        ms(2) = ""
        find_k = iii
        price(iii + 1) = 0
        画面(窗体.Pic_CloseInfo2).Dispose()
        Assert.That(ms(2), Iz.Empty)
    End Sub
End Class
