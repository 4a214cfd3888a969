<TestFixture>
Public Class 指标Tests

    <SetUp>
    Public Sub 主页()
        打开主页()
    End Sub

    ''' <summary>
    ''' Each indicator, alone in panel 2 and then in panel 3, draws from the data below the panel's
    ''' header in its own colours.
    ''' </summary>
    <Test>
    Public Sub 五种指标在二号窗和三号窗画出()
        Dim 颜色 As New Dictionary(Of String, Color()) From {
            {"metadata_buy", {Color.Yellow}}, {"metadata_sale", {Color.LightGreen}},
            {"成交量", {Color.Red, Color.Lime}}, {"成交额", {Color.Red, Color.Lime}},
            {"买卖K线", {Color.Red, Color.Lime, Color.Yellow, Color.LightBlue}}}
        Dim bmp As Bitmap
        For Each name As String In 颜色.Keys
            pic2_indexname = name
            pic3_indexname = "其他"
            Data_Initialize(stockcode, fq_开关, zq_开关)
            bmp = 画面(窗体.PictureBox1)
            Assert.That(点数(bmp, XLine.xline21_y + 1, 窗体.line2.Top - 1, 颜色(name)), Iz.GreaterThan(100), name & " 二号窗")
            Assert.That(点数(bmp, XLine.xline31_y + 1, view_y, 颜色(name)), Iz.EqualTo(0), name & " 三号窗空")
            pic3_indexname = name
            pic2_indexname = "其他"
            bmp = 画面(窗体.PictureBox1)
            Assert.That(点数(bmp, XLine.xline31_y + 1, view_y, 颜色(name)), Iz.GreaterThan(100), name & " 三号窗")
            Assert.That(点数(bmp, XLine.xline21_y + 1, 窗体.line2.Top - 1, 颜色(name)), Iz.EqualTo(0), name & " 二号窗空")
        Next
    End Sub

    ''' <summary>
    ''' F8 goes 日, 周, 月 and back to 日. A week or a month bar holds the open of its first day, the
    ''' close of its last, the highest high, the lowest low and the summed volume.
    ''' </summary>
    <Test>
    Public Sub F8依次显示周K月K日K()
        Dim n As Integer = iii
        Dim 日期(n) As Date, 开(n), 高(n), 低(n), 收(n), 量(n) As Double
        Dim i As Integer
        For i = 1 To n
            日期(i) = stockdate(i) : 开(i) = price_open(i) : 高(i) = price_high(i)
            低(i) = price_low(i) : 收(i) = price(i) : 量(i) = vol2(i)
        Next
        For Each 周期 As String In {"周", "月"}
            按键(Keys.F8)
            Assert.That(zq_开关, Iz.EqualTo(周期))
            Assert.That(窗体.Text, Does.Contain("日K线".Replace("日", 周期)))
            ' The newest bar gathers the days that share its week (from Sunday) or its month.
            Dim 同期 = Function(d As Date) If(周期 = "周", d.AddDays(-d.DayOfWeek), New Date(d.Year, d.Month, 1))
            Dim k As Integer = 1
            While k < n AndAlso 同期(日期(k + 1)) = 同期(日期(1))
                k += 1
            End While
            Assert.That(price(1), Iz.EqualTo(收(1)))
            Assert.That(price_open(1), Iz.EqualTo(开(k)))
            Assert.That(price_high(1), Iz.EqualTo(高.Skip(1).Take(k).Max()))
            Assert.That(price_low(1), Iz.EqualTo(低.Skip(1).Take(k).Min()))
            Assert.That(vol2(1), Iz.EqualTo(量.Skip(1).Take(k).Sum()).Within(1))
            Assert.That(CDate(stockdate(2)), Iz.EqualTo(日期(k + 1)))
            Assert.That(iii, Iz.EqualTo(日期.Skip(1).Select(同期).Distinct().Count()))
            Assert.That(点数(画面(窗体.PictureBox1), XLine.Xline11_y, 窗体.line1.Top, Color.Red, Color.Lime), Iz.GreaterThan(100))
        Next
        按键(Keys.F8)
        Assert.That(zq_开关, Iz.EqualTo("日"))
        Assert.That(iii, Iz.EqualTo(n))
    End Sub

    ''' <summary>Typed vol and amount go to the panel index_区域_control names, and only to 2 or 3.</summary>
    <Test>
    Public Sub 输入vol与amount换指标窗()
        index_区域_control = 2
        输入("vol")
        Assert.That(pic2_indexname, Iz.EqualTo("成交量"))
        index_区域_control = 3
        输入(" AMOUNT ")
        Assert.That(pic3_indexname, Iz.EqualTo("成交额"))
        Assert.That(pic2_indexname, Iz.EqualTo("成交量"))
        index_区域_control = 0
        输入("amount")
        Assert.That(pic2_indexname, Iz.EqualTo("成交量"))
        Assert.That(pic3_indexname, Iz.EqualTo("成交额"))
        Assert.That(窗体.Text_InputCode.Text, Iz.Empty)
    End Sub
End Class
