' Keyboard and paint handlers for the main chart form. KeyDown dispatches on modifier and key to
' scroll the K-line view, move the price cursor find_k, cycle the 日/周/月 period, rename the lower
' indicator panels, or load a stock typed into Text_InputCode. Most branches change shared form
' state (find_k, draw_beg, FindPriceState, zq_开关, pic1_indexname) and then call Refresh on
' PictureBox1 and Pic_CloseInfo2, whose Paint handler redraws through draw_CloseInfo2. KeyUp ends
' a held-key sequence by repainting once, clearing the move counter and LeftRightKeyPress, and
' calling start_input.
Imports System
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public WithEvents text_jishushuoming As System.Windows.Forms.TextBox
    Private WithEvents aea01 As Class4


    ''' <summary>
    ''' Closing the main form also closes FormSerial.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        FormSerial.Close()

    End Sub

    ''' <summary>
    ''' The Paint handlers pass the control's Graphics to the draw routines, so each
    ''' Pic_CloseInfo2.Refresh in this file ends in draw_CloseInfo2.
    ''' </summary>
    Private Sub Pic_CloseInfo1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pic_CloseInfo1.Paint
        draw_CloseInfo1(e.Graphics)
    End Sub

    Private Sub Pic_CloseInfo2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pic_CloseInfo2.Paint
        draw_CloseInfo2(e.Graphics)
    End Sub

    ''' <summary>
    ''' Shift is tested first, so Shift+Ctrl+arrow takes the Shift branch. Without Shift, Control
    ''' selects the accelerating moves, and plain keys go to the large Select below.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim s_input As String

        If e.Shift = False Then

            If (e.Control) Then '----Control组合键----
                Select Case e.KeyCode

                    Case Keys.Left '---ctrl+左，渐快式左移

                        FindPriceState = False

                        ' Counts repeated KeyDown events while the key is held. KeyUp repaints
                        ' once when this count is above zero and then resets it.
                        n_移动K线速率 += 1

                        渐快式左移()

                    Case Keys.Right '---ctrl+右，渐快式右移

                        FindPriceState = False
                        n_移动K线速率 += 1

                        渐快式右移()

                    Case Keys.Up '---ctrl+上

                    Case Keys.Down '---ctrl+下

                End Select

                '-----------------------------------------
            Else

                Select Case e.KeyCode

                    ' Enter treats the input box as a command: three short words switch
                    ' indicators, and anything else is taken as a stock code.
                    Case Keys.Enter '---------------回车 

                        s_input = Me.Text_InputCode.Text.ToLower.Trim '窗体text和输入文本框text的区别！！！！
                        Me.Text_InputCode.Text = ""

                        Select Case s_input
                            Case "vol", "amount", "zqh" '放开这些模糊性的缩写

                                Select Case s_input

                                    Case "vol"
                                        ' The indicator goes to whichever lower panel
                                        ' index_区域_control selects (2 or 3). Any other value
                                        ' leaves both panel names unchanged but still repaints.
                                        If index_区域_control = 2 Then
                                            pic2_indexname = "成交量"
                                        ElseIf index_区域_control = 3 Then
                                            pic3_indexname = "成交量"
                                        End If
                                        ' Only "vol" reloads data before repainting; "amount" just
                                        ' renames the panel and repaints.
                                        Call Data_Initialize(sname(snamei).code, fq_开关, zq_开关)

                                        Me.PictureBox1.Refresh()
                                        Me.Pic_CloseInfo2.Refresh()

                                    Case "amount"
                                        If index_区域_control = 2 Then
                                            pic2_indexname = "成交额"
                                        ElseIf index_区域_control = 3 Then
                                            pic3_indexname = "成交额"
                                        End If
                                        Me.PictureBox1.Refresh()
                                        Me.Pic_CloseInfo2.Refresh()
                                    ' "zqh" is matched so it is not taken as a stock code, and it
                                    ' does nothing.
                                    Case "zqh"

                                End Select


                            Case Else
                                stockcode = s_input.ToLower

                                If stockcode = "" Then '修正对着输入框回车当做输入关闭！！！！！
                                    Call start_input()
                                    Exit Sub
                                End If

                                Dim stockcode_类型_1 As String

                                ' Codes typed with an sh/sz prefix are kept as typed. The length
                                ' test keeps Substring from throwing on one-character input.
                                If stockcode.Length >= 2 AndAlso (stockcode.Substring(0, 2) = "sh" Or stockcode.Substring(0, 2) = "sz") Then


                                Else

                                    If stockcode.Length >= 6 Then


                                        ' Only the last six characters choose the market, so
                                        ' "abc600519" is judged by "600519".
                                        stockcode_类型_1 = stockcode.Substring(stockcode.Length - 6)


                                        ' Case ranges on strings compare character by character.
                                        ' For example, "600519" lies between "600000" and "601999"
                                        ' and becomes "SH600519", and "000001" lies in "000000" To
                                        ' "001999" and becomes "SZ000001". Codes that match no
                                        ' range, and codes shorter than six characters, get no
                                        ' prefix and go straight to the file check.
                                        Select Case stockcode_类型_1
                                            Case "201002", "1a0001" To "1a0003", "600000" To "601999", "500000" To "510999", "580000" To "580999", "900100" To "900999"

                                                stockcode = "SH" & stockcode

                                            Case "300001" To "300999", "399001" To "399499", "000000" To "001999", "030000" To "030999", "038000" To "038999", "150000" To "150999", "184000" To "184999", "200000" To "200999", "002000" To "002999"

                                                stockcode = "SZ" & stockcode

                                        End Select

                                    End If

                                End If


                                ' The file name is lowercased, so "SH600519" looks for
                                ' new_data_free\sh600519 under mypath. A missing file only calls
                                ' start_input and leaves the current chart as it was.
                                If System.IO.File.Exists(mypath & "\data\new_data_free\" & LCase(stockcode)) Then '判断文件是否存在

                                    Call get_snamei(stockcode)
                                    ' Cursor mode is switched off so the cursor from the previous
                                    ' chart is not kept after the reload.
                                    FindPriceState = False

                                    '所有数值全部重新初始化！！！
                                    Call Data_Initialize(stockcode, fq_开关, zq_开关)
                                    Me.PictureBox1.Refresh()
                                    Me.Pic_CloseInfo2.Refresh()

                                Else '未找到股票数据文件

                                    Call start_input()
                                    Exit Sub

                                End If


                        End Select

                    Case Keys.Escape '-------------- esc组合键

                        Call 返回上一主页()

                    ' Left and Right drive the price cursor find_k. LeftRightKeyPress blocks Up
                    ' and Down until KeyUp clears it.
                    Case Keys.Left '-------------- 单个按键←

                        LeftRightKeyPress = True

                        ' The first press only shows the cursor at draw_beg, the same position End
                        ' uses, and turns cursor mode on. Later presses move the cursor.
                        If FindPriceState = False Then

                            find_k = draw_beg
                            find_k_擦除 = find_k

                            Call getDrawKlineInfo()

                            FindPriceState = True

                            Call start_input()

                        Else

                            find_k_擦除 = find_k

                            ' Left raises find_k while Right lowers it toward draw_beg, so larger
                            ' indexes lie further left. find_k_擦除 keeps the index from before the
                            ' move.
                            find_k += 1

                            If draw_beg < 1 Then
                                draw_beg = 1
                            End If

                            ' view_i is how many bar steps fit in the width left after a
                            ' 30*display_x_k margin. For example, view_x 830, display_x_k 1 and
                            ' picture_step 8 give 800/8 = 100. It is then capped at iii -
                            ' draw_beg.
                            view_i = (view_x - 30 * display_x_k) / picture_step '当前最左边k线的序号
                            If view_i + draw_beg > (iii - 1) Then
                                view_i = (iii - draw_beg)
                            End If

                            ' x00 is the room left after picture_beg bars. When it drops under the
                            ' margin, picture_beg is recomputed to leave five steps free: with the
                            ' numbers above and picture_beg 100, x00 is 0, so picture_beg becomes
                            ' 760/8 = 95 and x00 becomes 40.
                            x00 = (view_x - 30 * display_x_k) - picture_beg * picture_step

                            If x00 < 30 * display_x_k Then
                                picture_beg = (view_x - 30 * display_x_k - 5 * picture_step) / picture_step
                                x00 = (view_x - 30 * display_x_k) - picture_beg * picture_step
                            End If



                            ' The left limit is draw_beg + view_i - 1 - picture_beg, the same
                            ' bound Home uses. Here it is enforced only while i_x(iii) < 1.
                            If find_k > (draw_beg + view_i - 1 - picture_beg) Then
                                If i_x(iii) < 1 Then
                                    find_k = draw_beg + view_i - 1 - picture_beg
                                End If
                            End If

                            Call getDrawKlineInfo()

                        End If


                    Case Keys.Right '-------------- 单个按键→

                        LeftRightKeyPress = True

                        If FindPriceState = False Then

                            find_k = draw_beg
                            find_k_擦除 = find_k

                            Call getDrawKlineInfo()

                            FindPriceState = True

                            Call start_input()

                        Else

                            find_k_擦除 = find_k
                            find_k -= 1
                            ' Right stops at draw_beg, the same position End jumps to.
                            If find_k < draw_beg Then
                                find_k = draw_beg
                            End If

                            Call getDrawKlineInfo()

                        End If

                    Case Keys.Up  '-------------- 单个按键↑

                        If LeftRightKeyPress = True Then Exit Sub '向上向下当作交易指令时，不与按左键右键的时候混淆！！！！！！！

                        Call 向上()

                    Case Keys.Down  '-------------- 单个按键↓

                        If LeftRightKeyPress = True Then Exit Sub '向上向下当作交易指令时，不与按左键右键的时候混淆！！！！！！！
                        Call 向下()

                    Case Keys.F8 '-------------- 单个按键F8


                        ' F8 cycles 日 → 周 → 月 → 日. Each step renames the three title families to
                        ' the new period (the 养老金 family uses 不适用月K as its month name), clears
                        ' cursor mode and reloads sname(snamei).code with the new period.
                        If zq_开关 = "日" Then '--zq_开关取值:日/周/月

                            zq_开关 = "周"

                            FindPriceState = False

                            ' Each test accepts both of the other periods, so a title in either
                            ' one still matches. Titles outside these families are left as they
                            ' are.
                            If pic1_indexname = "养老金大盘分析系统日K" Or pic1_indexname = "养老金大盘分析系统不适用月K" Then
                                pic1_indexname = "养老金大盘分析系统周K"
                                str标题 = "养老金大盘分析系统周K"
                            End If

                            If pic1_indexname = "大盘投射系统日K" Or pic1_indexname = "大盘投射系统月K" Then
                                pic1_indexname = "大盘投射系统周K"
                                str标题 = "大盘投射系统周K"
                            End If

                            If pic1_indexname = "对手日K" Or pic1_indexname = "对手月K" Then
                                pic1_indexname = "对手周K"
                                str标题 = "对手周K"
                            End If

                            Call Data_Initialize(sname(snamei).code, fq_开关, zq_开关)


                            Me.PictureBox1.Refresh()
                            Me.Pic_CloseInfo2.Refresh()

                        ElseIf zq_开关 = "周" Then '--zq_开关取值:日/周/月

                            zq_开关 = "月"

                            FindPriceState = False

                            If pic1_indexname = "养老金大盘分析系统周K" Or pic1_indexname = "养老金大盘分析系统日K" Then
                                pic1_indexname = "养老金大盘分析系统不适用月K"
                                str标题 = "养老金大盘分析系统不适用月K"
                            End If

                            If pic1_indexname = "大盘投射系统周K" Or pic1_indexname = "大盘投射系统日K" Then
                                pic1_indexname = "大盘投射系统月K"
                                str标题 = "大盘投射系统月K"
                            End If

                            If pic1_indexname = "对手周K" Or pic1_indexname = "对手日K" Then
                                pic1_indexname = "对手月K"
                                str标题 = "对手月K"
                            End If

                            Call Data_Initialize(sname(snamei).code, fq_开关, zq_开关)


                            Me.PictureBox1.Refresh()
                            Me.Pic_CloseInfo2.Refresh()

                        ElseIf zq_开关 = "月" Then '--zq_开关取值:日/周/月

                            zq_开关 = "日"

                            FindPriceState = False

                            If pic1_indexname = "养老金大盘分析系统周K" Or pic1_indexname = "养老金大盘分析系统不适用月K" Then
                                pic1_indexname = "养老金大盘分析系统日K"
                                str标题 = "养老金大盘分析系统日K"
                            End If

                            If pic1_indexname = "大盘投射系统周K" Or pic1_indexname = "大盘投射系统月K" Then
                                pic1_indexname = "大盘投射系统日K"
                                str标题 = "大盘投射系统日K"
                            End If

                            If pic1_indexname = "对手周K" Or pic1_indexname = "对手月K" Then
                                pic1_indexname = "对手日K"
                                str标题 = "对手日K"
                            End If

                            Call Data_Initialize(sname(snamei).code, fq_开关, zq_开关)


                            Me.PictureBox1.Refresh()
                            Me.Pic_CloseInfo2.Refresh()

                        End If

                    Case Keys.PageUp

                        Call 上页()


                    Case Keys.PageDown

                        Call 下页()


                    Case Keys.Home '--------------Home键

                        FindPriceState = True

                        ' Home sets the cursor to draw_beg + view_i - 1, pulled back by
                        ' picture_beg when that is positive. FindpriceLine_x then takes that bar's
                        ' x position from i_x.
                        find_k = draw_beg + view_i - 1

                        If find_k > (draw_beg + view_i - 1 - picture_beg) Then
                            find_k = draw_beg + view_i - 1 - picture_beg
                        End If

                        FindpriceLine_x = i_x(find_k)


                        Me.PictureBox1.Refresh()
                        Me.Pic_CloseInfo2.Refresh()

                    Case Keys.End  '--------------End键


                        FindPriceState = True

                        ' End puts the cursor on draw_beg, the bound where Right stops.
                        find_k = draw_beg

                        FindpriceLine_x = i_x(find_k)

                        Me.PictureBox1.Refresh()
                        Me.Pic_CloseInfo2.Refresh()

                    Case Keys.F12 '--------------F12键：生成所有数据板块的文本地址

                        ' ShowDialog is modal, so this handler waits until that form closes.
                        Form大规模扫描地址表.ShowDialog()

                End Select '---------------- end case

            End If '-------------------- end if

        ElseIf e.Shift Then '----Shift组合键----

            ' Shift+arrow mirrors Ctrl+arrow, using the larger moves and the same counter.
            Select Case e.KeyCode

                Case Keys.Left '---shift+左，大渐快式左移

                    FindPriceState = False
                    n_移动K线速率 += 1

                    大渐快式左移()

                Case Keys.Right '---shift+右，大渐快式右移

                    FindPriceState = False
                    n_移动K线速率 += 1

                    大渐快式右移()

            End Select

        End If

    End Sub

    ''' <summary>
    ''' KeyUp repaints only after counted Ctrl/Shift moves, so a plain key release does not redraw
    ''' the chart.
    ''' </summary>
    Private Sub Form1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If n_移动K线速率 > 0 Then
            Me.PictureBox1.Refresh()
            Me.Pic_CloseInfo2.Refresh()
        End If

        ' Resetting the counter makes the next held key start counting from zero.
        n_移动K线速率 = 0

        ' Clearing this lets Up and Down act again after Left or Right is released.
        LeftRightKeyPress = False

        Call start_input()

    End Sub

End Class
