' Keyboard handling for the chart form: KeyDown routes each key by modifier (Shift first, then
' Ctrl, then none) to scrolling, price-cursor, period, paging, code-entry and dialog actions, and
' KeyUp finishes each keystroke. The handlers share form-level state with the drawing code:
' FindPriceState and find_k drive the price cursor, zq_开关 and pic1_indexname pick the period and
' title, and n_移动K线速率 counts repeated scroll presses. Actions that change the data call
' Data_Initialize and then refresh PictureBox1 and Pic_CloseInfo2, in that order, so the repaint
' sees the new data. KeyUp repaints only if scrolling happened, clears the counters and calls
' start_input().
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region

    ''' <summary>
    ''' Shift is tested first, so Shift+Ctrl+arrow takes the Shift branch; Ctrl combinations and
    ''' plain keys are handled only while Shift is up.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim mycode As String
        Dim Kline_open(11580) As Double
        Dim Kline_high(11580) As Double
        Dim Kline_low(11580) As Double
        Dim Kline_close(11580) As Double
        Dim Kline_ma5(11580) As Double
        Dim Kline_ma20(11580) As Double
        Dim Kline_ma30(11580) As Double
        Dim Kline_ma60(11580) As Double
        Dim Kline_vol(11580) As Double
        Dim Kline_amount(11580) As Double
        Dim Kline_pow(11580) As dsc_pow_type
        Dim Kline_sjkc_1_code(11580) As String
        Dim Kline_sjkc_1_position(11580) As Integer
        Dim code(3000) As String
        Dim dayame(3000) As Double
        Dim zhouame(3000) As Double
        Dim yueame(3000) As Double
        Dim zongame(3000) As Double
        Dim Kline_wzdx(11580) As Double
        Dim Kline_wzff(11580) As Double

        If e.Shift = False Then
            '不按其它键
            If e.Control = True Then
                '按下CTRL
                Select Case e.KeyCode
                    Case Keys.Left
                        FindPriceState = False '关闭find_price模式
                        ' Each auto-repeated KeyDown while the key is held raises this counter;
                        ' KeyUp repaints only when it is above zero and then resets it to 0.
                        n_移动K线速率 = n_移动K线速率 + 1 '移动K线的速率
                        渐快式左移()
                    Case Keys.Right
                        FindPriceState = False '关闭find_price模式
                        n_移动K线速率 = n_移动K线速率 + 1 '移动K线的速率
                        渐快式右移()
                    Case Keys.Up

                End Select

            Else
                '不按CTRL
                Select Case e.KeyCode
                    Case Keys.F8
                        ' Cycles zq_开关 "日" → "周" → "月" → "日", one step per press; the ElseIf chain
                        ' keeps one press from advancing twice, and any other value of zq_开关
                        ' leaves everything unchanged and reloads nothing.
                        If zq_开关 = "日" Then
                            zq_开关 = "周"
                            FindPriceState = False '关闭find_price模式
                            ' Title renames touch only these three title families; any other
                            ' pic1_indexname is kept as it is across the period change.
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
                            ' Reloads the current symbol for the new period with the same fq_开关
                            ' before both pictures are repainted.
                            Data_Initialize(sname(snamei).code, fq_开关, zq_开关)
                            PictureBox1.Refresh()
                            Pic_CloseInfo2.Refresh()
                        ElseIf zq_开关 = "周" Then
                            zq_开关 = "月"
                            FindPriceState = False '关闭find_price模式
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
                            Data_Initialize(sname(snamei).code, fq_开关, zq_开关)
                            PictureBox1.Refresh()
                            Pic_CloseInfo2.Refresh()
                        ElseIf zq_开关 = "月" Then
                            zq_开关 = "日"
                            FindPriceState = False '关闭find_price模式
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
                            Data_Initialize(sname(snamei).code, fq_开关, zq_开关)
                            PictureBox1.Refresh()
                            Pic_CloseInfo2.Refresh()
                        End If
                        Exit Sub
                    Case Keys.PageUp
                        上页()
                        Exit Sub
                    Case Keys.PageDown
                        下页()
                        Exit Sub
                    ' LeftRightKeyPress stays True until KeyUp and blocks the Up and Down actions
                    ' in the meantime.
                    Case Keys.Left
                        '向左方向键
                        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------
                        LeftRightKeyPress = True
                        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------
                        If FindPriceState = False Then
                            ' The first plain Left or Right only enters cursor mode at draw_beg
                            ' without moving; later presses move the cursor.
                            find_k = draw_beg '初始化，设置成从draw_beg开始画常线。
                            find_k_擦除 = find_k
                            getDrawKlineInfo()
                            FindPriceState = True
                            start_input()
                        Else
                            find_k_擦除 = find_k
                            ' Left raises find_k by one, while find_k_擦除 keeps the position it had
                            ' before the move.
                            find_k = find_k + 1
                            If draw_beg < 1 Then draw_beg = 1
                            ' view_i is how many bars fit after the 30*display_x_k margin: view_x
                            ' 630, display_x_k 1 and picture_step 6 give (630-30)/6 = 100; with
                            ' draw_beg 50 and iii 120, 150 > 119, so view_i is cut to 70.
                            view_i = (view_x - 30 * display_x_k) / picture_step
                            If view_i + draw_beg > iii - 1 Then view_i = iii - draw_beg
                            '移动K线位置，再判断是否超出屏幕边界，超出边界则建立新作图坐标系
                            x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)
                            ' If the offset x00 falls below the margin, picture_beg is recomputed
                            ' so that x00 becomes 5*picture_step: with the numbers above,
                            ' picture_beg = (600-30)/6 = 95 and x00 = 600-570 = 30.
                            If x00 < (30 * display_x_k) Then
                                picture_beg = (view_x - (30 * display_x_k) - (5 * picture_step)) / picture_step
                                x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)
                            End If
                            ' Caps the cursor at draw_beg+view_i-1-picture_beg (draw_beg 1, view_i
                            ' 100, picture_beg 0 gives 100), but only while i_x(iii) is below 1.
                            If find_k > draw_beg + view_i - 1 - picture_beg AndAlso i_x(iii) < 1 Then
                                find_k = draw_beg + view_i - 1 - picture_beg
                            End If
                            getDrawKlineInfo()
                        End If

                    Case Keys.Right
                        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------
                        LeftRightKeyPress = True
                        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------(至FindPriceState = True)
                        '向右方向键
                        If FindPriceState = False Then
                            find_k = draw_beg
                            find_k_擦除 = find_k
                            getDrawKlineInfo()
                            FindPriceState = True
                            start_input()
                        Else
                            find_k_擦除 = find_k
                            ' Right lowers find_k and never lets it go below draw_beg, so repeated
                            ' Right presses stop there.
                            find_k = find_k - 1
                            If find_k < draw_beg Then
                                find_k = draw_beg
                            End If
                            getDrawKlineInfo()
                        End If
                    Case Keys.Up
                        ' Ignored while a Left or Right keystroke is still down.
                        If LeftRightKeyPress = False Then
                            向上()
                        End If
                    Case Keys.Down
                        If LeftRightKeyPress = False Then
                            向下()
                        End If
                    Case Keys.Enter
                        ' The entry is lowercased and trimmed, and the box is cleared before any
                        ' branch, so the input is consumed even when nothing loads.
                        mycode = Text_InputCode.Text.ToLower.Trim
                        Text_InputCode.Text = ""
                        If mycode = "vol" Or mycode = "amount" Or mycode = "zqh" Then
                            Select Case mycode
                                Case "vol"
                                    ' index_区域_control picks the pane: 2 sets pic2_indexname, 3
                                    ' sets pic3_indexname, and any other value changes neither.
                                    If index_区域_control = 2 Then
                                        pic2_indexname = "成交量"
                                    ElseIf index_区域_control = 3 Then
                                        pic3_indexname = "成交量"
                                    End If
                                    Data_Initialize(sname(snamei).code, fq_开关, zq_开关)
                                    PictureBox1.Refresh()
                                    Pic_CloseInfo2.Refresh()
                                Case "amount"
                                    If index_区域_control = 2 Then
                                        pic2_indexname = "成交额"
                                    ElseIf index_区域_control = 3 Then
                                        pic3_indexname = "成交额"
                                    End If
                                    PictureBox1.Refresh()
                                    Pic_CloseInfo2.Refresh()
                            End Select
                        Else
                            stockcode = mycode.ToLower
                            ' Empty input reopens entry and stops here without touching the chart.
                            If stockcode = "" Then
                                start_input()
                                Exit Sub
                            End If
                            '判断字符串是别是股票还是大盘指数，如果是大盘指数则不另加前缀
                            If stockcode.StartsWith("sh", StringComparison.Ordinal) Or stockcode.StartsWith("sz", StringComparison.Ordinal) Then
                            ElseIf stockcode.Length >= 6 Then
                                Dim nn As String
                                ' Only the last six characters are classified, so a longer entry
                                ' is judged by its tail; entries already starting with sh or sz,
                                ' and shorter ones, get no added prefix.
                                nn = stockcode.Substring(stockcode.Length - 6)
                                ' The ranges compare strings, not numbers: 600519 falls in
                                ' 600000–601999 and becomes SH600519, 000001 falls in
                                ' 000000–001999 and becomes SZ000001, and a code in neither list
                                ' stays unprefixed.
                                If nn = "201002" Or nn >= "1a0001" And nn <= "1a0003" Or nn >= "600000" And nn <= "601999" Or nn >= "500000" And nn <= "510999" Or nn >= "580000" And nn <= "580999" Or nn >= "900100" And nn <= "900999" Then
                                    stockcode = "SH" & stockcode
                                ElseIf nn >= "300001" And nn <= "300999" Or nn >= "399001" And nn <= "399499" Or nn >= "000000" And nn <= "001999" Or nn >= "030000" And nn <= "030999" Or nn >= "038000" And nn <= "038999" Or (nn >= "150000" And nn <= "150999" Or nn >= "184000" And nn <= "184999") Or nn >= "200000" And nn <= "200999" Or nn >= "002000" And nn <= "002999" Then
                                    stockcode = "SZ" & stockcode
                                End If
                            End If
                            ' LCase lowers the whole name whatever prefix case was added, so
                            ' SH600519 looks for the file sh600519; a missing file reopens entry
                            ' and leaves the chart as it was.
                            If IO.File.Exists(mypath & "\data\new_data_free\" & LCase(stockcode)) = True Then
                                Call get_snamei(stockcode)
                                FindPriceState = False '关闭find_price模式
                                Data_Initialize(stockcode, fq_开关, zq_开关)
                            Else
                                start_input()
                                Exit Sub
                            End If
                            PictureBox1.Refresh()
                            Pic_CloseInfo2.Refresh()
                        End If
                    Case Keys.Escape
                        返回上一主页()
                        Exit Sub
                    Case Keys.F11
                    Case Keys.Home
                        FindPriceState = True '设置成为find_price模式
                        ' Home puts the cursor at draw_beg+view_i-1, lowered by picture_beg when
                        ' that is positive: draw_beg 1, view_i 100 and picture_beg 5 give 95.
                        find_k = draw_beg + view_i - 1
                        If find_k > draw_beg + view_i - 1 - picture_beg Then
                            find_k = draw_beg + view_i - 1 - picture_beg
                        End If '20080307 update
                        FindpriceLine_x = i_x(find_k)
                        PictureBox1.Refresh()
                        Pic_CloseInfo2.Refresh()
                    Case Keys.End
                        FindPriceState = True '设置成为find_price模式
                        ' End puts the cursor on draw_beg, the same lower bound at which Right
                        ' stops.
                        find_k = draw_beg
                        FindpriceLine_x = i_x(find_k)
                        PictureBox1.Refresh()
                        Pic_CloseInfo2.Refresh()
                    Case Keys.F12
                        ' ShowDialog blocks this handler until the dialog is closed.
                        Form大规模扫描地址表.ShowDialog()
                        Exit Sub
                End Select
            End If
        Else
            '按SHIFT
            Select Case e.KeyCode
                ' The Shift+arrow variants call the 大渐快式 movers; like the Ctrl variants, they
                ' leave cursor mode and count toward the KeyUp repaint.
                Case Keys.Left
                    FindPriceState = False '关闭find_price模式
                    n_移动K线速率 = n_移动K线速率 + 1 '移动K线的速率
                    大渐快式左移()
                Case Keys.Right
                    FindPriceState = False '关闭find_price模式
                    n_移动K线速率 = n_移动K线速率 + 1 '移动K线的速率
                    大渐快式右移()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs for every released key, so any key-up clears the speed counter and LeftRightKeyPress,
    ''' and then calls start_input().
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Repaints once on release, and only when Ctrl or Shift scrolling raised the counter
        ' during the keystroke.
        If n_移动K线速率 > 0 Then
            PictureBox1.Refresh()
            Pic_CloseInfo2.Refresh()
        End If
        n_移动K线速率 = 0
        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------
        LeftRightKeyPress = False
        '----------LeftRightKeyPress----------2010年5月2日update----------------JOBDONE---------
        start_input()
    End Sub

End Class
