Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        position_mouse_x = e.X : position_mouse_y = e.Y
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            FindPriceState = True
            ' Candles are counted leftward from x00. CInt rounds to nearest even, so 25 px at a
            ' step of 10 gives 2.
            Dim a As Integer = CInt((x00 - position_mouse_x) / picture_step)
            ' Clamps the candle to the visible range, 1 to view_i - 1.
            If a < 1 Then
                a = 1
            ElseIf a > view_i - 1 Then
                a = view_i - 1
            End If
            find_k = a + draw_beg 'K线要点
            FindpriceLine_x = i_x(find_k)
            MouseRightClick = True
            Pic_CloseInfo2.Refresh() : PictureBox1.Refresh()
        End If
    End Sub

End Class
