' Paints a three-panel stock chart onto PictureBox1. The top panel holds candlesticks and six
' moving-average lines. The middle and bottom panels, divided by the draggable line1 and line2,
' each show an indicator picked by pic2_indexname or pic3_indexname. Layout (grid rows, labels,
' side info boxes) is recomputed only when the width changes or a splitter has moved and been
' released, and the results are cached in XLine and form fields that later paints reuse. Each
' paint derives the visible bar range and the top panel's price range, and the lower panels reuse
' its x positions, with index draw_beg drawn rightmost and each higher index one picture_step
' further left. The paint ends by captioning the panels, setting the window title and calling
' start_input.
Option Strict Off
Option Explicit On
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " PictureBox1_Paint "

    ''' <summary>
    ''' Runs on every repaint of PictureBox1. It reads form-level fields such as the price arrays,
    ''' iii, draw_beg, picture_step, picture_beg and find_k. It writes back view_x, view_y, view_i,
    ''' picture_b, x00, y00, the price range fields and sometimes picture_beg and draw_beg, so those
    ''' fields hold the values of the most recent paint.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim myPen As Pen
        Dim x As Double
        ' k, i and n receive Double differences of OADate values, so being Integers they hold
        ' whole day counts.
        Dim b, c, i, k, n As Integer
        Dim TEMP_y, jishuxian_k As Double
        Dim y11, k_tu_1, k_tu_2 As Double
        Dim yi As Double
        ' p_i and the p_y* variables are Integers, so every mapped coordinate is rounded to a
        ' whole pixel before drawing; the flat-body tests further down rely on this.
        Dim yi_old As Integer
        Dim p_i, p_ymax_i, p_ymin_i, p_ymax1_i, p_ymin1_i As Integer
        Dim k_mod_temp, TEMP_i As Double
        ' The font is created on each paint and disposed near the end, after the last DrawString
        ' that uses it.
        Dim myfont As New Font("Arial", 9.0F)
        myPen = New Pen(Color.DimGray, 1.0F)
        ' The layout block runs when the width differs from the cached view_x by more than 0.3 px,
        ' or when a splitter's Top differs from the value saved at the last layout and that
        ' splitter is not being held. While line1 or line2 is dragged the old layout stays, and
        ' the first paint after release picks up the new position. A height change alone does not
        ' enter the block, so view_y keeps its earlier value until the width or a splitter
        ' changes.
        If (Math.Abs(view_x - PictureBox1.Width) > 0.3) Or (Not Line1MouseDown And Math.Abs(line1.Top - OldLine1Top) > 0.3) _
            Or (Not Line2MouseDown And Math.Abs(line2.Top - OldLine2Top) > 0.3) Then
            view_x = PictureBox1.Width
            view_y = PictureBox1.Height

            ' Both splitter lines are stretched to the full chart width so they can be grabbed
            ' anywhere across it.
            line1.Width = view_x
            line2.Width = view_x
            ' Saving the tops here is what lets the test above notice the next move of either
            ' splitter.
            OldLine1Top = line1.Top
            OldLine2Top = line2.Top

            ' Each label follows its splitter, sitting 2 scaled pixels below it.
            Label1.Top = line1.Top + 2 * display_y_k
            Label2.Top = line2.Top + 2 * display_y_k


            ' The top panel keeps a 17 px header row (scaled by display_y_k), then has grid rows
            ' one third and two thirds of the way down to line1. With display_y_k 1 and line1.Top
            ' 317: Xline11_y 17, Xline12_y 117, Xline13_y 217.
            XLine.Xline11_y = 17 * display_y_k
            XLine.Xline12_y = (line1.Top - XLine.Xline11_y) / 3 + XLine.Xline11_y
            XLine.Xline13_y = (line1.Top - XLine.Xline11_y) * 2 / 3 + XLine.Xline11_y

            ' The middle panel gets its own 17 px header below line1 and a midline halfway to
            ' line2. With line1.Top 317 and line2.Top 467: xline21_y 334, xline20_y 400.5.
            XLine.xline21_y = line1.Top + 17 * display_y_k
            XLine.xline20_y = (line2.Top - XLine.xline21_y) / 2 + XLine.xline21_y

            ' The bottom panel repeats the pattern below line2. With line2.Top 467 and view_y 600:
            ' xline31_y 484, xline30_y 542.
            XLine.xline31_y = line2.Top + 17 * display_y_k
            XLine.xline30_y = (view_y - XLine.xline31_y) / 2 + XLine.xline31_y


            ' Pic_CloseInfo1 is a fixed 70 by 135 scaled-pixel box at the top left of
            ' Pic1_width.Panel2. Pic_CloseInfo2 sits beside it, as tall, and takes the rest of
            ' that panel's width.
            Pic_CloseInfo1.Top = 1
            Pic_CloseInfo1.Left = 0
            Pic_CloseInfo1.Height = 135 * display_y_k
            Pic_CloseInfo1.Width = 70 * display_x_k
            Pic_CloseInfo2.Top = Pic_CloseInfo1.Top
            Pic_CloseInfo2.Left = Pic_CloseInfo1.Left + Pic_CloseInfo1.Width
            Pic_CloseInfo2.Height = Pic_CloseInfo1.Height
            Pic_CloseInfo2.Width = Pic1_width.Panel2.Width - Pic_CloseInfo1.Width

            ' The text box fills Panel2 under the info boxes. Its height comes from PictureBox1's
            ' view_y, so its bottom tracks the chart's height.
            text_jishushuoming.Top = Pic_CloseInfo1.Top + Pic_CloseInfo1.Height
            text_jishushuoming.Left = Pic_CloseInfo1.Left
            text_jishushuoming.Width = Pic1_width.Panel2.Width
            text_jishushuoming.Height = view_y - Pic_CloseInfo1.Top - Pic_CloseInfo1.Height

            ' The find-price line spans from the top grid row to the bottom of the picture,
            ' crossing all three panels.
            FindpriceLine_y1 = XLine.Xline11_y
            FindpriceLine_y2 = view_y

        End If

        ' The dotted grid rows are drawn on every paint from the cached XLine positions. The pen
        ' is disposed right after because only these lines use it.
        myPen.DashStyle = Drawing2D.DashStyle.Dot
        e.Graphics.DrawLine(myPen, 0, XLine.Xline11_y, view_x, XLine.Xline11_y)
        e.Graphics.DrawLine(myPen, 0, XLine.Xline12_y, view_x, XLine.Xline12_y)
        e.Graphics.DrawLine(myPen, 0, XLine.Xline13_y, view_x, XLine.Xline13_y)

        e.Graphics.DrawLine(myPen, 0, XLine.xline21_y, view_x, XLine.xline21_y)
        e.Graphics.DrawLine(myPen, 0, XLine.xline20_y, view_x, XLine.xline20_y)

        e.Graphics.DrawLine(myPen, 0, XLine.xline31_y, view_x, XLine.xline31_y)
        e.Graphics.DrawLine(myPen, 0, XLine.xline30_y, view_x, XLine.xline30_y)
        myPen.Dispose()

        ' picture_b is half the candle body width for the bar step in pixels. Bodies are 2 *
        ' picture_b wide, so a gap remains between bars; step 5 gives picture_b 2, a 4 px body and
        ' 1 px gap. A step not listed, such as 12, leaves picture_b at its value from the previous
        ' paint.
        Select Case picture_step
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

        ' Bar indexes here start at 1, so a draw_beg or find_k below 1 is raised to 1 before any
        ' array is read with it.
        If draw_beg < 1 Then
            draw_beg = 1
        End If
        If find_k < 1 Then
            find_k = 1
        End If

        ' view_i is how many more bars after draw_beg fit in the width left after a 30 px right
        ' margin. The loops run c from 0 to view_i, so view_i + 1 bars are drawn. With view_x 800,
        ' display_x_k 1 and step 5, view_i is 770 / 5 = 154.
        view_i = ((view_x - 30 * display_x_k) / picture_step)
        ' This clamp keeps the last index at iii. With iii 100 and draw_beg 90, view_i drops from
        ' 154 to 10, and the loops visit indexes 90 to 100.
        If (view_i + draw_beg) > iii - 1 Then
            view_i = iii - draw_beg
        End If

        ' The running high and low are seeded from the first visible bar, and the loop scans the
        ' inclusive range draw_beg to draw_beg + view_i.
        x = price_high(draw_beg)
        TEMP_i = price_low(draw_beg)

        For c = draw_beg To view_i + draw_beg
            If price_high(c) > x Then
                x = price_high(c)
            End If
            If price_low(c) < TEMP_i Then
                TEMP_i = price_low(c)
            End If
        Next
        price_viewmax = x
        price_viewmin = TEMP_i
        ' A floor of 0.0005 on the range keeps the divisions below finite when every visible bar
        ' has the same price. If all highs and lows are 10.0, the max becomes 10.0005.
        If (price_viewmax - price_viewmin) < 0.0005 Then
            price_viewmax = price_viewmin + 0.0005
        End If
        ' price_view_high is the visible price span. It drives the pixel scale and the two
        ' intermediate axis labels.
        price_view_high = price_viewmax - price_viewmin

        ' Pixel height of the top plotting area, from the top grid row down to line1.
        Pic1_DrawKline_high = line1.Top - XLine.Xline11_y

        ' x00 is the x of bar c = 0, which is index draw_beg and the rightmost bar. picture_beg
        ' shifts it left by whole steps, leaving empty space at the right edge.
        x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)

        ' If the shift would put the first bar left of the 30 px margin, picture_beg is recomputed
        ' so x00 lands about five steps from the left edge. With view_x 800, display_x_k 1, step 5
        ' and picture_beg 160: x00 = 770 - 800 = -30. Then picture_beg = (770 - 25) / 5 = 149 and
        ' x00 = 770 - 745 = 25.
        If x00 < (30 * display_x_k) Then
            picture_beg = ((view_x - (30 * display_x_k) - 5 * picture_step) / picture_step)
            x00 = view_x - (30 * display_x_k) - (picture_beg * picture_step)
        End If

        ' Pixels per unit of price in the top panel.
        Pic1_DrawKline_high_Mod_Price_k = Pic1_DrawKline_high / price_view_high

        ' With this origin, y00 - scale * p equals line1.Top - scale * (p - price_viewmin), so the
        ' lowest visible price lands on line1 and the highest on Xline11_y. For a 300 px panel
        ' over prices 10 to 13 the scale is 100, and price 11.5 is drawn 150 px above line1.
        y00 = line1.Top + Pic1_DrawKline_high_Mod_Price_k * price_viewmin

        b = draw_beg
        For c = 0 To view_i
            ' This guard skips any offset that would run past the last bar iii.
            If (b + c) <= iii Then
                ' Each higher index moves one picture_step to the left of the bar before it.
                p_i = x00 - (c * picture_step)
                ' Despite the names, p_ymax_i is the close's y, p_ymin_i the open's, p_ymax1_i the
                ' high's and p_ymin1_i the low's.
                p_ymax_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price(b + c))
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_open(b + c))
                p_ymax1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_high(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_low(b + c))
                ' A bar with open at or below close is drawn red, otherwise lime. In both cases
                ' the wick runs from the high's y to the low's y.
                If (price_open(b + c) <= price(b + c)) Then
                    e.Graphics.DrawLine(Pens.Red, p_i, p_ymax1_i, p_i, p_ymin1_i)
                    ' Screen y grows downward, so for a rising bar the close sits higher and has
                    ' the smaller y. The body starts at the close's y with height open y minus
                    ' close y.
                    mi(1) = p_i - picture_b
                    mi(2) = p_ymax_i
                    mi(3) = 2 * picture_b
                    mi(4) = p_ymin_i - p_ymax_i
                    ' A flat body, or a picture_b of 0, gets a horizontal tick instead of a
                    ' rectangle. When picture_b is 0 both ends of the tick coincide, so it is
                    ' lengthened by one pixel to stay visible.
                    If (mi(4) <> 0) And (picture_b > 0) Then
                        e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                    Else
                        mi(5) = p_i + picture_b
                        If mi(1) = mi(5) Then
                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                Else
                    ' For a falling bar the open is the higher price, so the body starts at the
                    ' open's y and its height is close y minus open y.
                    e.Graphics.DrawLine(Pens.Lime, p_i, p_ymax1_i, p_i, p_ymin1_i)
                    mi(1) = p_i - picture_b
                    mi(2) = p_ymin_i
                    mi(3) = 2 * picture_b
                    mi(4) = p_ymax_i - p_ymin_i
                    ' After rounding, a falling bar's height is positive unless open and close map
                    ' to the same pixel row, in which case the tick branch runs.
                    If (mi(4) > 0) And (picture_b > 0) Then
                        e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                    Else
                        mi(5) = p_i + picture_b
                        If mi(1) = mi(5) Then
                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                End If

                ' Each moving-average segment joins this bar's average to the average of the next
                ' index, one step to the left. p_ymin_i and p_ymin1_i are reused here as scratch
                ' for the two endpoints.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_5days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_5days(b + 1 + c))
                ' The 5-day segment is drawn only when b + c + 1 + 5 < iii, so the older endpoint
                ' has more than 5 bars after it before iii. Each longer average below uses its own
                ' length the same way; with iii 300, 250-day segments appear only while b + c + 1
                ' is at most 48.
                If ((b + c + 1 + 5) < iii) Then
                    ' A segment is drawn only if both endpoints lie strictly between the top grid
                    ' row and line1. A segment that leaves the visible price range is dropped
                    ' whole, not clipped, so it never runs into the header or the middle panel.
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.White, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If

                ' 10-day average in light sky blue, with the same history margin and panel bounds
                ' test using 10.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_10days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_10days(b + 1 + c))
                If ((b + c + 1 + 10) < iii) Then
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.LightSkyBlue, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If

                ' 30-day average in lime, requiring more than 30 bars beyond the older endpoint.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_30days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_30days(b + 1 + c))
                If ((b + c + 1 + 30) < iii) Then
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.Lime, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If

                ' 60-day average in fuchsia, requiring more than 60 bars beyond the older
                ' endpoint.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_60days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_60days(b + 1 + c))
                If ((b + c + 1 + 60) < iii) Then
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.Fuchsia, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If

                ' 120-day average in cyan, requiring more than 120 bars beyond the older endpoint.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_120days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_120days(b + 1 + c))
                If ((b + c + 1 + 120) < iii) Then
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.Cyan, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If

                ' 250-day average in firebrick, requiring more than 250 bars beyond the older
                ' endpoint.
                p_ymin_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_250days(b + c))
                p_ymin1_i = y00 - (Pic1_DrawKline_high_Mod_Price_k * price_250days(b + 1 + c))
                If ((b + c + 1 + 250) < iii) Then
                    If (((p_ymin_i > XLine.Xline11_y) And (p_ymin1_i > XLine.Xline11_y)) _
                    And ((p_ymin_i < line1.Top) And (p_ymin1_i < line1.Top))) Then
                        e.Graphics.DrawLine(Pens.Firebrick, p_i, p_ymin_i, p_i - picture_step, p_ymin1_i)
                    End If
                End If
            End If
        Next c

        ' Axis labels show two decimals above 1.8 and three at or below it, so small prices keep a
        ' useful digit. The maximum is written at the top grid row.
        If price_viewmax > 1.8 Then
            e.Graphics.DrawString(Format(price_viewmax, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline11_y)
        Else
            e.Graphics.DrawString(Format(price_viewmax, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline11_y)
        End If
        If price_viewmin > 1.8 Then
            ' The minimum is written 15 scaled pixels above line1 so its text stays inside the top
            ' panel.
            e.Graphics.DrawString(Format(price_viewmin, "###.##"), myfont, Brushes.DeepSkyBlue, 1, line1.Top - 15 * display_y_k)
        Else
            e.Graphics.DrawString(Format(price_viewmin, "###.###"), myfont, Brushes.DeepSkyBlue, 1, line1.Top - 15 * display_y_k)
        End If

        ' Xline12_y is one third of the way down from the top, so its label is two thirds of the
        ' span above the minimum. For prices 10 to 13 it reads 12.
        TEMP_y = price_view_high * 2 / 3 + price_viewmin
        If (TEMP_y > 1.8) Then
            e.Graphics.DrawString(Format(TEMP_y, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline12_y - 15 * display_y_k)
        Else
            e.Graphics.DrawString(Format(TEMP_y, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline12_y - 15 * display_y_k)
        End If
        ' Xline13_y is two thirds of the way down, so its label is one third of the span above the
        ' minimum; for prices 10 to 13 it reads 11.
        TEMP_y = price_view_high / 3 + price_viewmin
        If (TEMP_y > 1.8) Then
            e.Graphics.DrawString(Format(TEMP_y, "###.##"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline13_y - 15 * display_y_k)
        Else
            e.Graphics.DrawString(Format(TEMP_y, "###.###"), myfont, Brushes.DeepSkyBlue, 1, XLine.Xline13_y - 15 * display_y_k)
        End If

        ' The header row shows the caption, then the six moving-average values of bar find_k at
        ' fixed x positions 90 scaled pixels apart. Each value is in its line's color; the 60-day
        ' value uses Magenta, which in System.Drawing is the same color as the Fuchsia line.
        e.Graphics.DrawString("上证综指", myfont, Brushes.Red, 1, 1)
        e.Graphics.DrawString(Format(price_5days(find_k), "###.##"), myfont, Brushes.White, 190 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_10days(find_k), "###.##"), myfont, Brushes.LightSkyBlue, 280 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_30days(find_k), "###.##"), myfont, Brushes.Lime, 370 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_60days(find_k), "###.##"), myfont, Brushes.Magenta, 460 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_120days(find_k), "###.##"), myfont, Brushes.Cyan, 550 * display_x_k, 1)
        e.Graphics.DrawString(Format(price_250days(find_k), "###.##"), myfont, Brushes.Firebrick, 640 * display_x_k, 1)

        ' When FindPriceState is set, a yellow vertical line is drawn at FindpriceLine_x over the
        ' extent fixed in the layout block.
        If FindPriceState Then
            e.Graphics.DrawLine(Pens.Yellow, FindpriceLine_x, FindpriceLine_y1,
                 FindpriceLine_x, FindpriceLine_y2)
        End If

        ''''''''''''''''''''''''''''''''''''''''''''' 2
        Select Case pic2_indexname
            ' pic2_indexname picks what the middle panel plots. A name that matches no case plots
            ' nothing there, and only its caption is drawn further down.
            Case "metadata_buy"
                ' This indicator is plotted only when zq_开关 is "日"; any other value leaves the
                ' panel empty apart from its caption.
                If zq_开关 = "日" Then
                    ' The constant 2 selects the Case 2 branch, which places the indicator in the
                    ' middle panel. The Case 3 branch holds the bottom-panel layout, and the panel
                    ' 3 block below selects it with the constant 3.
                    Select Case 2
                        Case 3
                            ' Bottom-panel layout: the baseline is view_y and the plotting height
                            ' runs up to 17 scaled pixels below line2.
                            TEMP_y = view_y
                            jishuxian_k = view_y - line2.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            ' metadata_buy is indexed by calendar days since datebeg, not by bar
                            ' index. A bar three calendar days after datebeg reads
                            ' metadata_buy(3).
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_buy(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            TEMP_y = line2.Top
                            ' jishuxian_k holds the panel's drawable height, the scale of its
                            ' indicator line. Middle panel: the baseline is line2.Top,
                            ' and the height is the gap to line1 less the 17 * display_y_k header.
                            ' With line1.Top 317, line2.Top 467 and display_y_k 1, the height is
                            ' 133 and the top is 334, which equals xline21_y.
                            jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                            ' The readout value is taken for bar find_k, converted to its day
                            ' offset the same way.
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            ' The value is written at x 120 + 100 * display_x_k, 2 scaled pixels
                            ' below line1, with three decimals.
                            e.Graphics.DrawString(Format(metadata_buy(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    k_tu_1 = 1.0
                    k_tu_2 = 0
                    b = draw_beg
                    ' This loop uses b + c < iii, stricter than the price loops, because each step
                    ' also reads stockdate(b + 1 + c).
                    For c = 0 To view_i
                        If (b + c) < iii Then
                            p_i = x00 - (c * picture_step)
                            datebeg_x = stockdate(b + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            ' A value of 0 maps to the baseline and 1 to the top of the plotting
                            ' area. With baseline 467 and height 133, a value of 0.5 lands at
                            ' 400.5, the panel's midline.
                            p_ymin_i = TEMP_y - jishuxian_k * metadata_buy(n)
                            datebeg_x = stockdate(b + 1 + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin1_i = TEMP_y - jishuxian_k * metadata_buy(n)
                            ' A segment is drawn only when b + c + 1 + 10 < iii, the same history
                            ' margin the 10-day average uses.
                            If ((b + c + 1 + 10) < iii) Then
                                mi(1) = p_i
                                mi(2) = p_ymin_i
                                mi(3) = p_i - picture_step
                                mi(4) = p_ymin1_i
                                e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next c
                    ' Four full-width reference levels are drawn at 0.95, 0.8, 0.65 and 0.6 of the
                    ' plotting height above the baseline. With baseline 467 and height 133 the 0.8
                    ' level sits at 360.6.
                    mi(1) = TEMP_y - jishuxian_k * 0.95
                    e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.8
                    e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.65
                    e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.6
                    e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                Else
                End If

            ' metadata_sale is plotted exactly like metadata_buy, with a light green line and a
            ' top reference level of 0.9 in place of 0.95.
            Case "metadata_sale"
                If zq_开关 = "日" Then
                    ' The constant 2 again selects the middle-panel layout.
                    Select Case 2
                        Case 3
                            TEMP_y = view_y
                            jishuxian_k = view_y - line2.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            ' The readout is looked up by calendar-day offset from datebeg, as for
                            ' metadata_buy.
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            TEMP_y = line2.Top
                            jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    k_tu_1 = 1.0
                    k_tu_2 = 0
                    b = draw_beg
                    For c = 0 To view_i
                        If (b + c) < iii Then
                            p_i = x00 - (c * picture_step)
                            datebeg_x = stockdate(b + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            ' Values are mapped from baseline (0) to plotting top (1), as in the
                            ' buy indicator.
                            p_ymin_i = TEMP_y - jishuxian_k * metadata_sale(n)
                            datebeg_x = stockdate(b + 1 + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin1_i = TEMP_y - jishuxian_k * metadata_sale(n)
                            If ((b + c + 1 + 10) < iii) Then
                                mi(1) = p_i
                                mi(2) = p_ymin_i
                                mi(3) = p_i - picture_step
                                mi(4) = p_ymin1_i
                                e.Graphics.DrawLine(Pens.LightGreen, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next c
                    ' The red reference level sits at 0.9 of the height; the remaining three
                    ' levels match the buy indicator.
                    mi(1) = TEMP_y - jishuxian_k * 0.9
                    e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.8
                    e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.65
                    e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.6
                    e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                Else
                End If

            ' 成交量 draws vertical bars from vol2, scaled from zero to the largest value in view.
            Case "成交量"
                Select Case 2
                    Case 3
                        ' This layout raises the baseline by 5 scaled pixels and shrinks the
                        ' height by the same amount, leaving a strip at the bottom of the picture.
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        ' The readout divides vol2(find_k) by 10000 and shows two decimals.
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        ' The middle-panel layout uses line2 itself as the baseline, with no
                        ' bottom margin.
                        TEMP_y = line2.Top
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select
                ' The scan takes the largest vol2 over the visible range, skipping indexes past
                ' iii, so the tallest bar reaches the top of the plotting area.
                x = vol2(draw_beg)
                For c = draw_beg To view_i + draw_beg
                    If (c <= iii) Then
                        If (vol2(c) > x) Then
                            x = vol2(c)
                        End If
                    End If
                Next
                k_tu_1 = x
                k_tu_2 = 0

                yi = k_tu_1 - k_tu_2
                ' If the maximum is 0.01 or less, for example when all volumes are zero, no bars
                ' are drawn; this also avoids dividing by zero in the scale.
                If (yi > 0.01) Then
                    ' y11 is pixels per unit of volume. With height 133 and a maximum of
                    ' 2,000,000, a volume of 1,000,000 gives a bar 66.5 px tall.
                    y11 = jishuxian_k / yi

                    b = draw_beg
                    yi_old = TEMP_y
                    For c = 0 To view_i
                        If (b + c) <= iii Then
                            p_i = x00 - (c * picture_step)
                            p_ymin_i = TEMP_y - y11 * (vol2(b + c) - k_tu_2)
                            ' Color comes from comparing this bar's close with the next index's
                            ' close, the bar drawn just to its left. Not lower gives red, lower
                            ' gives lime.
                            If (price(b + c) >= price(b + c + 1)) Then
                                ' With picture_b of at least 1, a filled bar 2 * picture_b wide
                                ' runs from the value's y down to the baseline. Otherwise a
                                ' one-pixel vertical line is drawn.
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next c
                End If
            ' 成交额 is plotted like 成交量, but from vol3.
            Case "成交额"
                Select Case 2
                    Case 3
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        ' The vol3 readout is also divided by 10000.
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        TEMP_y = line2.Top
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select
                ' vol3's visible maximum sets the scale, with zero at the baseline.
                x = vol3(draw_beg)
                For c = draw_beg To view_i + draw_beg
                    If (c <= iii) Then
                        If (vol3(c) > x) Then
                            x = vol3(c)
                        End If
                    End If
                Next
                k_tu_1 = x
                k_tu_2 = 0

                yi = k_tu_1 - k_tu_2
                ' A maximum of 0.01 or less skips the bars, as in the volume case.
                If (yi > 0.01) Then
                    y11 = jishuxian_k / yi

                    b = draw_beg
                    yi_old = TEMP_y
                    For c = 0 To view_i
                        If (b + c) <= iii Then
                            p_i = x00 - (c * picture_step)
                            p_ymin_i = TEMP_y - y11 * (vol3(b + c) - k_tu_2)
                            ' Coloring again compares this close with the next index's close.
                            If (price(b + c) >= price(b + c + 1)) Then
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next c
                End If

            ' 买卖K线 redraws the visible candlesticks inside a lower panel and colors each from the
            ' zqh_买卖K线 records.
            Case "买卖K线"
                Select Case 2
                    Case 3
                        ' Bottom-panel layout: the baseline is 5 scaled pixels above view_y.
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        b = draw_beg
                        For c = 0 To view_i
                            If (b + c) <= iii Then
                                ' x is computed with the same formula as x00, so these candles
                                ' line up with the top panel's bars.
                                p_i = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (c * picture_step)
                                ' Prices use the top panel's visible range: price_viewmin maps to
                                ' TEMP_y and price_viewmax to line2.Top + Xline11_y. Because of
                                ' the 0.0005 floor set earlier, the division is never by zero.
                                p_ymax_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_open(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymax1_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_high(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin1_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_low(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                ' k and i are the calendar-day offsets of this bar and of the next
                                ' index, used to look up their zqh_买卖K线 records.
                                datebeg_x = stockdate(b + c)
                                k = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(b + c + 1)
                                i = datebeg_x.ToOADate - datebeg.ToOADate
                                ' Yellow marks Line2 above Line1 here but below on the next index,
                                ' and light blue the reverse. Failing both, red means Line2 above
                                ' Line1 and lime anything else, equality included. The crossing
                                ' tests must come before the plain state test or they would never
                                ' be reached. VB's And evaluates both sides.
                                If (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) And _
                                     (zqh_买卖K线(i).Line2 < zqh_买卖K线(i).Line1) Then
                                    ' The wick from high to low is always drawn; mi(3) is not used
                                    ' for it.
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    ' Bodies are added only when the step is wider than 2 px;
                                    ' narrower steps show wicks alone.
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        ' The body starts at whichever of the open and close sits
                                        ' higher on screen, with height equal to the pixel gap
                                        ' between them.
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        ' Since the coordinates are whole pixels, a gap below 0.2
                                        ' means open and close share a pixel row. A horizontal
                                        ' tick is then drawn, and mi(3) holds its right end x
                                        ' instead of a width.
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If

                                ElseIf (zqh_买卖K线(k).Line2 < zqh_买卖K线(k).Line1) And _
                                         (zqh_买卖K线(i).Line2 > zqh_买卖K线(i).Line1) Then
                                    ' Light blue branch, laid out like the yellow one.
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)

                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '''''last time choince same
                                    ' Lime branch: Line2 not above Line1 and no crossing.
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))

                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If

                            End If
                        Next c
                    ' Middle-panel layout: the baseline is 5 scaled pixels above line2 and the top
                    ' is 17 px below line1.
                    Case 2
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = line2.Top - k_mod_temp
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y - k_mod_temp
                        b = draw_beg
                        For c = 0 To view_i
                            If (b + c) <= iii Then
                                p_i = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (c * picture_step)
                                ' With line1.Top 317, line2.Top 467 and display_y_k 1, TEMP_y is
                                ' 462 and the top is 334. price_viewmin is drawn at 462 and
                                ' price_viewmax at 334.
                                p_ymax_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_open(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymax1_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_high(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin1_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_low(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                ' Day offsets for this bar and the next index, as in the
                                ' bottom-panel branch.
                                datebeg_x = stockdate(b + c)
                                k = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(b + c + 1)
                                i = datebeg_x.ToOADate - datebeg.ToOADate
                                ' The same four-color rule decides this candle's color.
                                If (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) And _
                                     (zqh_买卖K线(i).Line2 < zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If

                                ElseIf (zqh_买卖K线(k).Line2 < zqh_买卖K线(k).Line1) And _
                                         (zqh_买卖K线(i).Line2 > zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)

                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '''''last time choince same
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))

                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If


                            End If
                        Next c
                End Select


            ' 其他 plots nothing in the middle panel.
            Case "其他"

        End Select

        ''''''''''''''''''''''''''''''''''''''''''''' 3
        Select Case pic3_indexname
            ' pic3_indexname picks the bottom panel's indicator, with the same cases as the middle
            ' panel.
            Case "metadata_buy"
                If zq_开关 = "日" Then
                    ' The constant 3 selects the bottom-panel layout.
                    Select Case 3
                        Case 3
                            ' With view_y 600, line2.Top 467 and display_y_k 1, the height is 116
                            ' and the top is 484, which is xline31_y.
                            TEMP_y = view_y
                            jishuxian_k = view_y - line2.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            ' The readout sits 2 scaled pixels below line2.
                            e.Graphics.DrawString(Format(metadata_buy(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            TEMP_y = line2.Top
                            jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_buy(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    k_tu_1 = 1.0
                    k_tu_2 = 0
                    b = draw_beg
                    For c = 0 To view_i
                        ' The strict bound keeps the stockdate(b + 1 + c) read within iii.
                        If (b + c) < iii Then
                            p_i = x00 - (c * picture_step)
                            datebeg_x = stockdate(b + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin_i = TEMP_y - jishuxian_k * metadata_buy(n)
                            datebeg_x = stockdate(b + 1 + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin1_i = TEMP_y - jishuxian_k * metadata_buy(n)
                            If ((b + c + 1 + 10) < iii) Then
                                mi(1) = p_i
                                mi(2) = p_ymin_i
                                mi(3) = p_i - picture_step
                                mi(4) = p_ymin1_i
                                e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next c
                    ' Reference levels, measured up from view_y, as in the middle panel.
                    mi(1) = TEMP_y - jishuxian_k * 0.95
                    e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.8
                    e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.65
                    e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.6
                    e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                Else
                End If

            ' Sell-side values plotted in the bottom panel.
            Case "metadata_sale"
                If zq_开关 = "日" Then
                    ' The constant 3 selects the bottom layout here as well.
                    Select Case 3
                        Case 3
                            TEMP_y = view_y
                            jishuxian_k = view_y - line2.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                        Case 2
                            TEMP_y = line2.Top
                            jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                            datebeg_x = stockdate(find_k)
                            k = datebeg_x.ToOADate - datebeg.ToOADate
                            e.Graphics.DrawString(Format(metadata_sale(k), "###.###"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                    End Select
                    k_tu_1 = 1.0
                    k_tu_2 = 0
                    b = draw_beg
                    For c = 0 To view_i
                        If (b + c) < iii Then
                            p_i = x00 - (c * picture_step)
                            datebeg_x = stockdate(b + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin_i = TEMP_y - jishuxian_k * metadata_sale(n)
                            datebeg_x = stockdate(b + 1 + c)
                            n = datebeg_x.ToOADate - datebeg.ToOADate
                            p_ymin1_i = TEMP_y - jishuxian_k * metadata_sale(n)
                            If ((b + c + 1 + 10) < iii) Then
                                mi(1) = p_i
                                mi(2) = p_ymin_i
                                mi(3) = p_i - picture_step
                                mi(4) = p_ymin1_i
                                e.Graphics.DrawLine(Pens.LightGreen, mi(1), mi(2), mi(3), mi(4))
                            End If
                        End If
                    Next c
                    ' The red level sits at 0.9 of the height.
                    mi(1) = TEMP_y - jishuxian_k * 0.9
                    e.Graphics.DrawLine(Pens.Red, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.8
                    e.Graphics.DrawLine(Pens.Green, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.65
                    e.Graphics.DrawLine(Pens.Silver, 0, mi(1), view_x, mi(1))
                    mi(1) = TEMP_y - jishuxian_k * 0.6
                    e.Graphics.DrawLine(Pens.LightBlue, 0, mi(1), view_x, mi(1))
                Else
                End If

            ' Volume bars in the bottom panel.
            Case "成交量"
                Select Case 3
                    Case 3
                        ' With view_y 600, line2.Top 467 and display_y_k 1, the baseline is 595
                        ' and the height 111.
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        TEMP_y = line2.Top
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol2(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select
                ' The scan for the largest vol2 matches the middle-panel one.
                x = vol2(draw_beg)
                For c = draw_beg To view_i + draw_beg
                    If (c <= iii) Then
                        If (vol2(c) > x) Then
                            x = vol2(c)
                        End If
                    End If
                Next
                k_tu_1 = x
                k_tu_2 = 0

                yi = k_tu_1 - k_tu_2
                ' Bars are skipped when the visible maximum is 0.01 or less.
                If (yi > 0.01) Then
                    y11 = jishuxian_k / yi

                    b = draw_beg
                    yi_old = TEMP_y
                    For c = 0 To view_i
                        If (b + c) <= iii Then
                            p_i = x00 - (c * picture_step)
                            p_ymin_i = TEMP_y - y11 * (vol2(b + c) - k_tu_2)
                            ' A close not lower than the next index's close gives red.
                            If (price(b + c) >= price(b + c + 1)) Then
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next c
                End If
            ' vol3 bars in the bottom panel.
            Case "成交额"
                Select Case 3
                    Case 3
                        ' A 5 px bottom margin, as for volume.
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line2.Top + (2 * display_y_k))
                    Case 2
                        TEMP_y = line2.Top
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y
                        e.Graphics.DrawString(Format(vol3(find_k) / 10000, "###.##"), myfont, Brushes.Yellow, 120 + (100 * display_x_k), line1.Top + (2 * display_y_k))
                End Select
                x = vol3(draw_beg)
                For c = draw_beg To view_i + draw_beg
                    If (c <= iii) Then
                        If (vol3(c) > x) Then
                            x = vol3(c)
                        End If
                    End If
                Next
                k_tu_1 = x
                k_tu_2 = 0

                yi = k_tu_1 - k_tu_2
                ' Same guard against a zero or tiny maximum.
                If (yi > 0.01) Then
                    y11 = jishuxian_k / yi

                    b = draw_beg
                    yi_old = TEMP_y
                    For c = 0 To view_i
                        If (b + c) <= iii Then
                            p_i = x00 - (c * picture_step)
                            p_ymin_i = TEMP_y - y11 * (vol3(b + c) - k_tu_2)
                            ' Same red and lime rule.
                            If (price(b + c) >= price(b + c + 1)) Then
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(3))
                                End If
                            Else
                                If (picture_b >= 1) Then
                                    mi(1) = (p_i - picture_b)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = (2 * picture_b)
                                    mi(4) = (TEMP_y - p_ymin_i)
                                    e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                Else
                                    mi(1) = (p_i)
                                    mi(2) = (p_ymin_i)
                                    mi(3) = TEMP_y
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(3))
                                End If
                            End If
                        End If
                    Next c
                End If


            ' Candles recolored from zqh_买卖K线 in the bottom panel.
            Case "买卖K线"
                Select Case 3
                    Case 3
                        ' With view_y 600, line2.Top 467 and display_y_k 1, TEMP_y is 595. Prices
                        ' span from 595 at the minimum up to 484 at the maximum.
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = view_y - k_mod_temp
                        jishuxian_k = view_y - line2.Top - XLine.Xline11_y - k_mod_temp
                        b = draw_beg
                        For c = 0 To view_i
                            If (b + c) <= iii Then
                                p_i = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (c * picture_step)
                                ' The mapping uses line2.Top + Xline11_y as the top, so the header
                                ' row stays clear.
                                p_ymax_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_open(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymax1_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_high(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin1_i = TEMP_y - (TEMP_y - line2.Top - XLine.Xline11_y) * (price_low(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                datebeg_x = stockdate(b + c)
                                k = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(b + c + 1)
                                i = datebeg_x.ToOADate - datebeg.ToOADate
                                ' Crossings are tested first, then Line2's plain state, as in the
                                ' middle panel.
                                If (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) And _
                                     (zqh_买卖K线(i).Line2 < zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    ' Bodies appear only for steps over 2 px.
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        ' Open and close on the same pixel row give a horizontal
                                        ' tick.
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If

                                ElseIf (zqh_买卖K线(k).Line2 < zqh_买卖K线(k).Line1) And _
                                         (zqh_买卖K线(i).Line2 > zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)

                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '''''last time choince same
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))

                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If

                            End If
                        Next c
                    ' The middle-panel layout, as used by the panel 2 block.
                    Case 2
                        k_mod_temp = 5 * display_y_k
                        TEMP_y = line2.Top - k_mod_temp
                        jishuxian_k = line2.Top - line1.Top - XLine.Xline11_y - k_mod_temp
                        b = draw_beg
                        For c = 0 To view_i
                            If (b + c) <= iii Then
                                p_i = view_x - (30 * display_x_k) - (picture_beg * picture_step) - (c * picture_step)
                                p_ymax_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_open(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymax1_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_high(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                p_ymin1_i = TEMP_y - (TEMP_y - line1.Top - XLine.Xline11_y) * (price_low(b + c) - price_viewmin) / (price_viewmax - price_viewmin)
                                datebeg_x = stockdate(b + c)
                                k = datebeg_x.ToOADate - datebeg.ToOADate
                                datebeg_x = stockdate(b + c + 1)
                                i = datebeg_x.ToOADate - datebeg.ToOADate
                                ' The same four-color rule applies.
                                If (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) And _
                                     (zqh_买卖K线(i).Line2 < zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Yellow, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Yellow, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If

                                ElseIf (zqh_买卖K线(k).Line2 < zqh_买卖K线(k).Line1) And _
                                         (zqh_买卖K线(i).Line2 > zqh_买卖K线(i).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)

                                    e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.LightBlue, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.LightBlue, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                ElseIf (zqh_买卖K线(k).Line2 > zqh_买卖K线(k).Line1) Then
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(1), mi(4))
                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Red, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                Else '''''last time choince same
                                    mi(1) = (p_i) : mi(2) = (p_ymax1_i) : mi(4) = (p_ymin1_i)
                                    e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(1), mi(4))

                                    If (picture_step > 2) Then
                                        mi(1) = (p_i - picture_b) : mi(3) = (2 * picture_b)
                                        If (p_ymax_i > p_ymin_i) Then
                                            mi(2) = (p_ymin_i) : mi(4) = (p_ymax_i - p_ymin_i)
                                        Else
                                            mi(2) = (p_ymax_i) : mi(4) = (p_ymin_i - p_ymax_i)
                                        End If
                                        If (Math.Abs(p_ymax_i - p_ymin_i) < 0.2) Then
                                            mi(1) = (p_i - picture_b) : mi(3) = (p_i + picture_b) : mi(2) = (p_ymax_i)
                                            e.Graphics.DrawLine(Pens.Lime, mi(1), mi(2), mi(3), mi(2))
                                        Else
                                            e.Graphics.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                                        End If
                                    End If
                                End If

                            End If
                        Next c
                End Select

            ' 其他 plots nothing in the bottom panel.
            Case "其他"

        End Select

        ' Captions go 21 scaled pixels from the left and 3 px below each splitter. metadata_buy
        ' and metadata_sale get English captions; any other name is drawn as it stands.
        If pic2_indexname = "metadata_buy" Then
            e.Graphics.DrawString("UpTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        ElseIf pic2_indexname = "metadata_sale" Then
            e.Graphics.DrawString("DownTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        Else
            e.Graphics.DrawString(pic2_indexname, myfont, Brushes.Red, 21 * display_x_k, line1.Top + 3)
        End If
        If pic3_indexname = "metadata_buy" Then
            e.Graphics.DrawString("UpTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        ElseIf pic3_indexname = "metadata_sale" Then
            e.Graphics.DrawString("DownTrend Flow", myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        Else
            e.Graphics.DrawString(pic3_indexname, myfont, Brushes.Red, 21 * display_x_k, line2.Top + 3)
        End If
        ' The font is released after the last caption is drawn.
        myfont.Dispose()

        ' The title is rebuilt on every paint. When get_snamei_on is 0 it uses stockcode,
        ' otherwise the code of sname(snamei), together with version_number, zq_开关 and str标题.
        If get_snamei_on = 0 Then
            Me.Text = version_number & "   [" & stockcode & "  " & zq_开关 & "K线] -----(" & str标题 & ")"
        Else
            Me.Text = version_number & "   [" & sname(snamei).code & "  " & zq_开关 & "K线] -----(" & str标题 & ")"
        End If
        ' start_input is called at the end of every paint, including paints caused by layout
        ' changes.
        start_input()
    End Sub
#End Region

End Class
