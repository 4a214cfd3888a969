Option Strict Off
Option Explicit On
Partial Public Class Form1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Redraws the whole chart on each Paint of PictureBox1. It first refreshes the cached layout
    ''' if needed and draws the dotted gridlines. It then picks the candle half-width from
    ''' picture_step, finds the visible bar window and its price range, and draws candles, moving
    ''' averages and labels in the top panel. After the yellow cursor line, it fills the middle
    ''' panel by pic2_indexname and the bottom panel by pic3_indexname. It ends by setting the
    ''' window title and calling start_input. price_viewmin and price_viewmax are set early because
    ''' the buy/sell candle branches further down read them.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Every DrawString call in this method uses this font, and it is disposed near the end, so
        ' any new text drawing has to go before that Dispose call.
        Dim myfont As New Font("Arial", 9)
        ' lineandx draws only the seven dotted gridlines and is released right after them.
        ' vol_center is reused below for the two middle price labels. line2_height holds the
        ' baseline y of whichever lower panel is being drawn.
        Dim lineandx As New Pen(Color.DimGray, 1) : Dim vol_center As Double, vol_display_k As Double : Dim line2_height As Double
        ' jishuxian_k is the pixel height that a lower-panel indicator's value range is mapped
        ' onto. Each indicator branch sets it from the divider positions before drawing, so no
        ' value carries over between branches.
        Dim jishuxian_k As Double
        ' close_high and close_low first hold the visible price extremes, and close_high is reused
        ' later for the largest visible vol2 or vol3. vol_df is reused both as a 5 * display_y_k
        ' bottom gap and as a value range.
        Dim close_high As Double, close_low As Double, vol_high As Double : Dim vol_low As Double, vol_df As Double, vaule As Double
        ' d1, stockcodei and metadata_chazhi hold whole-day offsets from datebeg. They index the
        ' day-indexed metadata and zqh_买卖K线 arrays, not the bar arrays.
        Dim d1 As Integer : Dim stockcodei As Integer, metadata_chazhi As Integer
        ' pic_no picks which panel geometry an indicator branch uses. It is assigned inside each
        ' branch just before that branch's inner Select runs.
        Dim pic_no As Integer
        ' Layout is recalculated only when the box width changed, or when a divider moved while it
        ' is not being dragged. The 0.3 tolerance absorbs fractional scaling. While Line1MouseDown
        ' or Line2MouseDown is True, the cached Y positions stay unchanged.
        If Math.Abs(view_x - PictureBox1.Width) > 0.3 Or _
                                            (Line1MouseDown = False And Math.Abs(line1.Top - OldLine1Top) > 0.3) Or (Line2MouseDown = False And Math.Abs(line2.Top - OldLine2Top) > 0.3) Then
            ' Nearly all drawing below reads view_x and view_y, so they must be refreshed here
            ' before any coordinate is computed from them.
            view_x = PictureBox1.Width : view_y = PictureBox1.Height
            ' Both dividers are stretched to the current width so they still span the whole box
            ' after a resize.
            line1.Width = view_x
            line2.Width = view_x
            ' Storing the current tops lets the test above skip this block on the next paint.
            ' Without it the layout would be recomputed on every paint.
            OldLine1Top = line1.Top
            OldLine2Top = line2.Top
            ' Each label sits 2 scaled pixels below its divider. Example: line1.Top 317 and
            ' display_y_k 1 put Label1 at 319.
            Label1.Top = line1.Top + (2 * display_y_k)
            Label2.Top = line2.Top + (2 * display_y_k)
            ' 画横坐标线
            XLine.Xline11_y = 17 * display_y_k
            ' The price panel between the top gridline and line1 is split into thirds. Example:
            ' display_y_k 1, line1.Top 317 gives gridlines at 17, 117 and 217.
            XLine.Xline12_y = ((line1.Top - XLine.Xline11_y) / 3) + XLine.Xline11_y
            XLine.Xline13_y = (((line1.Top - XLine.Xline11_y) * 2) / 3) + XLine.Xline11_y

            ' The middle panel starts 17 * display_y_k below line1, with one extra gridline
            ' halfway down to line2.
            XLine.xline21_y = line1.Top + (17 * display_y_k)
            ' Example: line1.Top 317, line2.Top 467 and display_y_k 1 give xline21_y 334 and
            ' xline20_y (467 - 334) / 2 + 334 = 400.5.
            XLine.xline20_y = ((line2.Top - XLine.xline21_y) / 2) + XLine.xline21_y

            ' The bottom panel uses the same 17 * display_y_k margin below line2, with a halfway
            ' gridline down to the box bottom.
            XLine.xline31_y = line2.Top + (17 * display_y_k)
            ' Example: line2.Top 467, view_y 600 and display_y_k 1 give xline31_y 484 and
            ' xline30_y (600 - 484) / 2 + 484 = 542.
            XLine.xline30_y = ((view_y - XLine.xline31_y) / 2) + XLine.xline31_y

            ' The info boxes sit in Pic1_width.Panel2. The first is 70 by 135 scaled, the second
            ' fills the rest of the width, and the text box takes everything below them down to
            ' the chart height view_y.
            Pic_CloseInfo1.Top = 1
            Pic_CloseInfo1.Left = 0
            Pic_CloseInfo1.Height = 135 * display_y_k
            Pic_CloseInfo1.Width = 70 * display_x_k

            Pic_CloseInfo2.Top = Pic_CloseInfo1.Top
            Pic_CloseInfo2.Left = Pic_CloseInfo1.Left + Pic_CloseInfo1.Width
            Pic_CloseInfo2.Height = Pic_CloseInfo1.Height
            ' Example: a Panel2 width of 200 and display_x_k 1 give the second info box a width of
            ' 200 - 70 = 130, starting at x 70, so the two boxes fill the panel side by side.
            Pic_CloseInfo2.Width = Pic1_width.Panel2.Width - Pic_CloseInfo1.Width

            text_jishushuoming.Top = Pic_CloseInfo1.Top + Pic_CloseInfo1.Height
            text_jishushuoming.Left = Pic_CloseInfo1.Left
            text_jishushuoming.Width = Pic1_width.Panel2.Width
            ' Example: view_y 600 and display_y_k 1 give the text box 600 - 1 - 135 = 464 pixels
            ' of height below the info boxes.
            text_jishushuoming.Height = view_y - Pic_CloseInfo1.Top - Pic_CloseInfo1.Height

            ' The cursor line spans from the top gridline to the bottom of the chart, and the same
            ' limits are reused on every paint until the layout changes.
            FindpriceLine_y1 = XLine.Xline11_y
            FindpriceLine_y2 = view_y
        End If

        ' The dot style is set once and applies to the seven gridlines drawn with this pen.
        lineandx.DashStyle = Drawing2D.DashStyle.Dot
        ' The three price-panel gridlines come first: the top margin line and the lines one third
        ' and two thirds of the way down to line1.
        e.Graphics.DrawLine(lineandx, 0, XLine.Xline11_y, view_x, XLine.Xline11_y)
        e.Graphics.DrawLine(lineandx, 0, XLine.Xline12_y, view_x, XLine.Xline12_y)
        e.Graphics.DrawLine(lineandx, 0, XLine.Xline13_y, view_x, XLine.Xline13_y)

        ' These two lines mark the middle panel's top margin and its halfway point toward line2.
        e.Graphics.DrawLine(lineandx, 0, XLine.xline21_y, view_x, XLine.xline21_y)
        e.Graphics.DrawLine(lineandx, 0, XLine.xline20_y, view_x, XLine.xline20_y)

        ' The bottom panel gets the same pair: its top margin below line2 and its halfway point
        ' toward the box bottom.
        e.Graphics.DrawLine(lineandx, 0, XLine.xline31_y, view_x, XLine.xline31_y)
        e.Graphics.DrawLine(lineandx, 0, XLine.xline30_y, view_x, XLine.xline30_y)
        ' The pen is released as soon as the last gridline is drawn, and nothing later in the
        ' method uses it.
        lineandx.Dispose()
        ' picture_b is the half-width of a candle body in pixels, and bodies are drawn 2 *
        ' picture_b wide. Example: step 10 gives a body 8 pixels wide, leaving a 2 pixel gap. Step
        ' values not listed here keep whatever picture_b already held.
        Select Case picture_step
            ' Steps 1 and 2 give picture_b 0. That sends candles to the horizontal tick path and
            ' volume bars to the single vertical line path. Example: step 14 gives a 12 pixel body
            ' and step 22 a 20 pixel body, each leaving a 2 pixel gap.
            Case 1
                picture_b = 0
            Case 2
                picture_b = 0
            Case 3
                picture_b = 1
            Case 4
                picture_b = 1
            Case 5
                picture_b = 2
            Case 6
                picture_b = 2
            Case 7
                picture_b = 2
            Case 8
                picture_b = 2
            Case 9
                picture_b = 3
            Case 10
                picture_b = 4
            Case 14
                picture_b = 6
            Case 18
                picture_b = 8
            Case 22
                picture_b = 10
        End Select
        ' Bar and cursor indexes start at 1, and lower values are raised to 1 before any array is
        ' read.
        If draw_beg < 1 Then draw_beg = 1
        ' find_k selects the cursor bar whose moving averages and indicator values are printed in
        ' the readouts. It is not tied to the drawn window.
        If find_k < 1 Then find_k = 1
        '首先根据起始点号和终止点号独到最大和最小值
        view_i = (view_x - (30 * display_x_k)) / picture_step
        ' Caps the window so the last index visited is iii. Example: iii 500, draw_beg 450, view_i
        ' 100 gives view_i 50.
        If view_i + draw_beg > iii - 1 Then
            view_i = iii - draw_beg
        End If
    
        ' i is reused as the base index of several loops below. Each loop that depends on it sets
        ' it back to draw_beg first.
        Dim i As Integer
        '计算第一个线窗口大小
        close_high = price_high(draw_beg)
        close_low = price_low(draw_beg)
        ' Both bounds are inclusive, so view_i + 1 bars are scanned. Example: draw_beg 450 and
        ' view_i 50 scan indexes 450 to 500.
        For i = draw_beg To view_i + draw_beg          '求全屏幕内的最大、小值
            If price_high(i) > close_high Then
                close_high = price_high(i)
            End If
            If price_low(i) < close_low Then
                close_low = price_low(i)
            End If
        Next i
        ' These fields are read by the price labels below and by the buy/sell candle branches in
        ' the lower panels. They must therefore be set before either is drawn.
        price_viewmax = close_high
        price_viewmin = close_low
        ' This keeps the price range above zero, so the divisions by it here and in the buy/sell
        ' candle formulas stay finite. Example: every visible high and low at 12.3 gives
        ' price_viewmax 12.3005 and a range of 0.0005.
        If (price_viewmax - price_viewmin) < 0.0005 Then price_viewmax = price_viewmin + 0.0005
        price_view_high = price_viewmax - price_viewmin
        ' This is the pixel height of the price panel, from the top gridline down to line1.
        ' Example: line1.Top 317 and Xline11_y 17 give 300.
        Pic1_DrawKline_high = line1.Top - XLine.Xline11_y
        ' Bar draw_beg is drawn at x00, and each higher index is drawn one picture_step further
        ' left. x00 sits 30 * display_x_k in from the right edge, minus picture_beg steps.
        x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)
        ' If picture_beg would push the first bar inside the left 30 * display_x_k margin,
        ' picture_beg is recomputed so that x00 comes out at about five steps. Example: view_x
        ' 830, display_x_k 1, step 8 gives picture_beg = (800 - 40) / 8 = 95 and x00 = 800 - 760 =
        ' 40.
        If x00 < (30 * display_x_k) Then
            picture_beg = ((view_x - (30 * display_x_k)) - (5 * picture_step)) / picture_step
            x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)
        End If
        ' This is pixels per price unit. Example: 300 pixel panel and 300 point range gives 1.
        Pic1_DrawKline_high_Mod_Price_k = Pic1_DrawKline_high / price_view_high  '窗口大小的像素值除以窗口价格值，求出增长率
        ' y00 is the y that price zero would have, so y = y00 - k * price equals line1.Top - k *
        ' (price - price_viewmin). price_viewmin lands on line1.Top and price_viewmax lands on
        ' Xline11_y. Example: line1.Top 317, Xline11_y 17, range 3000 to 3300 gives k = 1, so 3150
        ' is drawn at y 167.
        y00 = line1.Top + (Pic1_DrawKline_high_Mod_Price_k * price_viewmin)

        ' i stays at draw_beg for the whole loop and jjj is the offset from it, so the bar being
        ' drawn is i + jjj.
        i = draw_beg
        Dim jjj As Integer
        ' In VB.NET all five of these are Integer, so every y position computed from a Double
        ' below is rounded to a whole pixel when it is assigned.
        Dim ko1, ko2, ko3, ko4, ko5 As Integer
        ' Each pass draws one bar and moves one picture_step to the left. The bar at draw_beg sits
        ' at x00, the rightmost drawn position.
        For jjj = 0 To view_i
            ' Indexes above iii are skipped, so the loop reads no bar beyond the last one.
            If (i + jjj) <= iii Then
                ' Example: x00 800, picture_step 8 and jjj 3 put the bar centre at 776.
                ko1 = x00 - (jjj * picture_step)
                ' ko2 is the close, ko3 the open, ko4 the high and ko5 the low. All four use the
                ' same scale and offset as the gridline labels, so a higher price gives a smaller
                ' y.
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price(i + jjj)
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_open(i + jjj)
                ko4 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_high(i + jjj)
                ko5 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_low(i + jjj)
                '画方框
                If price_open(i + jjj) <= price(i + jjj) Then   '红色
                    ' A rising or unchanged bar is drawn in red, starting with the high-low line
                    ' through the bar centre.
                    e.Graphics.DrawLine(Pens.Red, ko1, ko4, ko1, ko5)
                    ' The close is at or above the open, so its y ko2 is the upper edge and the
                    ' height ko3 - ko2 is zero or positive. Example: close y 150 and open y 170
                    ' give a rectangle from y 150 that is 20 pixels tall.
                    mi(1) = ko1 - picture_b : mi(2) = ko2
                    mi(3) = 2 * picture_b : mi(4) = ko3 - ko2
                    ' A filled body needs a nonzero height and a nonzero half-width. A doji, or
                    ' bodies narrowed to picture_b 0, fall through to a horizontal tick at the
                    ' close.
                    If mi(4) <> 0 And picture_b > 0 Then
                        e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                    Else
                        ' mi(5) is the right end of the tick, picture_b pixels right of the
                        ' centre, and mi(1) is the left end at the same distance to the left.
                        mi(5) = ko1 + picture_b
                        ' With picture_b 0 both tick ends coincide, so the tick is stretched by
                        ' one pixel to stay visible.
                        If mi(1) = mi(5) Then
                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            ' With picture_b above 0, the tick spans the full body width at the
                            ' close y.
                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                Else
                    ' A falling bar is drawn in lime, again starting with the high-low line.
                    e.Graphics.DrawLine(Pens.Lime, ko1, ko4, ko1, ko5)
                    ' Here the open is above the close, so the rectangle starts at the open y and
                    ' its height is ko2 - ko3. Example: open y 150 and close y 172 give a 22 pixel
                    ' body.
                    mi(1) = ko1 - picture_b : mi(2) = ko3
                    mi(3) = 2 * picture_b : mi(4) = ko2 - ko3
                    ' For a falling bar ko2 is normally below ko3. Rounding to Integer can still
                    ' make the height 0, and that case draws a tick instead.
                    If mi(4) > 0 And picture_b > 0 Then
                        e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                    Else
                        ' This is the same tick fallback as in the rising case, drawn in lime.
                        mi(5) = ko1 + picture_b
                        If mi(1) = mi(5) Then
                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                End If
                '画5日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_5days(i + jjj)
                ' ko3 is the next older bar's average. The segment joins this bar's value at ko1
                ' to that value one step to the left.
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_5days(i + 1 + jjj)
                ' A 5-day segment is drawn only when at least six more bars follow it. Example:
                ' with iii 500 the segment is drawn for i + jjj up to 493, since 493 + 6 = 499 is
                ' below 500.
                If (i + jjj + 1 + 5) < iii Then
                    ' A segment is drawn only when both ends lie strictly between the top gridline
                    ' and line1.Top. Averages outside the visible price range are dropped rather
                    ' than clipped.
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.White, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
                '画10日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_10days(i + jjj)
                ' The 10, 30, 60, 120 and 250 bar averages repeat the same two y computations, the
                ' same history test and the same clipping to the price panel, each with its own
                ' array and colour.
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_10days(i + 1 + jjj)
                ' Example: with iii 500 the 10-day segment is drawn for i + jjj up to 488.
                If (i + jjj + 1 + 10) < iii Then
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.LightSkyBlue, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
                '画30日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_30days(i + jjj)
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_30days(i + 1 + jjj)
                ' Example: with iii 500 the 30-day segment is drawn for i + jjj up to 468.
                If (i + jjj + 1 + 30) < iii Then
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.Lime, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
                '画60日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_60days(i + jjj)
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_60days(i + 1 + jjj)
                ' Example: with iii 500 the 60-day segment is drawn for i + jjj up to 438.
                If (i + jjj + 1 + 60) < iii Then
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.Fuchsia, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
                '画120日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_120days(i + jjj)
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_120days(i + 1 + jjj)
                ' This is the same test as the others, with 120 + 1 written in the other order.
                ' Example: with iii 500 the limit is 378.
                If (i + jjj + 120 + 1) < iii Then
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.Cyan, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
                '画250日均线
                ko2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_250days(i + jjj)
                ko3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_250days(i + 1 + jjj)
                ' Example: with iii 500 the 250-day segment is drawn for i + jjj up to 248. With
                ' iii at 252 or less, no 250-day segment is drawn at all.
                If (i + jjj + 1 + 250) < iii Then
                    If ko2 > XLine.Xline11_y And ko3 > XLine.Xline11_y Then
                        If ko2 < line1.Top And ko3 < line1.Top Then
                            e.Graphics.DrawLine(Pens.Firebrick, ko1, ko2, ko1 - picture_step, ko3)
                        End If
                    End If
                End If
            End If
        Next jjj
        ' Values above 1.8 get two decimals and smaller ones get three. With "#" placeholders the
        ' integer part still prints in full and a leading zero is dropped. Example: 3000.456 gives
        ' "3000.46" and 0.5 gives ".5".
        If price_viewmax > 1.8 Then
            ' The maximum is printed at the left edge, level with the top gridline.
            e.Graphics.DrawString(Format(price_viewmax, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline11_y)
        Else
            e.Graphics.DrawString(Format(price_viewmax, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline11_y)
        End If
        If price_viewmin > 1.8 Then
            ' The minimum is printed 15 scaled pixels above line1, so the text stays inside the
            ' price panel.
            e.Graphics.DrawString(Format(price_viewmin, "###.##"), myfont, Brushes.DeepSkyBlue, 1, line1.Top - (15 * display_y_k))
        Else
            e.Graphics.DrawString(Format(price_viewmin, "###.###"), myfont, Brushes.DeepSkyBlue, 1, line1.Top - (15 * display_y_k))
        End If
        ' These labels match the gridlines. Xline12_y is one third down the panel, so its value is
        ' min + 2/3 of the range, and Xline13_y shows min + 1/3. Example: range 3000 to 3300 gives
        ' 3200 and 3100.
        vol_center = ((price_view_high * 2) / 3) + price_viewmin
        ' The 1.8 threshold picks two or three decimals here in the same way as for the maximum
        ' and minimum labels.
        If vol_center > 1.8 Then
            e.Graphics.DrawString(Format(vol_center, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline12_y - (15 * display_y_k))
        Else
            e.Graphics.DrawString(Format(vol_center, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline12_y - (15 * display_y_k))
        End If
        ' vol_center now holds the value at the lower third gridline, min + 1/3 of the range.
        vol_center = (price_view_high / 3) + price_viewmin
        If vol_center > 1.8 Then
            e.Graphics.DrawString(Format(vol_center, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline13_y - (15 * display_y_k))
        Else
            e.Graphics.DrawString(Format(vol_center, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline13_y - (15 * display_y_k))
        End If
        ' A fixed red caption is printed at the very top-left corner, left of the average
        ' readouts.
        e.Graphics.DrawString("上证综指", myfont, Brushes.Red, 1, 1)
        '显示均价
        e.Graphics.DrawString(Format(price_5days(find_k), "###.##"), myfont, Brushes.White, 190 * display_x_k, 1)
        ' These readouts, with the 5-day one above, show the averages at the cursor bar find_k,
        ' spaced 90 scaled pixels apart from x 190. Their colours match the drawn lines; in
        ' System.Drawing, Color.Magenta and Color.Fuchsia have the same colour value.
        e.Graphics.DrawString(Format(price_10days(find_k), "###.##"), myfont, Brushes.LightSkyBlue, 280 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_30days(find_k), "###.##"), myfont, Brushes.Lime, 370 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_60days(find_k), "###.##"), myfont, Brushes.Magenta, 460 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_120days(find_k), "###.##"), myfont, Brushes.Cyan, 550 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_250days(find_k), "###.##"), myfont, Brushes.Firebrick, 640 * display_x_k, 1)
        ' The cursor line is drawn only while FindPriceState is True, at the x held in
        ' FindpriceLine_x.
        If FindPriceState = True Then
            ' The cursor line runs from the top gridline to the bottom of the box, through all
            ' three panels (FindpriceLine_y1 and y2 are set during layout).
            e.Graphics.DrawLine(Pens.Yellow, FindpriceLine_x, FindpriceLine_y1, FindpriceLine_x, FindpriceLine_y2)
        End If
        '画二号线
        Select Case pic2_indexname
            ' This branch plots metadata_buy in the middle panel as a value on a 0 to 1 scale,
            ' with four fixed reference lines.
            Case "metadata_buy"
                ' Trend-flow data is drawn only when zq_开关 equals "日". Otherwise the panel stays
                ' empty apart from its label.
                If zq_开关 = "日" Then
                    ' pic_no is fixed at 2 here, so the inner Select runs its Case 2 branch for
                    ' the middle panel.
                    pic_no = 2
                    ' pic_no selects the panel geometry. 2 is the middle panel between line1 and
                    ' line2, and 3 is the bottom panel below line2.
                    Select Case pic_no
                        Case 3
                            ' In Case 3 the baseline is the box bottom, and the height is the
                            ' bottom panel less the 17 * display_y_k top margin.
                            line2_height = view_y
                            jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            ' Metadata arrays are indexed by calendar days since datebeg, not by
                            ' bar index. The OADate difference is whole days, and it is rounded
                            ' when stored in the Integer d1. Example: datebeg on the 1st and a bar
                            ' dated the 11th gives d1 = 10, so non-trading days simply leave
                            ' unused slots.
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' In Case 3 the readout is printed 2 scaled pixels below line2 instead
                            ' of line1.
                            e.Graphics.DrawString(Format(metadata_buy(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            ' In Case 2 values are drawn upward from line2.Top, the bottom of the
                            ' middle panel.
                            line2_height = line2.Top
                            ' The baseline is the bottom of the middle panel, and the usable
                            ' height leaves out the same 17 * display_y_k top margin as the price
                            ' panel. Values are drawn on a 0 to 1 scale. Example: line1.Top 317,
                            ' line2.Top 467, Xline11_y 17 gives 133 pixels, so 0.8 lands at y 467
                            ' - 106.4.
                            jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                            ' The readout value comes from the cursor bar's date, turned into a
                            ' day offset the same way as in the drawing loop.
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' The value is printed 2 scaled pixels below line1, 120 + 100 *
                            ' display_x_k from the left, with up to three decimals.
                            e.Graphics.DrawString(Format(metadata_buy(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    vaule = 1
                    vol_low = 0
                    i = draw_beg
                    ' This loop walks the same bars at the same x positions as the candles above,
                    ' reusing x00 and picture_step.
                    For jjj = 0 To view_i
                        ' This is strictly less than iii, because each step also reads the date of
                        ' the older bar i+jjj+1.
                        If (i + jjj) < iii Then
                            ko1 = x00 - (jjj * picture_step)
                            datebeg_x = stockdate(i + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' Example: line2_height 467, jishuxian_k 133 and a value of 0.5 give
                            ' 467 - 66.5 = 400.5. Math.Round rounds halves to even by default, so
                            ' ko2 is 400.
                            ko2 = Math.Round(line2_height - (jishuxian_k * metadata_buy(d1)))
                            ' The older bar's value gives the left end of the segment, one step
                            ' further left.
                            datebeg_x = stockdate(i + 1 + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ko3 = Math.Round(line2_height - (jishuxian_k * metadata_buy(d1)))
                            ' A segment is drawn only while at least 11 older bars exist after it.
                            If (i + jjj + 1 + 10) < iii Then       '画指标线
                                ' The segment runs from this bar at ko1 to the older bar at ko1 -
                                ' picture_step, in yellow.
                                mi(1) = ko1 : mi(2) = ko2 : mi(3) = ko1 - picture_step : mi(4) = ko3
                                e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next
                    '画个横线
                    mi(1) = line2_height - (jishuxian_k * 0.95) : e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    ' With the 0.95 line just above, these lines mark fixed levels across the full
                    ' width. Example: baseline 467 and jishuxian_k 133 put the 0.95 line at
                    ' 340.65, the 0.8 line at 360.6 and the 0.6 line at 387.2.
                    mi(1) = line2_height - (jishuxian_k * 0.8) : e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.65) : e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.6) : e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                End If
                '---------------------------------------
            Case "metadata_sale"
                ' metadata_sale uses the same layout, scale and loop as metadata_buy. It draws a
                ' light green line, and its top reference line is at 0.9 instead of 0.95.
                If zq_开关 = "日" Then
                    pic_no = 2
                    ' As in the buy branch, pic_no 2 selects the middle panel geometry.
                    Select Case pic_no
                        Case 3
                            line2_height = view_y
                            jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            line2_height = line2.Top
                            jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            ' The readout shows metadata_sale for the cursor bar's day offset.
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    vaule = 1
                    vol_low = 0
                    i = draw_beg
                    For jjj = 0 To view_i
                        If (i + jjj) < iii Then
                            ko1 = x00 - (jjj * picture_step)
                            datebeg_x = stockdate(i + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' Example: baseline 467, jishuxian_k 133 and a value of 0.2 give 467 -
                            ' 26.6 = 440.4, which rounds to 440.
                            ko2 = Math.Round(line2_height - (jishuxian_k * metadata_sale(d1)))
                            datebeg_x = stockdate(i + 1 + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ko3 = Math.Round(line2_height - (jishuxian_k * metadata_sale(d1)))
                            If (i + jjj + 1 + 10) < iii Then       '画指标线
                                mi(1) = ko1 : mi(2) = ko2 : mi(3) = ko1 - picture_step : mi(4) = ko3
                                e.Graphics.DrawLine(Pens.LightGreen, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next
                    '画个横线
                    mi(1) = line2_height - (jishuxian_k * 0.9) : e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    ' Example: baseline 467 and jishuxian_k 133 put the 0.9 line just above at 467
                    ' - 119.7 = 347.3, and this 0.8 line at 360.6.
                    mi(1) = line2_height - (jishuxian_k * 0.8) : e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.65) : e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.6) : e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                End If
                '------------------------------------
            Case "成交量"
                ' This branch draws vol2 as bars in the middle panel, with pic_no fixed at 2.
                pic_no = 2
                Select Case pic_no
                    Case 3
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        ' The volume readout is divided by 10000 before printing. Example: 2345678
                        ' prints as "234.57".
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        line2_height = line2.Top
                        ' In Case 2 the bars stand on line2.Top with no bottom gap, and the height
                        ' leaves out the top margin below line1. Example: line1.Top 317, line2.Top
                        ' 467 and Xline11_y 17 give 133 pixels.
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                        ' The readout is vol2 at the cursor bar, divided by 10000 and printed 2
                        ' scaled pixels below line1.
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select

                ' The volume scale runs from zero up to the largest volume among the visible bars,
                ' so the tallest bar fills the panel height.
                close_high = vol2(draw_beg)
                ' Both bounds are inclusive, like the price scan, and the test below skips indexes
                ' past iii.
                For jjj = draw_beg To view_i + draw_beg          '求全屏幕内的最大、小值
                    If jjj <= iii Then
                        If vol2(jjj) > close_high Then
                            close_high = vol2(jjj)
                        End If
                    End If
                Next jjj

                vaule = close_high
                vol_low = 0
                ' With vol_low at 0 the range equals the visible maximum, so a volume of zero sits
                ' on the baseline and the maximum reaches the top of the scale.
                vol_df = vaule - vol_low

                ' If the visible maximum is 0.01 or less, for example all zero volume, no bars are
                ' drawn and no division by vol_df happens.
                If vol_df > 0.01 Then
                    ' Example: jishuxian_k 133 and a visible maximum of 2,660,000 give 0.00005
                    ' pixels per unit.
                    vol_display_k = jishuxian_k / vol_df    '窗口大小的像素值除以窗口价格值，求出增长率
                    i = draw_beg
                    ko3 = Math.Round(line2_height) '第一个价格

                    For jjj = 0 To view_i
                        If (i + jjj) <= iii Then
                            ko1 = x00 - (jjj * picture_step)
                            ' Example: vol_display_k 0.00005, baseline 467 and a volume of
                            ' 1,330,000 give 467 - 66.5 = 400.5, which rounds to 400.
                            ko2 = Math.Round(line2_height - (vol_display_k * (vol2(i + jjj) - vol_low)))

                            ' Bar colour compares this close with the older bar's close, not with
                            ' this bar's open. A close equal to or above the previous close is
                            ' red.
                            If price(i + jjj) >= price(i + jjj + 1) Then
                                ' Bars are filled 2 * picture_b wide when picture_b is at least 1.
                                ' Otherwise they are drawn as a single vertical line from the
                                ' value down to the baseline.
                                If picture_b >= 1 Then
                                    ' The filled bar starts at the value's y and reaches down to
                                    ' the baseline. Example: ko2 400 and baseline 467 give a bar
                                    ' 67 pixels tall.
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    ' With picture_b 0, a single vertical line from the value down
                                    ' to the baseline takes the place of the bar.
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                ' Bars whose close is below the older bar's close use the same two
                                ' shapes in lime.
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next
                End If
            ' vol3 is handled like vol2: the readout is divided by 10000, the scale runs from zero
            ' to the visible maximum, and bars are red or lime by comparing closes.
            Case "成交额"
                pic_no = 2
                Select Case pic_no
                    Case 3
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        line2_height = line2.Top
                        ' The Case 2 geometry matches the vol2 branch: baseline at line2.Top and
                        ' 133 pixels of height for line1.Top 317, line2.Top 467 and Xline11_y 17.
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select

                close_high = vol3(draw_beg)

                ' Inclusive scan for the largest visible vol3, skipping indexes past iii.
                For jjj = draw_beg To view_i + draw_beg          '求全屏幕内的最大、小值
                    If jjj <= iii Then
                        If vol3(jjj) > close_high Then
                            close_high = vol3(jjj)
                        End If
                    End If
                Next jjj
                vaule = close_high
                vol_low = 0
                vol_df = vaule - vol_low

                ' As for vol2, a visible maximum of 0.01 or less skips the bars and the division.
                If vol_df > 0.01 Then
                    vol_display_k = jishuxian_k / vol_df    '窗口大小的像素值除以窗口价格值，求出增长率
                    i = draw_beg
                    ko3 = Math.Round(line2_height) '第一个价格
                    For jjj = 0 To view_i
                        If (i + jjj) <= iii Then
                            ko1 = x00 - (jjj * picture_step)
                            ' Example: vol_display_k 0.001, baseline 467 and an amount of 50,000
                            ' give 467 - 50 = 417.
                            ko2 = Math.Round(line2_height - (vol_display_k * (vol3(i + jjj) - vol_low)))
                            If price(i + jjj) >= price(i + jjj + 1) Then
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next
                End If
            ' Buy/sell candles reuse the main chart's price_viewmin and price_viewmax, so their
            ' shape matches the upper candles rescaled into this panel.
            Case "买卖K线"
                ' pic_no 2 sends this branch to its Case 2 geometry, between line1 and line2.
                pic_no = 2
                Select Case pic_no
                    Case 3
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        i = draw_beg
                        For jjj = 0 To view_i
                            If (i + jjj) <= iii Then
                                ' This gives the same x as x00 - jjj * picture_step, using the
                                ' picture_beg value that may have been adjusted above.
                                ko1 = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (jjj * picture_step)
                                ' In Case 3 the scale height is line2_height - line2.Top -
                                ' Xline11_y. Example: baseline 595, line2.Top 467 and Xline11_y 17
                                ' give 111, so a close halfway through the price range maps to 595
                                ' - 55.5 = 539.5, rounded to 540.
                                ko2 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko3 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_open(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko4 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_high(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko5 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_low(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))

                                ' These day offsets index zqh_买卖K线 for this bar and for the older
                                ' bar, so each colour test compares the two days.
                                datebeg_x = stockdate(i + jjj)
                                stockcodei = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(i + jjj + 1)
                                metadata_chazhi = datebeg_x.ToOADate - datebeg.ToOADate

                                If zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 < zqh_买卖K线(metadata_chazhi).Line1 Then   '黄
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    ' Bodies are added only when picture_step is above 2. Narrower
                                    ' steps show just the high-low line.
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        ' The body runs from the upper to the lower of open and
                                        ' close, whichever way the price moved.
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        ' ko2 and ko3 are Integers, so this test is true only when
                                        ' both round to the same pixel, and a tick replaces an
                                        ' empty rectangle.
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 < zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 > zqh_买卖K线(metadata_chazhi).Line1 Then '蓝色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 Then '红色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else  '绿色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    ' Here the baseline is raised 5 * display_y_k above line2.Top for bottom
                    ' padding. The scale height runs from there up to line1.Top plus the top
                    ' margin. Example: line2.Top 467, line1.Top 317, Xline11_y 17, display_y_k 1
                    ' gives baseline 462 and height 128.
                    Case 2
                        vol_df = 5 * display_y_k
                        line2_height = line2.Top - vol_df
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y - vol_df
                        ' i is the base index, as in the candle loop, and jjj is the offset from
                        ' it.
                        i = draw_beg                                   '求全屏幕内
                        For jjj = 0 To view_i
                            If (i + jjj) <= iii Then
                                ' This gives the same x as the candles in the price panel for the
                                ' same jjj.
                                ko1 = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (jjj * picture_step)
                                ' The scale height here is line2_height - line1.Top - Xline11_y.
                                ' Example: baseline 462, line1.Top 317 and Xline11_y 17 give 128,
                                ' so a close at price_viewmax maps to y 334 and one at
                                ' price_viewmin to 462.
                                ko2 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ' Open, high and low use the same mapping, so the buy/sell candles
                                ' keep the shape of the price candles.
                                ko3 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_open(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko4 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_high(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko5 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_low(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))

                                ' Like the metadata arrays, zqh_买卖K线 is indexed by calendar-day
                                ' offset from datebeg. stockcodei is this bar's day and
                                ' metadata_chazhi is the older bar's day.
                                datebeg_x = stockdate(i + jjj)
                                stockcodei = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(i + jjj + 1)
                                metadata_chazhi = datebeg_x.ToOADate - datebeg.ToOADate

                                ' The crossing tests must come before the plain Line2 > Line1
                                ' test. Otherwise a bar where Line2 has just moved above Line1
                                ' would be drawn red instead of yellow. Yellow means Line2 is
                                ' above Line1 now and was below it on the older bar.
                                If zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 < zqh_买卖K线(metadata_chazhi).Line1 Then  '黄色
                                    ' The high-low line runs from the high y ko4 down to the low y
                                    ' ko5 through the bar centre.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    ' Bodies are drawn only when bars are more than 2 pixels
                                    ' apart. Narrower steps show just the high-low line.
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        ' The body spans from the upper to the lower of open and
                                        ' close, because the colour here does not depend on
                                        ' whether the bar rose or fell.
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        ' ko2 and ko3 are Integers, so this test means open and
                                        ' close round to the same pixel. A horizontal tick
                                        ' replaces a zero-height rectangle.
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            ' In the tick branch mi(3) is the right end x, ko1 +
                                            ' picture_b, not a width as in the rectangle branch.
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            ' Otherwise the body is filled between the two rounded
                                            ' y values, 2 * picture_b wide.
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 < zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 > zqh_买卖K线(metadata_chazhi).Line1 Then '蓝色
                                    ' Light blue means Line2 is below Line1 now and was above it
                                    ' on the older bar.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 Then  '红色
                                    ' Red means Line2 is above Line1 on this bar, without the
                                    ' crossing already caught by the yellow test.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '绿色
                                    ' Lime covers the remaining cases: Line2 at or below Line1 on
                                    ' this bar without a fresh crossing, including equal values.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                End Select
            ' This name draws nothing in the middle panel. Only its caption is printed further
            ' down.
            Case "其他"
        End Select
        Select Case pic3_indexname
            ' The bottom panel repeats the middle panel's indicators with pic_no 3. Readouts are
            ' placed 2 * display_y_k below line2 instead of line1.
            Case "metadata_buy"
                ' metadata_buy is drawn in the bottom panel only when zq_开关 equals "日", as in the
                ' middle panel.
                If zq_开关 = "日" Then
                    ' pic_no 3 sends the inner Select to Case 3, which measures from line2 down to
                    ' the box bottom.
                    pic_no = 3
                    Select Case pic_no
                        Case 3
                            ' The baseline is the bottom of the box, and the height is the bottom
                            ' panel minus the 17 * display_y_k top margin.
                            line2_height = view_y
                            ' Example: view_y 600, line2.Top 467 and Xline11_y 17 give 116 pixels
                            ' of height above the baseline at 600.
                            jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' The readout sits 2 scaled pixels below line2, the top of the bottom
                            ' panel.
                            e.Graphics.DrawString(Format(metadata_buy(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            line2_height = line2.Top
                            jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_buy(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    vaule = 1
                    vol_low = 0
                    i = draw_beg
                    For jjj = 0 To view_i
                        If (i + jjj) < iii Then
                            ko1 = x00 - (jjj * picture_step)
                            datebeg_x = stockdate(i + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' Example: baseline 600, jishuxian_k 116 and a value of 0.5 give 600 -
                            ' 58 = 542.
                            ko2 = Math.Round(line2_height - (jishuxian_k * metadata_buy(d1)))
                            datebeg_x = stockdate(i + 1 + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ko3 = Math.Round(line2_height - (jishuxian_k * metadata_buy(d1)))
                            If (i + jjj + 1 + 10) < iii Then       '画指标线
                                mi(1) = ko1 : mi(2) = ko2 : mi(3) = ko1 - picture_step : mi(4) = ko3
                                e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next
                    '画个横线
                    mi(1) = line2_height - (jishuxian_k * 0.95) : e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    ' The reference lines use the bottom panel's baseline and height. Example:
                    ' baseline 600 and jishuxian_k 116 put the 0.95 line just above at 489.8 and
                    ' this 0.8 line at 507.2.
                    mi(1) = line2_height - (jishuxian_k * 0.8) : e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.65) : e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.6) : e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                End If
                '---------------------------------------
            Case "metadata_sale"
                ' metadata_sale repeats the buy steps in the bottom panel, with a light green line
                ' and the top reference line at 0.9.
                If zq_开关 = "日" Then
                    pic_no = 3
                    Select Case pic_no
                        Case 3
                            line2_height = view_y
                            jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            line2_height = line2.Top
                            jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(d1), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    vaule = 1
                    vol_low = 0
                    i = draw_beg
                    For jjj = 0 To view_i
                        If (i + jjj) < iii Then
                            ko1 = x00 - (jjj * picture_step)
                            datebeg_x = stockdate(i + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ' Example: baseline 600, jishuxian_k 116 and a value of 0.25 give 600
                            ' - 29 = 571.
                            ko2 = Math.Round(line2_height - (jishuxian_k * metadata_sale(d1)))
                            datebeg_x = stockdate(i + 1 + jjj)
                            d1 = datebeg_x.ToOADate - datebeg.ToOADate
                            ko3 = Math.Round(line2_height - (jishuxian_k * metadata_sale(d1)))
                            If (i + jjj + 1 + 10) < iii Then       '画指标线
                                mi(1) = ko1 : mi(2) = ko2 : mi(3) = ko1 - picture_step : mi(4) = ko3
                                e.Graphics.DrawLine(Pens.LightGreen, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next
                    '画个横线
                    mi(1) = line2_height - (jishuxian_k * 0.9) : e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.8) : e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.65) : e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = line2_height - (jishuxian_k * 0.6) : e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                End If
                '------------------------------------
            Case "成交量"
                ' pic_no 3 selects the bottom-panel Case 3 geometry for vol2.
                pic_no = 3
                pic_no = 3
                Select Case pic_no
                    Case 3
                        ' Volume in the bottom panel keeps a 5 * display_y_k gap above the box
                        ' bottom.
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        ' Example: view_y 600, display_y_k 1, line2.Top 467 and Xline11_y 17 give
                        ' a baseline of 595 and a height of 600 - 467 - 17 - 5 = 111.
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        ' The readout is vol2 at the cursor bar, divided by 10000 and printed just
                        ' below line2.
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        line2_height = line2.Top
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select

                close_high = vol2(draw_beg)
                For jjj = draw_beg To view_i + draw_beg          '求全屏幕内的最大、小值
                    If jjj <= iii Then
                        If vol2(jjj) > close_high Then
                            close_high = vol2(jjj)
                        End If
                    End If
                Next jjj

                vaule = close_high
                vol_low = 0
                vol_df = vaule - vol_low

                ' A visible maximum of 0.01 or less draws no bars and avoids the division below.
                If vol_df > 0.01 Then
                    ' Example: a height of 111 and a maximum of 2,220,000 give 0.00005 pixels per
                    ' unit.
                    vol_display_k = jishuxian_k / vol_df    '窗口大小的像素值除以窗口价格值，求出增长率
                    i = draw_beg
                    ko3 = Math.Round(line2_height) '第一个价格

                    For jjj = 0 To view_i
                        If (i + jjj) <= iii Then
                            ko1 = x00 - (jjj * picture_step)
                            ' Example: baseline 595, vol_display_k 0.00005 and a volume of
                            ' 1,110,000 give 595 - 55.5 = 539.5, which rounds to the even value
                            ' 540.
                            ko2 = Math.Round(line2_height - (vol_display_k * (vol2(i + jjj) - vol_low)))

                            ' The colour compares this bar's close with the older bar's close, as
                            ' in the middle panel.
                            If price(i + jjj) >= price(i + jjj + 1) Then
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    ' Example: ko2 540 and baseline 595 give a bar 55 pixels tall.
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next
                End If
            ' vol3 in the bottom panel follows the same steps as vol2 there.
            Case "成交额"
                pic_no = 3
                Select Case pic_no
                    Case 3
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        ' The baseline sits 5 * display_y_k above the box bottom, with the same
                        ' height formula as the vol2 bottom branch.
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        line2_height = line2.Top
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select

                close_high = vol3(draw_beg)

                For jjj = draw_beg To view_i + draw_beg          '求全屏幕内的最大、小值
                    If jjj <= iii Then
                        If vol3(jjj) > close_high Then
                            close_high = vol3(jjj)
                        End If
                    End If
                Next jjj
                vaule = close_high
                vol_low = 0
                vol_df = vaule - vol_low

                If vol_df > 0.01 Then
                    vol_display_k = jishuxian_k / vol_df    '窗口大小的像素值除以窗口价格值，求出增长率
                    i = draw_beg
                    ko3 = Math.Round(line2_height) '第一个价格
                    For jjj = 0 To view_i
                        If (i + jjj) <= iii Then
                            ko1 = x00 - (jjj * picture_step)
                            ko2 = Math.Round(line2_height - (vol_display_k * (vol3(i + jjj) - vol_low)))
                            If price(i + jjj) >= price(i + jjj + 1) Then
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If picture_b >= 1 Then
                                    mi(1) = ko1 - picture_b : mi(2) = ko2
                                    mi(3) = 2 * picture_b : mi(4) = line2_height - ko2
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = ko1 : mi(2) = ko2 : mi(3) = line2_height
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next
                End If
            ' Buy/sell candles in the bottom panel, with pic_no 3 selecting Case 3.
            Case "买卖K线"
                pic_no = 3
                Select Case pic_no
                    ' In the bottom panel the baseline is 5 * display_y_k above the box bottom.
                    ' The scale height is measured from line2.Top plus the top margin.
                    Case 3
                        vol_df = 5 * display_y_k
                        line2_height = view_y - vol_df
                        jishuxian_k = (view_y - line2.Top) - XLine.Xline11_y - vol_df
                        i = draw_beg                                                    '求全屏幕内
                        For jjj = 0 To view_i
                            If (i + jjj) <= iii Then
                                ' This matches the candle x in the price panel for the same jjj.
                                ko1 = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (jjj * picture_step)
                                ' Here the scale height is line2_height - line2.Top - Xline11_y,
                                ' which equals jishuxian_k. Example: baseline 595, line2.Top 467
                                ' and Xline11_y 17 give 111, and a close at price_viewmax maps to
                                ' y 484.
                                ko2 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko3 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_open(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko4 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_high(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko5 = Math.Round(line2_height - ((line2_height - line2.Top - XLine.Xline11_y) * (price_low(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))

                                ' The day offsets of this bar and the older bar index zqh_买卖K线 by
                                ' calendar day, not by bar index.
                                datebeg_x = stockdate(i + jjj)
                                stockcodei = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(i + jjj + 1)
                                metadata_chazhi = datebeg_x.ToOADate - datebeg.ToOADate

                                ' As in the middle panel, the two crossing tests come before the
                                ' plain Line2 > Line1 test, so a fresh upward crossing shows
                                ' yellow and not red.
                                If zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 < zqh_买卖K线(metadata_chazhi).Line1 Then   '黄
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    ' With picture_step 2 or less only the high-low line is drawn.
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        ' The body spans from the upper to the lower of open and
                                        ' close, because the colour does not depend on the bar's
                                        ' direction.
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        ' Open and close on the same pixel give a horizontal tick
                                        ' 2 * picture_b long instead of an empty rectangle.
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 < zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 > zqh_买卖K线(metadata_chazhi).Line1 Then '蓝色
                                    ' Light blue marks Line2 moving below Line1 between the older
                                    ' bar and this one.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 Then '红色
                                    ' Red marks Line2 above Line1 with no fresh crossing.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else  '绿色
                                    ' Lime covers the rest, including Line2 equal to Line1.
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    ' Case 2 repeats the middle-panel geometry, with the baseline 5 * display_y_k
                    ' above line2.Top.
                    Case 2
                        vol_df = 5 * display_y_k
                        line2_height = line2.Top - vol_df
                        ' Example: line2.Top 467, line1.Top 317, Xline11_y 17 and display_y_k 1
                        ' give a height of 128 above the baseline at 462.
                        jishuxian_k = (line2.Top - line1.Top) - XLine.Xline11_y - vol_df
                        i = draw_beg
                        '求全屏幕内
                        For jjj = 0 To view_i
                            If (i + jjj) <= iii Then
                                ko1 = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (jjj * picture_step)
                                ko2 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko3 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_open(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko4 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_high(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))
                                ko5 = Math.Round(line2_height - ((line2_height - line1.Top - XLine.Xline11_y) * (price_low(i + jjj) - price_viewmin) / (price_viewmax - price_viewmin)))

                                datebeg_x = stockdate(i + jjj)
                                ' This is the older bar's day offset, used by the crossing tests
                                ' below.
                                stockcodei = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(i + jjj + 1)
                                metadata_chazhi = datebeg_x.ToOADate - datebeg.ToOADate

                                If zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 < zqh_买卖K线(metadata_chazhi).Line1 Then  '黄色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 < zqh_买卖K线(stockcodei).Line1 And zqh_买卖K线(metadata_chazhi).Line2 > zqh_买卖K线(metadata_chazhi).Line1 Then '蓝色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf zqh_买卖K线(stockcodei).Line2 > zqh_买卖K线(stockcodei).Line1 Then  '红色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '绿色
                                    mi(1) = ko1 : mi(2) = ko4 : mi(4) = ko5
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))
                                    If picture_step > 2 Then
                                        '画方格
                                        mi(1) = ko1 - picture_b : mi(3) = 2 * picture_b
                                        If ko2 > ko3 Then
                                            mi(2) = ko3 : mi(4) = ko2 - ko3
                                        Else
                                            mi(2) = ko2 : mi(4) = ko3 - ko2
                                        End If
                                        If Math.Abs(ko2 - ko3) < 0.2 Then
                                            mi(1) = ko1 - picture_b : mi(3) = ko1 + picture_b : mi(2) = ko2
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                End Select
            ' This name draws nothing in the bottom panel, apart from its caption below.
            Case "其他"
        End Select
        ' The trend-flow indicators get English captions. Any other indicator name is printed as
        ' is, 21 * display_x_k in from the left, just below its divider.
        If pic2_indexname = "metadata_buy" Then
            ' Captions sit 3 unscaled pixels below the divider, 21 * display_x_k from the left.
            e.Graphics.DrawString("UpTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        ElseIf pic2_indexname = "metadata_sale" Then
            e.Graphics.DrawString("DownTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        Else
            e.Graphics.DrawString(pic2_indexname, myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        End If

        If pic3_indexname = "metadata_buy" Then
            ' The bottom panel's caption follows the same rules, placed just below line2.
            e.Graphics.DrawString("UpTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        ElseIf pic3_indexname = "metadata_sale" Then
            e.Graphics.DrawString("DownTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        Else
            e.Graphics.DrawString(pic3_indexname, myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        End If
        ' The font is released after the last caption, since nothing after this point draws text.
        myfont.Dispose()

        ' When get_snamei_on is 0 the title shows stockcode. Otherwise it shows the code of
        ' sname(snamei). Both include zq_开关 and str标题.
        If get_snamei_on = 0 Then
            ' The title joins version_number, the code, zq_开关 followed by a fixed suffix, and
            ' str标题 in parentheses.
            Me.Text = version_number & "   [" & stockcode & "  " & zq_开关 & "K线] -----(" & str标题 & ")"
        Else
            ' Here the code comes from the sname entry at snamei instead of stockcode.
            Me.Text = version_number & "   [" & sname(snamei).code & "  " & zq_开关 & "K线] -----(" & str标题 & ")"
        End If
        ' start_input is called at the end of each paint, after the title has been set.
        start_input()
    End Sub
End Class
