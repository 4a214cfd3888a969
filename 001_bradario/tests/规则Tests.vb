<TestFixture>
Public Class 规则Tests

    ''' <summary>
    ''' 买卖K线: after a fall the fast line (Line2) lies under the slow one (Line1); the rise that
    ''' follows takes it above, crossing once. Both are kept at the bar's day offset.
    ''' </summary>
    <Test>
    Public Sub 买卖K线快线穿过慢线()
        Dim i, 穿过 As Integer
        datebeg = #12/18/1990#
        iii = 200
        For i = 1 To iii
            stockdate(i) = DateAdd("d", 11000 - i, datebeg)
            ' Flat at 1600, then 60 bars falling to 1000, then the newest 40 rising to 1390.
            price(i) = If(i > 100, 1600, If(i > 40, 1000 + (i - 40) * 10, 1000 + (40 - i) * 10))
            price_high(i) = price(i) + 5
            price_low(i) = price(i) - 5
        Next
        get_买卖K线()
        For i = 1 To 39
            If (zqh_买卖K线(11000 - i).Line2 > zqh_买卖K线(11000 - i).Line1) <> (zqh_买卖K线(10999 - i).Line2 > zqh_买卖K线(10999 - i).Line1) Then 穿过 += 1
        Next
        Assert.That(zqh_买卖K线(10999).Line2, Iz.GreaterThan(zqh_买卖K线(10999).Line1))
        Assert.That(zqh_买卖K线(10960).Line2, Iz.LessThan(zqh_买卖K线(10960).Line1))
        Assert.That(穿过, Iz.EqualTo(1))
        Assert.That(zqh_买卖K线(10999).Line2, Iz.EqualTo(ema_18(1)))
        Assert.That(zqh_买卖K线(10999).Line1, Iz.EqualTo(ema_30(1)))
    End Sub
End Class
