''' <summary>
''' Raises mouse events on Form1's pane dividers and chart, and checks the pane target, divider
''' positions, panel offsets and cursor bar that follow.
''' </summary>
<TestFixture>
Public Class 鼠标Tests

    <SetUp>
    Public Sub 主页()
        打开主页()
    End Sub

    ''' <summary>
    ''' One click with no wheel delta; x and y are relative to the control the event is raised on.
    ''' </summary>
    Private Function 鼠标(ByVal 键 As MouseButtons, ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(键, 1, x, y, 0)
    End Function

    ''' <summary>
    ''' A pressed divider makes its panel the target of vol / amount and follows the mouse between
    ''' its neighbours; the panels keep their layout until it is released.
    ''' </summary>
    <Test>
    Public Sub 拖动分隔线()
        Dim 原来 As Integer() = {窗体.line1.Top, 窗体.line2.Top}
        Try
            index_区域_control = 3
            引发(窗体.line1, "MouseDown", 鼠标(MouseButtons.Left, 5, 1))
            Assert.That(Line1MouseDown, Iz.True)
            Assert.That(index_区域_control, Iz.EqualTo(2))
            引发(窗体.line1, "MouseMove", 鼠标(MouseButtons.Left, 5, 40))
            ' The move's y, 40, is added to the divider's Top.
            Assert.That(窗体.line1.Top, Iz.EqualTo(原来(0) + 40))
            窗体.PictureBox1.Refresh()
            ' Panel 2's top line sits 17 pixels below line1 and keeps the old line1 position while
            ' dragging.
            Assert.That(XLine.xline21_y, Iz.EqualTo(原来(0) + 17))
            引发(窗体.line1, "MouseMove", 鼠标(MouseButtons.Left, 5, 5000))
            ' A move far down stops line1 one Xline11_y above line2.
            Assert.That(窗体.line1.Top, Iz.EqualTo(窗体.line2.Top - XLine.Xline11_y))
            引发(窗体.line1, "MouseUp", 鼠标(MouseButtons.Left, 5, 1))
            Assert.That(Line1MouseDown, Iz.False)
            Assert.That(XLine.xline21_y, Iz.EqualTo(窗体.line1.Top + 17))

            引发(窗体.line2, "MouseDown", 鼠标(MouseButtons.Left, 5, 1))
            Assert.That(index_区域_control, Iz.EqualTo(3))
            引发(窗体.line2, "MouseMove", 鼠标(MouseButtons.Left, 5, -5000))
            ' Line2 likewise stops one Xline11_y below line1.
            Assert.That(窗体.line2.Top, Iz.EqualTo(窗体.line1.Top + XLine.Xline11_y))
            引发(窗体.line2, "MouseUp", 鼠标(MouseButtons.Left, 5, 1))
            Assert.That(XLine.xline31_y, Iz.EqualTo(窗体.line2.Top + 17))
        Finally
            窗体.line1.Top = 原来(0)
            窗体.line2.Top = 原来(1)
            ' Clears both press flags so a failed assert leaves no drag running for later tests.
            Line1MouseDown = False
            Line2MouseDown = False
        End Try
    End Sub

    ''' <summary>A right click puts the cursor on the bar under the mouse, within the view.</summary>
    <Test>
    Public Sub 右键选中鼠标下的K线()
        引发(窗体.PictureBox1, "MouseDown", 鼠标(MouseButtons.Right, x00 - 3 * picture_step, 100))
        Assert.That(FindPriceState, Iz.True)
        ' A click three steps left of x00 selects the bar three past draw_beg.
        Assert.That(find_k, Iz.EqualTo(draw_beg + 3))
        Assert.That(FindpriceLine_x, Iz.EqualTo(x00 - 3 * picture_step))
        引发(窗体.PictureBox1, "MouseDown", 鼠标(MouseButtons.Right, 0, 100))
        ' A click at the far left is clamped to the oldest bar in view.
        Assert.That(find_k, Iz.EqualTo(draw_beg + view_i - 1))
        引发(窗体.PictureBox1, "MouseDown", 鼠标(MouseButtons.Right, x00 + 50, 100))
        Assert.That(find_k, Iz.EqualTo(draw_beg + 1))
    End Sub
End Class
