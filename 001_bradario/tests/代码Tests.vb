<TestFixture>
Public Class 代码Tests

    <SetUp>
    Public Sub 主页()
        打开主页()
    End Sub

    ''' <summary>
    ''' A typed code, with or without its SH prefix, reloads the chart from the top under the code
    ''' list's code and name; a code with a data file of its own shows that file's bars.
    ''' </summary>
    <Test>
    Public Sub 输入代码重新载入图表()
        For Each 代码 As String In {"1a0001", "SH1A0001"}
            get_snamei_on = 0
            draw_beg = 10
            按键(Keys.Left)
            输入(代码)
            Assert.That(get_snamei_on, Iz.EqualTo(1), 代码)
            Assert.That(sname(snamei).name, Iz.EqualTo("上证综指"))
            Assert.That(draw_beg, Iz.EqualTo(1))
            Assert.That(FindPriceState, Iz.False)
            Assert.That(窗体.Text, Does.Contain("[sh1a0001  日K线]"))
            Assert.That(窗体.Text_InputCode.Text, Iz.Empty)
        Next
        Dim f As String = mypath & "\Data\new_data_free\sh600001"
        IO.File.WriteAllBytes(f, IO.File.ReadAllBytes(mypath & "\Data\new_data_free\sh1a0001").Take(1000 * 38).ToArray())
        Try
            输入("600001")
            Assert.That(CDate(stockdate(1)), Iz.LessThanOrEqualTo(DateAdd("d", mid_iii + 1000, datebeg)))
            Assert.That(窗体.Text, Does.Contain("[SH600001  日K线]"))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    ''' <summary>A code without a data file, or an empty Enter, leaves the chart as it is.</summary>
    <Test>
    Public Sub 没有数据的代码和空回车不改变图表()
        Dim n As Integer = iii
        For Each 代码 As String In {"600000", "   "}
            draw_beg = 10
            输入(代码)
            Assert.That(draw_beg, Iz.EqualTo(10), 代码)
            Assert.That(iii, Iz.EqualTo(n))
            Assert.That(get_snamei_on, Iz.EqualTo(1))
            Assert.That(窗体.Text_InputCode.Text, Iz.Empty)
        Next
    End Sub

    ''' <summary>F12 lists every code-list entry with its name and data file.</summary>
    <Test>
    Public Sub F12显示地址表()
        Dim 表 As String = ""
        Dim 地址表 As Form = Global.bradario.My.MyProject.Forms.Form大规模扫描地址表
        Dim 关闭 As EventHandler = Sub()
                                     表 = 地址表.Controls(0).Text
                                     地址表.Close()
                                 End Sub
        AddHandler 地址表.Shown, 关闭
        按键(Keys.F12)
        RemoveHandler 地址表.Shown, 关闭
        Assert.That(表, Iz.EqualTo("sh1a0001  上证综指  " & mypath & "\Data\new_data_free\sh1a0001" & vbCrLf))
    End Sub
End Class
