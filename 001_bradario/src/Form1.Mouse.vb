' Handles mouse and paint events for the chart form. A right click on PictureBox1 turns the
' click's x position into a bar index, stores it with the flags that the panel repaints read, and
' refreshes both panels. Dragging the dividers line1 and line2 works in three steps: MouseDown
' raises a flag and picks the target panel, MouseMove moves the flagged divider, and MouseUp
' clears the flags and redraws. Load starts the system, and the info panels pass their painting to
' their draw routines.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        position_mouse_x = e.X : position_mouse_y = e.Y
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            FindPriceState = True
            ' Bars are counted leftward from x00 in steps of picture_step. For example, x00=500, a
            ' click at 380 and a step of 12 give (500-380)/12 = 10. CInt rounds to the nearest
            ' whole number.
            Dim a As Integer = CInt((x00 - position_mouse_x) / picture_step)
            If a < 1 Then
                a = 1
            ElseIf a > view_i - 1 Then
                a = view_i - 1
            End If
            ' The clamped offset within the view, plus draw_beg, gives the absolute bar index.
            find_k = a + draw_beg 'K线要点
            FindpriceLine_x = i_x(find_k)
            MouseRightClick = True
            Pic_CloseInfo2.Refresh() : PictureBox1.Refresh()
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        系统启动()
    End Sub

    Private Sub Pic_CloseInfo1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pic_CloseInfo1.Paint
        draw_CloseInfo1(e.Graphics)
    End Sub

    Private Sub Pic_CloseInfo2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pic_CloseInfo2.Paint
        draw_CloseInfo2(e.Graphics)
    End Sub

    ' Pressing a divider makes the panel below it the target of typed vol / amount.
    Private Sub line1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles line1.MouseDown
        Line1MouseDown = True
        index_区域_control = 2
    End Sub

    Private Sub line2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles line2.MouseDown
        Line2MouseDown = True
        index_区域_control = 3
    End Sub

    ' A pressed divider follows the mouse, kept a header's height from its neighbours. Paint keeps
    ' the old layout until the button is released.
    Private Sub line_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles line1.MouseMove, line2.MouseMove
        If Line1MouseDown Then
            ' e.Y is relative to the divider, so adding Top gives the position in the parent.
            line1.Top = Math.Max(2 * XLine.Xline11_y, Math.Min(line1.Top + e.Y, line2.Top - XLine.Xline11_y))
        ElseIf Line2MouseDown Then
            line2.Top = Math.Max(line1.Top + XLine.Xline11_y, Math.Min(line2.Top + e.Y, view_y - XLine.Xline11_y))
        End If
    End Sub

    Private Sub line_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles line1.MouseUp, line2.MouseUp
        ' Both flags are cleared whichever divider was released.
        Line1MouseDown = False
        Line2MouseDown = False
        PictureBox1.Refresh()
    End Sub

End Class
