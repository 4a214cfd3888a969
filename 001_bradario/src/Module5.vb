Option Strict Off
Option Explicit On
Imports System.IO
Module Module5
    ''' <summary>
    ''' Fills ema_x for bars 1 to iii with a typical price that counts the close twice against the
    ''' high and low. 计算_ema reads it, so it must run first. Example: close 10, high 12 and low 8
    ''' give (20 + 12 + 8) / 4 = 10.
    ''' </summary>
    Public Sub get_ema_x()
        Dim i As Integer
        For i = 1 To iii
            ema_x(i) = (price(i) * 2 + price_high(i) + price_low(i)) / 4
        Next i

    End Sub

    ''' <summary>
    ''' Exponential average of ema_x into the shared ema_0. Each bar gets weight 2/(n+1) and the bar
    ''' with the next higher index gets (n-1)/(n+1), so the recursion runs from iii down to 1 and
    ''' treats higher indices as earlier bars. A caller must copy ema_0 out before the next call
    ''' overwrites it.
    ''' </summary>
    Public Sub 计算_ema(ByRef n As Integer)
        Dim i As Integer
        ' The seed at iii is 0 rather than ema_x(iii), so the first values are pulled toward zero
        ' and settle only after many bars. With n = 18, ema_0(iii-1) = 2 * ema_x(iii-1) / 19.
        ema_0(iii) = 0

        For i = iii - 1 To 1 Step -1
            ema_0(i) = (2 * ema_x(i) + (n - 1) * ema_0(i + 1)) / (n + 1)
        Next i

    End Sub

    ''' <summary>
    ''' Run by forzsh_beg once the install marker exists. Fixes the datebeg and datemid anchors,
    ''' reloads the per-day buy and sale values from metadata.txt, then applies the four start
    ''' settings.
    ''' </summary>
    Public Sub get_jmpoint()
        Dim jjj(15), whichjmp(30) As Integer
        Dim i, jjj1 As Integer
        Dim str1 As String

        ' datebeg and datemid are built from digit pieces and parsed with CDate, so they follow
        ' the current culture's date parsing. install_closedata and install_basedata build the
        ' same two anchors the same way, and every day offset in these files is counted from
        ' datebeg.
        str1 = (1 & 9 & 9 & 0 & "/" & 1 & 2 & "/" & 1 & 8)
        datebeg = CDate(str1)

        str1 = (2 & 0 & 0 & 5 & "/" & 6 & "/" & 3 & 0)
        datemid = CDate(str1)
        '先算出排行榜时间内股票数据,并清零
        For i = 1 To 11580
            ' Every slot is zeroed first because metadata.txt holds only the days whose buy value
            ' was above 0.001. A day absent from the file must read as zero, not as a value left
            ' by an earlier load.
            z_quanzhong(i) = 0
            metadata_buy(i) = 0
            metadata_sale(i) = 0
        Next i

        code_iii = 0
        logout_iii = 0
        jjj1 = 0
        FileOpen(9, mypath & "\Data\new_data_free\metadata.txt", OpenMode.Input)
        Do While EOF(9) = False

            ' Each line is day, buy, sale, as install_closedata prints them. The first field is
            ' read into i and chooses the slot, so lines may be missing or in any order.
            Input(9, i)
            Input(9, metadata_buy(i))
            Input(9, metadata_sale(i))


        Loop
        FileClose(9)

        ' These settings run after the data load. 系统启动 has already applied jet_10000_beginset6, so
        ' calling it again only restores the same drawing scale.
        jet_10000_beginset6()
        jet_10000_beginset7()
        jet_10000_beginset8()
        jet_10000_beginset9()

    End Sub

    Public Sub jet_10000_beginset6()
        '作图初始设置：每根K线8个像素，1 = 设计器的布局
        picture_step = 8
        display_x_k = 1
        display_y_k = 1
    End Sub

    Public Sub jet_10000_beginset7()
        '开始时的周期、复权和标题
        zq_开关 = "日"
        fq_开关 = "复权"
        pic1_indexname = "养老金大盘分析系统日K"
        str标题 = pic1_indexname
    End Sub

    Public Sub jet_10000_beginset8()
        '二号窗、三号窗的指标，输入vol/amount时先改二号窗
        ' Not the metadata panels: they read the date of bar find_k, which a start with no bars
        ' (u_期限 = 0) does not have.
        pic2_indexname = "买卖K线"
        pic3_indexname = "成交量"
        index_区域_control = 2
    End Sub

    Public Sub jet_10000_beginset9()
        换行符 = vbCrLf
        version_number = "养老金大盘分析系统 V6.0"
    End Sub

    ''' <summary>
    ''' Datenewest_i is the day offset from datebeg of the last record with a close in
    ''' new_data_free\sh1a0001. Record k is day mid_iii + k; a short last record (24 bytes) counts.
    ''' </summary>
    Public Sub get_Datenewest_i()
        Dim k As Integer
        Dim b() As Byte = IO.File.ReadAllBytes(mypath & "\Data\new_data_free\sh1a0001")

        Datenewest_i = 0
        ' (Length + 14) \ 38 counts a trailing partial record once it has at least 24 bytes,
        ' enough to hold the close. For example, 100 bytes gives 114 \ 38 = 3 records, while 99
        ' bytes gives only 2.
        For k = 1 To (b.Length + 14) \ 38
            ' Byte 12 of a record is the close: the fourth single after open, high and low, in the
            ' order install_closedata writes them. Gaps that Seek left zero-filled fail the 0.001
            ' test.
            If BitConverter.ToSingle(b, (k - 1) * 38 + 12) > 0.001 Then
                ' There is no Exit For, so each later record with a close overwrites the result.
                ' It ends as mid_iii + k for the highest such k, and stays 0 for an empty file.
                Datenewest_i = DateDiff("d", datebeg, datemid) + k
            End If
        Next k
    End Sub

    ''' <summary>
    ''' 买卖K线: Line2 is the 18-bar and Line1 the 30-bar average of the typical price ema_x, both
    ''' stored at the bar's day offset from datebeg, the index Paint reads.
    ''' </summary>
    Public Sub get_买卖K线()
        Dim i, d As Integer

        ' ema_x is rebuilt first because 计算_ema reads it.
        get_ema_x()
        计算_ema(18)
        For i = 1 To iii
            ' The 18-bar result is copied out before 计算_ema(30) overwrites the shared ema_0.
            ema_18(i) = ema_0(i)
        Next i
        计算_ema(30)
        For i = 1 To iii
            ema_30(i) = ema_0(i)
            datebeg_x = stockdate(i)
            ' For dates at midnight the OADate difference is a whole day count, so a bar ten days
            ' after datebeg writes slot 10 of zqh_买卖K线. stockdate must not precede datebeg, or the
            ' index goes negative.
            d = datebeg_x.ToOADate - datebeg.ToOADate
            zqh_买卖K线(d).Line1 = ema_30(i)
            zqh_买卖K线(d).Line2 = ema_18(i)
        Next i
    End Sub

    ''' <summary>
    ''' Finds tcode in the code list whatever its case. sname(snamei) then holds the list's code and
    ''' name and get_snamei_on is 1; a code not in the list leaves get_snamei_on at 0.
    ''' </summary>
    Public Sub get_snamei(ByVal tcode As String)
        Dim i As Integer

        ' Reset before the search so that a miss reports 0. snamei and sname keep whatever an
        ' earlier call left in them.
        get_snamei_on = 0
        For i = 1 To codelist_iii
            ' LCase on both sides makes the match case-insensitive. The first match wins, and
            ' sname at that same index receives the list's own spelling of the code.
            If LCase(codelist(i).code) = LCase(tcode) Then
                snamei = i
                sname(snamei).code = codelist(i).code
                sname(snamei).name = codelist(i).name
                get_snamei_on = 1
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The start shared by 001's Form1 and 002's FormSerial: the code list, the start-up check
    ''' (install dialog until data is installed), then the main page.
    ''' </summary>
    Public Sub 系统启动()
        ' Mono may paint Form1 while the start-up's dialogs are open, so the drawing steps come first.
        jet_10000_beginset6()
        ' mypath must be set before get_codelist and forzsh_beg, because they build every data
        ' path from it.
        mypath = My.Application.Info.DirectoryPath
        get_codelist()
        ' forzsh_beg returns only once the install marker file exists, so the main page comes
        ' after the data is installed.
        forzsh_beg()
        返回上一主页()
    End Sub

    ''' <summary>
    ''' Splits bars 1 to iii into week groups and sets four arrays. week_position(i) = 1 marks a
    ''' group's first bar by index, day_week_i maps each bar to its group, and week_day_i maps each
    ''' group to its first bar. week_iii ends as the group count. A second pass fills the week_
    ''' arrays with each group's close, open, high, low and summed volumes.
    ''' </summary>
    Public Sub get_week_position()
        Dim mydate(10), mydate2(10) As Date
        Dim i, j, k, n As Integer
        Dim price_12, price_1, w_price_12, w2 As Double
        Dim ttt(11580) As String
        Dim format(11580) As Double

        week_iii = 1
        week_position(1) = 1
        day_week_i(1) = 1
        week_day_i(1) = 1
        ' mydate(0) holds the date of the current group's first bar, and later bars are compared
        ' against it.
        mydate(0) = stockdate(1)
        j = 0
        For i = 2 To iii
            week_position(i) = 0
            day_week_i(i) = week_iii

            mydate2(1) = stockdate(i)
            ' DatePart with the default first weekday counts Sunday as 1, so 6 is Friday and 7 is
            ' Saturday. A Friday bar always opens a new group.
            j = DatePart(DateInterval.Weekday, mydate2(1))
            If j = 6 Then
                week_iii = week_iii + 1
                mydate(0) = stockdate(i)
                week_position(i) = 1
                week_day_i(week_iii) = i
                day_week_i(i) = week_iii
            Else
                ' Otherwise the walk goes back one day at a time from mydate(0) while it is still
                ' on or after this bar's date. Meeting a Saturday, or reaching five days back,
                ' opens a new group. Example: for a group opened on a Wednesday, a bar on the
                ' Monday before passes Tuesday and Monday and stops at Sunday, so it stays in the
                ' group. A bar on the Thursday before reaches Saturday at k = 4 and opens a new
                ' group.
                For k = 1 To 6
                    mydate(k) = DateTime.FromOADate(mydate(0).ToOADate() - k)
                    If mydate(k) >= mydate2(1) Then
                        If k >= 5 Then
                            week_iii = week_iii + 1
                            mydate(0) = stockdate(i)
                            week_position(i) = 1
                            week_day_i(week_iii) = i
                            day_week_i(i) = week_iii
                            ' Setting k past 6 ends the For loop early; 1000 and 100 serve only as
                            ' exit values.
                            k = 1000
                        Else
                            j = DatePart(DateInterval.Weekday, mydate(k))
                            If j >= 7 Then
                                week_iii = week_iii + 1
                                mydate(0) = stockdate(i)
                                week_position(i) = 1
                                week_day_i(week_iii) = i
                                day_week_i(i) = week_iii
                                k = 1000
                            End If
                        End If
                    Else
                        ' Once the walk has passed the bar's date it stops here, and the bar stays
                        ' in the current group.
                        k = 100
                    End If
                Next k

            End If
        Next i

        ' Seeds the totals from bar 1. The open written here for the last group is written again
        ' after the loop.
        week_price_open(week_iii) = price_open(iii)
        week_price_open(1) = price_open(1)
        w_price_12 = vol2(1)
        w2 = vol3(1)
        price_12 = price_high(1)
        price_1 = price_low(1)
        week_date(1) = stockdate(1)
        week_price(1) = price(1)

        n = 1
        ' When bar i opens a new group, the running totals close off group n - 1. Its open comes
        ' from bar i - 1, the group's highest index, and its close is the price of its first bar.
        ' Example: if bars 1 to 3 form a group and bar 4 opens the next, group 1 gets the close of
        ' bar 1, the open of bar 3, the highest high and lowest low of bars 1 to 3, and their
        ' summed vol2 and vol3.
        For i = 2 To iii
            If week_position(i) = 1 Then
                n = n + 1
                week_date(n) = stockdate(i)
                week_price(n) = price(i)
                week_price_open(n - 1) = price_open(i - 1)

                '记录成交量,算出最高价，和最低价---------s
                week_vol2(n - 1) = w_price_12
                week_vol3(n - 1) = w2
                week_price_high(n - 1) = price_12
                week_price_low(n - 1) = price_1
                ' The new group's totals start from bar i itself rather than from zero.
                w_price_12 = vol2(i)
                w2 = vol3(i)
                price_12 = price_high(i)
                price_1 = price_low(i)
                '-----------------------------------------------e

            Else
                '算出最高价，和最低价---------s
                w_price_12 = w_price_12 + vol2(i)
                w2 = w2 + vol3(i)
                If price_12 < price_high(i) Then price_12 = price_high(i)
                If price_1 > price_low(i) Then price_1 = price_low(i)
                '-----------------------------------------------e
            End If

        Next i

        ' After the loop i is iii + 1, so the last group takes the open of bar iii and the totals
        ' still held.
        week_vol2(n) = w_price_12
        week_vol3(n) = w2
        week_price_high(n) = price_12
        week_price_low(n) = price_1
        week_price_open(n) = price_open(i - 1)

    End Sub
    ''' <summary>
    ''' Same grouping as get_week_position but by calendar month: a bar opens a group whenever its
    ''' year or month differs from the bar before it. The month_ arrays get the same close, open,
    ''' high, low and volume totals as the week_ arrays.
    ''' </summary>
    Public Sub get_month_position()
        Dim i, j As Object
        Dim p_year, p_month, k, n As Integer
        Dim p_price_12, p_price_1, p_vol2, p_vol3 As Double

        ' p_year starts at 0, so bar 1 always opens group 1 and month_iii becomes 1.
        p_year = 0
        p_month = 0
        month_iii = 0
        month_position(1) = 1
        month_day_i(1) = 1
        day_month_i(1) = 1
        For i = 1 To iii
            month_position(i) = 0
            ' Each bar first gets the current group number; a bar that opens a group then
            ' overwrites it with the new number.
            day_month_i(i) = month_iii

            k = DatePart("yyyy", stockdate(i))
            n = DatePart("m", stockdate(i))
            If k <> p_year Or n <> p_month Then
                p_year = k
                p_month = n
                month_iii = month_iii + 1
                month_position(i) = 1
                month_day_i(month_iii) = i
                day_month_i(i) = month_iii
                month_price(month_iii) = price(i)
                month_date(month_iii) = stockdate(i)
            End If
        Next i


        '----------------------------------------
        month_price_open(month_iii) = price_open(iii)
        month_price_open(1) = price_open(1)
        p_vol2 = vol2(1)
        p_vol3 = vol3(1)
        p_price_12 = price_high(1)
        p_price_1 = price_low(1)
        month_date(1) = stockdate(1)
        month_price(1) = price(1)

        n = 1
        ' j is an Object. After the loop ends it holds iii + 1, so the last group's open comes
        ' from bar iii.
        For j = 2 To iii
            If month_position(j) = 1 Then
                n = n + 1
                month_date(n) = stockdate(j)
                month_price(n) = price(j)
                month_price_open(n - 1) = price_open(j - 1)

                '记录成交量,算出最高价，和最低价---------s
                month_vol2(n - 1) = p_vol2
                month_vol3(n - 1) = p_vol3
                month_price_high(n - 1) = p_price_12
                month_price_low(n - 1) = p_price_1
                p_vol2 = vol2(j)
                p_vol3 = vol3(j)
                p_price_12 = price_high(j)
                p_price_1 = price_low(j)
                '-----------------------------------------------e

            Else
                '算出最高价，和最低价---------s
                p_vol2 = p_vol2 + vol2(j)
                p_vol3 = p_vol3 + vol3(j)
                If p_price_12 < price_high(j) Then p_price_12 = price_high(j)
                If p_price_1 > price_low(j) Then p_price_1 = price_low(j)
                '-----------------------------------------------e
            End If
        Next j
        month_vol2(n) = p_vol2
        month_vol3(n) = p_vol3
        month_price_high(n) = p_price_12
        month_price_low(n) = p_price_1
        month_price_open(n) = price_open(j - 1)

    End Sub

    ''' <summary>
    ''' Gives every bar month-to-date values, using the month_ arrays that get_month_position must
    ''' already have filled. Walking from iii down to 1, it reaches each month group at its highest
    ''' index and ends on its flagged first bar, keeping a running high, low and vol2 and vol3 sums
    ''' on the way. The flagged bar takes the whole group's values and then resets the totals for
    ''' the next group.
    ''' </summary>
    Public Sub get_month_i_data()
        Dim i, k As Integer
        Dim maxprice, minprice, month_vol_all, month_vol3_all As Double

        k = 0
        month_vol_all = 0
        month_vol3_all = 0
        maxprice = 0
        minprice = 9999
        ' Example: in a group of bars 3, 4 and 5 with bar 3 flagged, bar 5 gets its own high, low
        ' and volumes, bar 4 gets the totals over bars 4 and 5, and bar 3 gets the full month.
        For i = iii To 1 Step -1
            month_i_date(i) = stockdate(i)
            month_i_price(i) = price(i)
            If month_position(i) = 1 Then
                month_i_price_open(i) = month_price_open(day_month_i(i))
                month_i_price_high(i) = month_price_high(day_month_i(i))
                month_i_price_low(i) = month_price_low(day_month_i(i))

                month_i_vol2(i) = month_vol2(day_month_i(i))
                month_i_vol3(i) = month_vol3(day_month_i(i))
                maxprice = 0        '遇到新的一个，最高价从0开始计起,最低价从9999开始
                minprice = 9999
                month_vol_all = 0
                month_vol3_all = 0
                k = 0    '打开最初价格开关
            Else
                ' k acts as a switch, so the month open is copied once per group, at the first
                ' unflagged bar the walk reaches.
                If k = 0 Then
                    month_i_price_open(i) = month_price_open(day_month_i(i))
                    k = k + 1
                End If

                month_vol_all = month_vol_all + vol2(i)
                month_i_vol2(i) = month_vol_all
                month_vol3_all = month_vol3_all + vol3(i)
                month_i_vol3(i) = month_vol3_all

                If maxprice < price_high(i) Then maxprice = price_high(i)
                If minprice > price_low(i) Then minprice = price_low(i)

                month_i_price_high(i) = maxprice
                month_i_price_low(i) = minprice

            End If

        Next i


    End Sub

    ''' <summary>
    ''' Reads codelist.clt with Input in three phases. First, code and name pairs go into codelist
    ''' until a code field of exactly 32 characters. Next, fields are skipped until one equals
    ''' 缺省数据记录用户对应标识. Finally, integers go into quesheng_byte until the next 32-character field or
    ''' the end of the file.
    ''' </summary>
    Public Sub get_codelist()
        Dim i, j, m As Integer
        Dim yes100, keyuan As Boolean
        Dim ttt(1000) As Integer
        Dim temp_t1 As String
        ' The error and period flags and the quesheng_byte count are cleared on every call.
        quesheng_byte_iii = 0
        数安5出错 = False
        user_期限内 = False
        i = 0
        j = -1
        keyuan = False
        yes100 = False
        temp_t1 = ""

        FileOpen(1, mypath & "\Data\MetaData\codelist.clt", OpenMode.Input)
        Do While EOF(1) = False

            If keyuan = False Then

                i = i + 1
                Input(1, codelist(i).Code)

                temp_t1 = codelist(i).Code
                m = Len(temp_t1)

                ' A 32-character code has no name after it and switches the reader from the list
                ' to the tail of the file.
                If m = 32 Then
                    keyuan = True
                Else
                    Input(1, codelist(i).Name)
                End If
            End If

            If keyuan = True And yes100 = False Then
                ' temp_t1 first holds the 32-character field itself, so that field can already be
                ' the identifier. Otherwise one more field is read and compared on the next pass
                ' of the loop.
                If temp_t1 = 缺省数据记录用户对应标识 Then
                    yes100 = True
                Else
                    Input(1, temp_t1)
                End If

            End If

            If yes100 = True Then
                ' j starts at -1 and is raised before each read, so the numbers land at ttt(0)
                ' onward. j ends one past the last number when the closing field is met.
                j = j + 1
                Input(1, temp_t1)
                If Len(temp_t1) = 32 Then     '如果到了末尾用回车切开
                    Exit Do
                Else
                    ttt(j) = CInt(temp_t1)

                End If
            End If

        Loop

        FileClose(1)

        codelist_iii = i

        ' Example: numbers 5, 6 and 7 followed by a 32-character field leave j = 3. quesheng_byte
        ' then gets 5, 6 and 7 at indices 0 to 2, and quesheng_byte_iii = 2, which is the upper
        ' bound rather than the count.
        If yes100 = True Then
            ReDim quesheng_byte(j - 1)
            quesheng_byte_iii = j - 1

            For i = 0 To j - 1

                quesheng_byte(i) = ttt(i)
            Next
        Else
            ' Without the identifier nothing is loaded. Outside the free build, a pending
            ' first-install request becomes a request to quit.
            If free_porgram = True Then
                '    对于免费版,出错不用提示
            Else
                If 想初始安装5天数据 = True Then
                    退出整个程序 = True
                    想初始安装5天数据 = False
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Loads one code's daily bars into stock(), indexed by day offset from datebeg. The old_data
    ''' file holds the days up to datemid, stored backward from it. The new_data_free file holds the
    ''' days after it, stored forward. Both use 38-byte records.
    ''' </summary>
    Public Sub read_stock_closedata(ByRef tstockcode As String)
        Dim i, n As Integer


        '算出要查询的时间
        mid_iii = DateDiff("d", datebeg, datemid)

        '每次读取时数据先清0,不然2种数据可能会缺一段,不是0,这样就不对了
        For i = 1 To 11580
            ' Only close is reset. A day with no record keeps its other fields from the previous
            ' load, and its close of -999 is what marks it.
            stock(i).close = -999
        Next

        FileOpen(51, mypath & "\Data\old_data\" & tstockcode, OpenMode.Random, , , 38)

        n = 0

        '旧数据是2005-6-30-----以前的所有的数据.
        Do While (EOF(51) = False)
            n = n + 1

            ' FileGet fills use_stock0 from the next record, using the 38-byte width given to
            ' FileOpen.
            FileGet(51, use_stock0)

            ' Records without a close, including zero-filled gaps, are skipped and leave the day
            ' at -999.
            If use_stock0.close > 0.001 Then

                ' Record n of the old file is day mid_iii - n + 1, the mirror of the seek in
                ' install_closedata. Record 1 is datemid itself, and record 3 is two days before
                ' it.
                i = mid_iii - n + 1


                ' Days past u_期限 are not stored and keep the -999 close.
                If u_期限 >= i Then
                    stock(i).open = use_stock0.open
                    stock(i).high = use_stock0.high
                    stock(i).low = use_stock0.low
                    stock(i).close = use_stock0.close
                    stock(i).VOL = use_stock0.VOL
                    stock(i).AMOUNT = use_stock0.AMOUNT
                End If

            End If

        Loop

        FileClose(51)

        FileOpen(51, mypath & "\Data\new_data_free\" & tstockcode, OpenMode.Random, , , 38)

        n = 0

        '新数据是2005-6-30---------最新的所有的数据.
        Do While (EOF(51) = False)
            n = n + 1

            FileGet(51, use_stock0)

            If use_stock0.close > 0.001 Then

                ' Record n of the new file is day mid_iii + n, so record 1 is the day after
                ' datemid.
                i = mid_iii + n

                If u_期限 >= i Then
                    stock(i).open = use_stock0.open
                    stock(i).high = use_stock0.high
                    stock(i).low = use_stock0.low
                    stock(i).close = use_stock0.close
                    stock(i).VOL = use_stock0.VOL
                    stock(i).AMOUNT = use_stock0.AMOUNT
                End If
            End If
        Loop

        FileClose(51)

    End Sub

    ''' <summary>
    ''' Imports an install file of 38-byte records. Each record's name tail gives that day's buy and
    ''' sale values, and its prices go into the fixed-position sh1a0001 files under new_data_free
    ''' and old_data. read_stock_closedata and get_Datenewest_i read those files later. Finally, the
    ''' buy and sale values are written to metadata.txt for get_jmpoint.
    ''' </summary>
    Public Sub install_closedata(ByRef tinstall_filename As String)

        Dim tlastdate As Integer
        Dim tsysdate0 As String
        Dim tsysdate_int As Long
        Dim i As Integer
        Dim TestStream_newdata As System.IO.FileStream = Nothing
        Dim TestStream_olddata As System.IO.FileStream = Nothing
        Dim TestWriter_new As System.IO.BinaryWriter = Nothing
        Dim TestWriter_old As System.IO.BinaryWriter = Nothing

        Dim TestReader_install As System.IO.BinaryReader
        Dim Fs_install As System.IO.FileStream
        Dim spent, all_spent, percent As Integer
        Dim temp_str1 As String

        ' The per-day tables are cleared so that metadata.txt gets only values from this install
        ' file.
        For i = 1 To 11580
            install_metadata_buy(i) = 0
            install_metadata_sale(i) = 0
        Next i

        all_spent = 20000
        spent = 0

        Dim str1 As String

        str1 = (1 & 9 & 9 & 0 & "/" & 1 & 2 & "/" & 1 & 8)
        datebeg = CDate(str1)

        str1 = (2 & 0 & 0 & 5 & "/" & 6 & "/" & 3 & 0)
        datemid = CDate(str1)

        '计算前面一个点的具体信息
        mid_iii = DateDiff("d", datebeg, datemid)

        Dim filenum, n_max As Long
        Fs_install = New System.IO.FileStream(tinstall_filename, FileMode.Open, FileAccess.Read)
        TestReader_install = New System.IO.BinaryReader(Fs_install)
        filenum = Fs_install.Length
        ' The division yields a Double, and adding 0.49999 before storing it in a Long rounds any
        ' partial record up. For example, 380 bytes gives 10 records and 390 bytes gives 11.
        n_max = filenum / 38 + 0.49999
        ' The extra 10 keeps the bar below 100 during the loop. With 90 records, all_spent is 100
        ' and the last record shows 90 percent.
        all_spent = n_max + 10
        tsysdate0 = ""
        tsysdate_int = 0
        For i = 1 To n_max
            With TestReader_install

                ' Record layout, 38 bytes in all: 8 characters of name, an Int16 day offset from
                ' datebeg, open, high, low and close as singles, then VOL and AMOUNT as singles
                ' and an Int32.
                install_data.name = New String(.ReadChars(8))
                install_data.intdate = .ReadInt16
                install_data.open = .ReadSingle
                install_data.high = .ReadSingle
                install_data.low = .ReadSingle
                install_data.close = .ReadSingle


                ' A close below -1 ends the import before the rest of the record is read.
                If install_data.close < -1 Then
                    Exit For   'HP320OUT.wps      这个软件里面有个00002文件全是0
                Else

                    install_data.VOL = .ReadSingle
                    install_data.AMOUNT = .ReadSingle
                    install_data.reserve1 = .ReadInt32

                    '12345678|9012345
                    'TRC (8 字节):    D(6字节（年（4字节，两字节代表一个数）（年份*100+月份）（例如：198801，200808，200902）），F(前3个字节代表多头：后3个字节代表空头:))
                    temp_str1 = install_data.name.Substring(install_data.name.Length - 6)
                    ' Every record is renamed here, so the file switch below happens only once, on
                    ' the first record.
                    install_data.name = "sh1a0001"
                    ' The name's last six characters split into three for buy and three for sale.
                    ' Each is converted under Option Strict Off and divided by 1000, so a tail of
                    ' 123456 gives buy 0.123 and sale 0.456. Both are stored at the record's day
                    ' offset.
                    install_metadata_buy(install_data.intdate) = Left(temp_str1, 3)
                    install_metadata_sale(install_data.intdate) = Right(temp_str1, 3)

                    install_metadata_buy(install_data.intdate) = install_metadata_buy(install_data.intdate) / 1000
                    install_metadata_sale(install_data.intdate) = install_metadata_sale(install_data.intdate) / 1000
                End If
            End With

            If i = 1 Then tlastdate = install_data.intdate
            If Math.Abs(-1000 - install_data.close) < 0.01 Then
                tsysdate_int = Fs_install.Position
                Exit For
            End If
            ' On a name change the previous writers are closed and both files are opened with
            ' OpenOrCreate, which keeps existing bytes. Only the records seeked to are
            ' overwritten, and other days keep what an earlier install left.
            If install_data.name <> tsysdate0 Then
                tsysdate0 = install_data.name
                If Not TestWriter_new Is Nothing Then              ' close and open the new file
                    TestWriter_new.Close()
                End If
                If Not TestStream_newdata Is Nothing Then
                    TestStream_newdata.Close()
                End If
                If tsysdate0.ToLower() = "sh1a0001" Then


                    TestStream_newdata = New System.IO.FileStream(mypath & "\Data\new_data_free\" & _
                       tsysdate0, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
                    TestWriter_new = New System.IO.BinaryWriter(TestStream_newdata)

                    '老数据 - - - - - - - - - - - - - - - - - - - - - - - - - -

                    If Not TestWriter_old Is Nothing Then              ' close and open the new file
                        TestWriter_old.Close()
                    End If
                    If Not TestStream_olddata Is Nothing Then
                        TestStream_olddata.Close()
                    End If


                    TestStream_olddata = New System.IO.FileStream(mypath & "\Data\old_data\" & _
                       tsysdate0, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)

                    TestWriter_old = New System.IO.BinaryWriter(TestStream_olddata)
                    '-------------------------------------------------------------------------------
                End If

            End If


            If tsysdate0.ToLower() = "sh1a0001" Then

                use_stock0.AMOUNT = install_data.AMOUNT
                use_stock0.close = install_data.close
                use_stock0.high = install_data.high
                use_stock0.low = install_data.low
                use_stock0.open = install_data.open
                use_stock0.VOL = install_data.VOL

                ' Days after datemid go to the new file at record intdate - mid_iii; days up to
                ' datemid go to the old file at record mid_iii - intdate + 1. Example: mid_iii + 1
                ' writes at byte 0 of the new file, mid_iii at byte 0 of the old file, and mid_iii
                ' - 2 at byte 76. Seeking past the end leaves zero-filled gaps.
                If install_data.intdate > mid_iii Then
                    '设置写入器所在的位置（写入器的当前位置）
                    TestStream_newdata.Seek((install_data.intdate - mid_iii - 1) * 38, IO.SeekOrigin.Begin)

                    ' The field order must match the 38-byte record that FileGet reads and the
                    ' close offset of 12 that get_Datenewest_i uses.
                    With TestWriter_new
                        .Write(use_stock0.open)
                        .Write(use_stock0.high)
                        .Write(use_stock0.low)
                        .Write(use_stock0.close)
                        .Write(use_stock0.VOL)
                        .Write(use_stock0.AMOUNT)
                        .Write(use_stock0.reserve1)
                        .Write(use_stock0.reserve2)
                        .Write(use_stock0.reserve3)
                    End With
                Else


                    TestStream_olddata.Seek(((mid_iii + 1) - install_data.intdate - 1) * 38, IO.SeekOrigin.Begin)
                    With TestWriter_old
                        .Write(use_stock0.open)
                        .Write(use_stock0.high)
                        .Write(use_stock0.low)
                        .Write(use_stock0.close)
                        .Write(use_stock0.VOL)
                        .Write(use_stock0.AMOUNT)
                        .Write(use_stock0.reserve1)
                        .Write(use_stock0.reserve2)
                        .Write(use_stock0.reserve3)
                    End With


                End If
            End If

            spent = spent + 1
            percent = spent / all_spent * 100
            Form数据安装.ProgressBar1.Value = percent
        Next i

        ' A file that ends at its first record opens no writer.
        If Not TestWriter_new Is Nothing Then
            TestWriter_new.Close()
            TestStream_newdata.Close()
            TestWriter_old.Close()
            TestStream_olddata.Close()

            TestWriter_new.Close()
        End If
        Fs_install.Close()
        TestReader_install.Close()


        ' metadata.txt is rewritten in full as lines of day, buy, sale. A day whose buy is 0.001
        ' or less is left out, so get_jmpoint reads both its values back as zero.
        FileOpen(9, mypath & "\Data\new_data_free\metadata.txt", OpenMode.Output)
        For i = 1 To 11579
            If install_metadata_buy(i) > 0.001 Then
                '测试一下用数字,会不会慢
                PrintLine(9, i & "," & install_metadata_buy(i) & "," & install_metadata_sale(i))
            End If
        Next i
        FileClose(9)

        是否安装过新数据 = True

    End Sub

    ''' <summary>
    ''' Looks at up to days bars after i and returns the offset j of the lowest close strictly below
    ''' price(i), or 0 when none is lower. days is cut to iii - i, and an i outside 0 to iii returns
    ''' -11580. The strict comparison keeps the nearest of equal lows: closes 10, 9, 8, 8 from i
    ''' with days 3 give 2.
    ''' </summary>
    Function min_i(ByVal days, ByVal i) As Object
        Dim j As Long
        Dim minvalue As Long
        minvalue = 0
        If i > iii Or i <= -1 Then
            min_i = -11580
        Else

            Dim min1 As Double
            min1 = price(i)
            If days > iii - i Then days = iii - i
            For j = 1 To days
                If price(j + i) < min1 Then
                    minvalue = j
                    min1 = price(j + i)
                End If
            Next j
            min_i = minvalue
        End If

    End Function

    ''' <summary>
    ''' Same search as min_i, over price_low.
    ''' </summary>
    Function low_min_i(ByVal days, ByVal i) As Object
        Dim j As Long
        Dim minvalue As Long
        minvalue = 0
        If i > iii Or i <= -1 Then
            low_min_i = -11580
        Else
            Dim min1 As Double
            min1 = price_low(i)
            If days > iii - i Then days = iii - i
            For j = 1 To days
                If price_low(j + i) < min1 Then
                    minvalue = j
                    min1 = price_low(j + i)
                End If
            Next j
            low_min_i = minvalue
        End If

    End Function
    ''' <summary>
    ''' Mirror of min_i: returns the offset of the highest close strictly above price(i). Only an i
    ''' above iii returns -11580.
    ''' </summary>
    Function max_i(ByVal days, ByVal i) As Object
        Dim j As Long
        Dim maxvalue As Long
        maxvalue = 0
        If i > iii Then
            max_i = -11580
        Else

            Dim max1 As Double
            max1 = price(i)

            If days > iii - i Then days = iii - i
            For j = 1 To days

                If price(j + i) > max1 Then
                    maxvalue = j
                    max1 = price(i + j)
                End If
            Next j
            max_i = maxvalue
        End If
    End Function

    ''' <summary>
    ''' Same search as max_i, over price_high.
    ''' </summary>
    Function high_max_i(ByVal days, ByVal i) As Object
        Dim j As Long
        Dim maxvalue As Long
        maxvalue = 0
        If i > iii Then
            high_max_i = -11580
        Else
            Dim max1 As Double
            max1 = price_high(i)

            If days > iii - i Then days = iii - i
            For j = 1 To days

                If price_high(j + i) > max1 Then
                    maxvalue = j
                    max1 = price_high(i + j)
                End If
            Next j
            high_max_i = maxvalue
        End If
    End Function

    ''' <summary>
    ''' Fills List4 with the 排序前_str lines and copies them back into 排序后_str in List4's item order.
    ''' For any type other than s, each line first gets leading zeros so that the integer part of
    ''' its leading number, up to the first comma or space, is n characters wide. This makes numbers
    ''' of different lengths line up when compared as text.
    ''' </summary>
    Sub 排序模板(ByRef n As Integer, ByRef ztype As String)
        Dim i, j, k, n1, n3 As Long
        Dim temp_double As Double
        Dim temp1_str1 As String
        ' Items are removed from the end so that the remaining indices stay valid.
        For i = Form1.List4.Items.Count - 1 To 0 Step -1
            If Form1.List4.Items.Count > 0 Then Form1.List4.Items.RemoveAt(i)   '表示先清空原来数据
        Next i
        If ztype.ToLower = "s" Then
            For i = 1 To 排序_iii
                Form1.List4.Items.Add(排序前_str(i))
            Next i
        Else
            For i = 1 To 排序_iii
                ' A line that starts with a comma has no number. It gets .0 in front and then
                ' receives the full n zeros.
                If 排序前_str(i).Substring(0, 1) = "," Then
                    temp1_str1 = 排序前_str(i)
                    排序前_str(i) = ".0" & temp1_str1
                End If
                If 排序前_str(i).Substring(0, 1) = "." Then
                    k = n
                Else
                    temp1_str1 = ""
                    For n1 = 1 To 200
                        If Not (排序前_str(i).Substring(n1 - 1, 1) = "," Or 排序前_str(i).Substring(n1 - 1, 1) = " ") Then
                            temp1_str1 = temp1_str1 & 排序前_str(i).Substring(n1 - 1, 1)
                        Else
                            n1 = 300
                        End If
                    Next
                    temp_double = CDbl(temp1_str1)
                    n3 = Fix(temp_double)
                    temp1_str1 = n3
                    j = Len(temp1_str1)
                    k = n - j
                End If
                ' For a negative line the prefix is a minus sign followed by k - 1 zeros, which is
                ' still k characters before the line's own text.
                If 排序前_str(i).Substring(0, 1) = "-" Then
                    temp1_str1 = "-"
                    For j = 2 To k
                        temp1_str1 = temp1_str1 & "0"
                    Next
                Else
                    temp1_str1 = ""
                    For j = 1 To k
                        temp1_str1 = temp1_str1 & "0"
                    Next
                End If

                Form1.List4.Items.Add(temp1_str1 & 排序前_str(i))
            Next i
        End If
        ' Selecting each index and reading Text copies List4's order back, so 排序后_str receives
        ' whatever order List4 holds its items in.
        For i = 1 To 排序_iii
            Form1.List4.SelectedIndex = i - 1
            排序后_str(i) = Form1.List4.Text
        Next i

    End Sub
    ''' <summary>
    ''' Pads the lines as 排序模板 does, but also treats a leading space like a leading dot. It then
    ''' rebuilds each output line from three parts: the leading token of the List4 item with its
    ''' padding zeros stripped, a comma, and the item's last 8 characters.
    ''' </summary>
    Sub 排行榜专用排序模板(ByRef n As Integer, ByRef ztype As String)
        Dim i, j, k, n1, n3 As Long
        Dim temp_double As Double
        Dim temp1_str1, temp1_str0 As String
        Dim temp_num As Long
        For i = Form1.List4.Items.Count - 1 To 0 Step -1
            If Form1.List4.Items.Count > 0 Then Form1.List4.Items.RemoveAt(i)   '表示先清空原来数据
        Next i
        If ztype.ToLower = "s" Then
            For i = 1 To 排序_iii
                Form1.List4.Items.Add(排序前_str(i))
            Next i
        Else
            For i = 1 To 排序_iii
                If 排序前_str(i).Substring(0, 1) = "," Then
                    temp1_str1 = 排序前_str(i)
                    排序前_str(i) = ".0" & temp1_str1
                End If
                If 排序前_str(i).Substring(0, 1) = "." Or 排序前_str(i).Substring(0, 1) = " " Then
                    k = n
                Else
                    temp1_str1 = ""
                    For n1 = 1 To 200
                        If Not (排序前_str(i).Substring(n1 - 1, 1) = "," Or 排序前_str(i).Substring(n1 - 1, 1) = " ") Then
                            temp1_str1 = temp1_str1 & 排序前_str(i).Substring(n1 - 1, 1)
                        Else
                            n1 = 300
                        End If
                    Next
                    temp_double = CDbl(temp1_str1)
                    n3 = Fix(temp_double)
                    temp1_str1 = n3
                    j = Len(temp1_str1)
                    k = n - j
                End If
                If 排序前_str(i).Substring(0, 1) = "-" Then
                    temp1_str1 = "-"
                    For j = 2 To k
                        temp1_str1 = temp1_str1 & "0"
                    Next
                Else
                    temp1_str1 = ""
                    For j = 1 To k
                        temp1_str1 = temp1_str1 & "0"
                    Next
                End If

                Form1.List4.Items.Add(temp1_str1 & 排序前_str(i))
            Next i
        End If
        For i = 1 To 排序_iii
            Form1.List4.SelectedIndex = i - 1
            temp1_str1 = ""
            temp_num = 0

            ' Zeros are dropped until a character other than 0 and minus appears, and the minus
            ' itself is kept. For example, 000012.5,x,abcdefgh gives 12.5,abcdefgh, and an item
            ' starting 00000.5 gives .5.
            For j = 1 To 200
                temp1_str0 = Form1.List4.Text.Substring(j - 1, 1)
                If Not (temp1_str0 = "," Or temp1_str0 = " ") Then
                    If temp1_str0 = "0" And temp_num = 0 Then
                        temp1_str1 = temp1_str1
                    Else
                        temp1_str1 = temp1_str1 & temp1_str0
                        If Not temp1_str0 = "0" And Not temp1_str0 = "-" Then
                            temp_num = 1
                        End If
                    End If
                Else
                    ' Setting j to 300 ends the scan at the first comma or space.
                    j = 300
                End If
            Next
            排序后_str(i) = temp1_str1 & "," & Form1.List4.Text.Substring(Form1.List4.Text.Length - 8)
        Next i

    End Sub
    ''' <summary>
    ''' Computes KDJ twice. For week groups, it uses their own high-low range. For daily bars, the
    ''' range mixes the rest of the bar's week with the following week groups, and daily K and D are
    ''' smoothed against the weekly K and D. It reads the week_ arrays and day_week_i, so
    ''' get_week_position must run first.
    ''' </summary>
    Public Sub new_kdj_all()
        Dim i, j, k, n As Integer
        Dim tmin, tmax As Double
        Dim tkdjmin(11580) As Double
        Dim w_tkdjmax(11580), w_tkdjmin(11580) As Double

        '---------------------------------------------------
        '开始计算周日k线kdj
        '首先计算出最高点和最低点
        For i = 1 To week_iii
            ' Each week's range is its own high and low plus the next 8 groups, nine groups in
            ' all. The raw value is where the close sits in that range, in percent. A flat range
            ' divides a Double by zero, which yields NaN or infinity rather than an error.
            tmin = 20000
            tmax = 0

            tmin = week_price_low(i)
            tmax = week_price_high(i)
            For j = 1 To 8
                If week_price_low(i + j) < tmin Then tmin = week_price_low(i + j)
                If week_price_high(i + j) > tmax Then tmax = week_price_high(i + j)
            Next j

            tkdjmin(i) = (week_price(i) - tmin) / (tmax - tmin) * 100

        Next i
        n = 1
        k = 3
        ' K and D are seeded at week_iii - 9 with 0 and 50 and run toward index 1. Each step
        ' weighs the new value 1 and the previous value 2, out of 3. Example: a raw 60 with the
        ' earlier K at 30 gives K = (60 + 60) / 3 = 40. With the earlier D at 50, D = (40 + 100) /
        ' 3 = 46.67, and J = 3 * 40 - 2 * 46.67 = 26.67.
        week_kdj_k(week_iii - 9) = 0     'indicator2
        For i = week_iii - 10 To 1 Step -1
            week_kdj_k(i) = (tkdjmin(i) * n + week_kdj_k(i + 1) * (k - n)) / k      'D2 = (D1 * n + D * (k - n)) / k 其中：D =D2   Kd=week_kdj_k(i)
        Next i
        n = 1
        k = 3
        week_kdj_d(week_iii - 9) = 50     'indicator2
        For i = week_iii - 10 To 1 Step -1
            week_kdj_d(i) = (week_kdj_k(i) * n + week_kdj_d(i + 1) * (k - n)) / k      'D2 = (D1 * n + D * (k - n)) / k 其中：D =D2   Kd=week_kdj_k(i)
        Next i

        '------------------------------------------------------------------------
        '计算j
        For i = 1 To week_iii - 10
            week_kdj_j(i) = 3 * week_kdj_k(i) - 2 * week_kdj_d(i)
        Next i

        '------------------------------------------------------------------------
        '开始计算非周k线的kdj
        '------------------------------------------------------------------------
        For i = 1 To iii - 10


            ' The first part of the daily range is bar i plus up to four following bars, counting
            ' only those in the same week group. w_tkdjmin and w_tkdjmax hold the result once j
            ' reaches 4.
            tmin = price_low(i)
            tmax = price_high(i)
            n = day_week_i(i)
            For j = 1 To 4
                If day_week_i(i + j) = n Then

                    If price_low(i + j) < tmin Then tmin = price_low(i + j)
                    If price_high(i + j) > tmax Then tmax = price_high(i + j)

                End If
                w_tkdjmin(i) = tmin
                w_tkdjmax(i) = tmax

            Next j

        Next i

        '------------------------------------周k线----
        For i = 1 To iii - 10

            tmin = 20000
            tmax = 0

            tmin = w_tkdjmin(i)
            tmax = w_tkdjmax(i)
            ' In the second part, the lows and highs of the 8 week groups after the bar's own
            ' group widen the range.
            For j = 1 To 8
                '第1个是本日在周k线的位置+1---------------------2周后的，本周的最高和最低
                '当有顺序是错的时，如，现在计算7日，其中要用到9月9日和8日的数据
                '当用8日数据时，要+到9日的，9日数据时要+到8月9日的数据，这样就只用到最高和最低。
                If week_price_low(day_week_i(i) + j) < tmin Then tmin = week_price_low(day_week_i(i) + j)
                If week_price_high(day_week_i(i) + j) > tmax Then tmax = week_price_high(day_week_i(i) + j)

            Next j

            tkdjmin(i) = (price(i) - tmin) / (tmax - tmin) * 100
        Next i

        n = 1 '当n=2时，k=(2*k+k)/2  n=1时，k=(k+k)/2=k
        k = 3 '3日平均，N=9 是当全是下跌或上涨时是（1，9）时是-75或-25， N=3 （1，9）时是-50或-0.

        For i = iii - 10 To 1 Step -1
            ' Daily K uses the weekly K of the next group, not the previous day's K, as its
            ' smoothed term. Daily D does the same with the weekly D.
            kdj_k(i) = (tkdjmin(i) * n + week_kdj_k(day_week_i(i) + 1) * (k - n)) / k   ' day_week_i(i)几周第几日
        Next
        '=--------------------end of k

        n = 1 '当n=2时，k=(2*k+k)/2  n=1时，k=(k+k)/2=k
        k = 3 '日平均，（1，9）比（1，3）(指标下第n个数据到第i个数据的数据）大 '3日是，3到8是-100大于 5到8是-100，3到6是-22。9日是-80.8大于-71.5

        For i = iii - 10 To 1 Step -1
            kdj_d(i) = (kdj_k(i) * n + week_kdj_d(day_week_i(i) + 1) * (k - n)) / k   ' day_week_i(i)几周第几日
        Next
        '------------------------------------------------------------------------
        '计算KDJ
        For i = 1 To iii - 10
            kdj_j(i) = 3 * kdj_k(i) - 2 * kdj_d(i)
        Next i

    End Sub

    ''' <summary>
    ''' Moving averages of price over 5, 10, 30, 60, 120 and 250 bars, where the window of bar i is
    ''' bars i to i + N - 1. The window at bar 1 is summed directly, each longer sum building on the
    ''' shorter one, and later bars slide the window by one bar.
    ''' </summary>
    Sub zavenge_all()
        Dim i, j As Integer
        Dim sum_5, sum_10, sum_30, sum_60, sum_120, sum_250 As Double
        sum_5 = 0
        sum_10 = 0
        sum_30 = 0
        sum_60 = 0
        sum_120 = 0
        sum_250 = 0


        i = 1
        ' An average is computed only while more than N bars follow i. Otherwise the first value
        ' is 0 / N = 0, and later bars keep whatever the array already held.
        If iii - i > 5 Then
            For j = 0 To 4
                sum_5 = sum_5 + price(i + j)
            Next j
        End If
        If iii - i > 10 Then
            For j = 5 To 9
                sum_10 = sum_10 + price(i + j)
            Next j
            ' sum_10 adds bars 6 to 10 to the 5-bar sum, and each longer window reuses the one
            ' before it. The guards nest, since more than 10 remaining bars implies more than 5.
            sum_10 = sum_5 + sum_10
        End If
        If iii - i > 30 Then
            For j = 10 To 29
                sum_30 = sum_30 + price(i + j)
            Next j
            sum_30 = sum_10 + sum_30
        End If
        If iii - i > 60 Then
            For j = 30 To 59
                sum_60 = sum_60 + price(i + j)
            Next j
            sum_60 = sum_30 + sum_60
        End If
        If iii - i > 120 Then
            For j = 60 To 119
                sum_120 = sum_120 + price(i + j)
            Next j
            sum_120 = sum_60 + sum_120
        End If
        If iii - i > 250 Then
            For j = 120 To 249
                sum_250 = sum_250 + price(i + j)
            Next j
            sum_250 = sum_120 + sum_250
        End If

        price_5days(i) = sum_5 / 5
        price_10days(i) = sum_10 / 10
        price_30days(i) = sum_30 / 30
        price_60days(i) = sum_60 / 60
        price_120days(i) = sum_120 / 120
        price_250days(i) = sum_250 / 250


        For i = 2 To iii
            'write avenge price line
            If iii - i > 5 Then
                ' Each sliding step adds the bar entering at i + N - 1 and drops bar i - 1.
                ' Example: closes 10, 11, 12, 13, 14, 15 give a 5-bar average of 12 at bar 1 and
                ' 12 + (15 - 10) / 5 = 13 at bar 2.
                price_5days(i) = (price(i + 4) - price(i - 1)) / 5 + price_5days(i - 1)
            End If
            If iii - i > 10 Then
                price_10days(i) = (price(i + 9) - price(i - 1)) / 10 + price_10days(i - 1)
            End If
            If iii - i > 30 Then
                price_30days(i) = (price(i + 29) - price(i - 1)) / 30 + price_30days(i - 1)
            End If
            If iii - i > 60 Then
                price_60days(i) = (price(i + 59) - price(i - 1)) / 60 + price_60days(i - 1)
            End If
            If iii - i > 120 Then
                price_120days(i) = (price(i + 119) - price(i - 1)) / 120 + price_120days(i - 1)
            End If
            If iii - i > 250 Then
                price_250days(i) = (price(i + 249) - price(i - 1)) / 250 + price_250days(i - 1)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The same sliding averages for vol2 over 5, 10 and 30 bars. Here each first window is summed
    ''' on its own instead of reusing the shorter sum.
    ''' </summary>
    Sub vol_avenge_all()
        Dim i, j As Integer
        Dim sum_5, sum_10, sum_30 As Double
        sum_5 = 0
        sum_10 = 0
        sum_30 = 0

        i = 1
        If iii - i > 5 Then
            For j = 0 To 4
                sum_5 = sum_5 + vol2(i + j)
            Next j
        End If
        If iii - i > 10 Then
            For j = 0 To 9
                sum_10 = sum_10 + vol2(i + j)
            Next j
        End If
        If iii - i > 30 Then
            For j = 0 To 29
                sum_30 = sum_30 + vol2(i + j)
            Next j
        End If

        vol_5days(i) = sum_5 / 5
        vol_10days(i) = sum_10 / 10
        vol_30days(i) = sum_30 / 30


        For i = 2 To iii
            'write avenge price line
            If iii - i > 5 Then
                vol_5days(i) = (vol2(i + 4) - vol2(i - 1)) / 5 + vol_5days(i - 1)
            End If
            If iii - i > 10 Then
                vol_10days(i) = (vol2(i + 9) - vol2(i - 1)) / 10 + vol_10days(i - 1)
            End If
            If iii - i > 30 Then
                vol_30days(i) = (vol2(i + 29) - vol2(i - 1)) / 30 + vol_30days(i - 1)
            End If

        Next i

    End Sub

    ''' <summary>
    ''' While the jet.ralnelin marker under MetaData is missing or short, shows a message asking for
    ''' the first install, opens Form数据安装 modally, and checks again. Once the marker is present, it
    ''' loads metadata with get_jmpoint and the newest day with get_Datenewest_i.
    ''' </summary>
    Sub forzsh_beg()

        Do

            If (IO.File.Exists(mypath & "\data\MetaData\jet.ralnelin") = True) Then

                If FileLen(mypath & "\data\MetaData\jet.ralnelin") > 10 Then

                    get_jmpoint()
                    get_Datenewest_i()

                Else
                    ' The install dialog is modal, so the check repeats only after it closes.
                    ' Closing it without installing brings the message back.
                    MsgBox("为防止非正式用户反编译本软件，初始数据没有放在软件里，正式用户首次运行需要先安装一下（最新5天数据）！！！")
                    Form数据安装.ShowDialog()

                End If

            Else
                MsgBox("为防止非正式用户反编译本软件，初始数据没有放在软件里，正式用户首次运行需要先安装一下（最新5天数据）！！！")
                Form数据安装.ShowDialog()

            End If

        Loop While Not IO.File.Exists(mypath & "\data\MetaData\jet.ralnelin") OrElse FileLen(mypath & "\data\MetaData\jet.ralnelin") < 10


    End Sub

    ''' <summary>
    ''' Imports a combined base-data file. It sets the date anchors and mid_iii as get_jmpoint does,
    ''' splits the file into dscbase.zsh and F10.txt, then expands dscbase.zsh into one file per
    ''' code. The two helpers must run in this order, because get_解开数据库 reads the file that the
    ''' split writes.
    ''' </summary>
    Public Sub install_basedata(ByRef tinstall_filename As String)
        Dim sing_ralnelin(15), ralnelin_version(15) As Integer
        Dim str1 As String

        str1 = (1 & 9 & 9 & 0 & "/" & 1 & 2 & "/" & 1 & 8)
        datebeg = CDate(str1)

        str1 = (2 & 0 & 0 & 5 & "/" & 6 & "/" & 3 & 0)
        datemid = CDate(str1)

        '计算前面一个点的具体信息
        mid_iii = DateDiff("d", datebeg, datemid)

        get_拆开Bin_txt(tinstall_filename)

        get_解开数据库()
    End Sub

    ''' <summary>
    ''' The file starts with 8 characters giving, in decimal, the length L of the first part. The
    ''' next L bytes become dscbase.zsh and the rest become F10.txt. Example: a 1000-byte file
    ''' starting 00000600 writes 600 bytes and 392 bytes.
    ''' </summary>
    Sub get_拆开Bin_txt(ByRef tinstall_filename As String)
        Dim TestReader12 As System.IO.BinaryReader
        Dim Fs12 As System.IO.FileStream
        Dim n1 As Long
        Dim byte1(), byte2() As Byte
        Dim t_n1 As String
        Dim t_n2 As Integer


        Fs12 = New System.IO.FileStream(tinstall_filename, FileMode.Open, FileAccess.Read)
        TestReader12 = New System.IO.BinaryReader(Fs12)
        n1 = Fs12.Length

        t_n1 = New String(TestReader12.ReadChars(8)) '先读取开头,7个8；和文件长度
        ' CInt throws on a header that is not numeric, before any file is written.
        t_n2 = CInt(t_n1)

        ReDim byte1(t_n2 - 1)

        ReDim byte2(n1 - t_n2 - 8 - 1)
        byte1 = TestReader12.ReadBytes(t_n2)
        byte2 = TestReader12.ReadBytes(n1 - t_n2 - 8)

        ' WriteAllBytes with append False replaces both files on every install.
        My.Computer.FileSystem.WriteAllBytes(mypath & "\Data\MetaData\dscbase.zsh", byte1, False)
        My.Computer.FileSystem.WriteAllBytes(mypath & "\Data\MetaData\F10.txt", byte2, False)

        TestReader12.Close()
        Fs12.Close()
    End Sub

    ''' <summary>
    ''' Splits dscbase.zsh into one file per code under MetaData, writing each record at position
    ''' season - 1, so a code's file holds its seasons in order.
    ''' </summary>
    Sub get_解开数据库()

        Dim i As Long

        Dim metadata0 As baseinfo_type
        Dim TestWriter1 As System.IO.BinaryWriter = Nothing
        Dim TestStream1 As System.IO.FileStream = Nothing

        Dim ralnelin_Base As System.IO.FileStream
        Dim ralnelin_Reader_metadata As System.IO.BinaryReader

        Dim zhq_num As Long
        Dim tempstr As String

        Dim char1(7) As Char


        ralnelin_Base = New System.IO.FileStream(mypath & "\data\MetaData\dscbase.zsh", FileMode.Open, FileAccess.Read)
        ralnelin_Reader_metadata = New System.IO.BinaryReader(ralnelin_Base)
        ' Records are 58 bytes: 8 characters of code, an Int16 season and six Doubles. The count
        ' rounds up a partial record, as in install_closedata.
        zhq_num = ralnelin_Base.Length / 58 + 0.49999


        tempstr = ""
        TestWriter1 = Nothing
        TestStream1 = Nothing
        For i = 1 To zhq_num

            With ralnelin_Reader_metadata

                metadata0.code = New String(.ReadChars(8))
                metadata0.season = .ReadInt16
                metadata0.总股本 = .ReadDouble
                metadata0.实际流通A股 = .ReadDouble
                metadata0.净资产 = .ReadDouble
                metadata0.投资收益 = .ReadDouble
                metadata0.净利润 = .ReadDouble
                metadata0.股东户数 = .ReadDouble
            End With
            ' Records whose 股东户数 is 0.1 or less, or whose code IsInsideFolder rejects, are
            ' skipped.
            If metadata0.股东户数 > 0.1 AndAlso IsInsideFolder(mypath & "\data\MetaData\", metadata0.code) Then

                ' A new code opens its file with FileMode.Create, which empties it. All records of
                ' one code therefore have to be adjacent: a code that returns after another loses
                ' the seasons written before.
                If metadata0.code <> tempstr Then
                    If Not TestWriter1 Is Nothing Then
                        TestWriter1.Close()
                    End If
                    If Not TestStream1 Is Nothing Then
                        TestStream1.Close()
                    End If
                    TestStream1 = New System.IO.FileStream(mypath & "\data\MetaData\" & _
                        metadata0.code, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    TestWriter1 = New System.IO.BinaryWriter(TestStream1)
                End If

                tempstr = metadata0.code
                ' Example: season 3 writes at byte 116. A season of 0 or less gives a negative
                ' offset, and Seek throws.
                TestStream1.Seek((metadata0.season - 1) * 58, System.IO.SeekOrigin.Begin)

                ' Assigning the String to the Char array converts it under Option Strict Off,
                ' yielding the code's characters.
                char1 = metadata0.code
                TestWriter1.Write(char1)
                TestWriter1.Write(metadata0.season)
                TestWriter1.Write(metadata0.总股本)
                TestWriter1.Write(metadata0.实际流通A股)
                TestWriter1.Write(metadata0.净资产)
                TestWriter1.Write(metadata0.投资收益)
                TestWriter1.Write(metadata0.净利润)
                TestWriter1.Write(metadata0.股东户数)
            End If

        Next i
        If Not TestWriter1 Is Nothing Then TestWriter1.Close()

        If Not TestStream1 Is Nothing Then
            TestStream1.Close()
        End If

        ralnelin_Reader_metadata.Close()
        ralnelin_Base.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when baseDir &amp; fileName resolves to a path strictly below baseDir,
    ''' compared without regard to case. A name such as ..\x resolves above the folder, and an empty
    ''' name resolves to the folder itself, so both give False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseDir As String, ByVal fileName As String) As Boolean
        Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(baseDir & fileName)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
    End Function

    ''' <summary>
    ''' Builds a table of 100 quarter-end dates in ascending order and returns the i for which tdate
    ''' is on or after entry i and before entry i + 1. A date before the first entry, or on or after
    ''' the last, returns 0. The loop stops at j - 1 because it reads entry i + 1.
    ''' </summary>
    Public Function date_change_n(ByRef tdate As Date) As Integer
        Dim i, j, k As Integer
        Dim date1(120) As Date
        j = 0
        j = j + 1
        date1(j) = CDate("1997/12/31")
        j = j + 1
        date1(j) = CDate("1998/3/31")
        j = j + 1
        date1(j) = CDate("1998/6/30")
        j = j + 1
        date1(j) = CDate("1998/9/30")
        j = j + 1
        date1(j) = CDate("1998/12/31")
        j = j + 1
        date1(j) = CDate("1999/3/31")
        j = j + 1
        date1(j) = CDate("1999/6/30")
        j = j + 1
        date1(j) = CDate("1999/9/30")
        j = j + 1
        date1(j) = CDate("1999/12/31")
        j = j + 1
        date1(j) = CDate("2000/3/31")
        j = j + 1
        date1(j) = CDate("2000/6/30")
        j = j + 1
        date1(j) = CDate("2000/9/30")
        j = j + 1
        date1(j) = CDate("2000/12/31")
        j = j + 1
        date1(j) = CDate("2001/3/31")
        j = j + 1
        date1(j) = CDate("2001/6/30")
        j = j + 1
        date1(j) = CDate("2001/9/30")
        j = j + 1
        date1(j) = CDate("2001/12/31")
        j = j + 1
        date1(j) = CDate("2002/3/31")
        j = j + 1
        date1(j) = CDate("2002/6/30")
        j = j + 1
        date1(j) = CDate("2002/9/30")
        j = j + 1
        date1(j) = CDate("2002/12/31")
        j = j + 1
        date1(j) = CDate("2003/3/31")
        j = j + 1
        date1(j) = CDate("2003/6/30")
        j = j + 1
        date1(j) = CDate("2003/9/30")
        j = j + 1
        date1(j) = CDate("2003/12/31")
        j = j + 1
        date1(j) = CDate("2004/3/31")
        j = j + 1
        date1(j) = CDate("2004/6/30")
        j = j + 1
        date1(j) = CDate("2004/9/30")
        j = j + 1
        date1(j) = CDate("2004/12/31")
        j = j + 1
        date1(j) = CDate("2005/3/31")
        j = j + 1
        date1(j) = CDate("2005/6/30")
        j = j + 1
        date1(j) = CDate("2005/9/30")
        j = j + 1
        date1(j) = CDate("2005/12/31")
        j = j + 1
        date1(j) = CDate("2006/3/31")
        j = j + 1
        date1(j) = CDate("2006/6/30")
        j = j + 1
        date1(j) = CDate("2006/9/30")
        j = j + 1
        date1(j) = CDate("2006/12/31")
        j = j + 1
        date1(j) = CDate("2007/3/31")
        j = j + 1
        date1(j) = CDate("2007/6/30")
        j = j + 1
        date1(j) = CDate("2007/9/30")
        j = j + 1
        date1(j) = CDate("2007/12/31")
        j = j + 1
        date1(j) = CDate("2008/3/31")
        j = j + 1
        date1(j) = CDate("2008/6/30")
        j = j + 1
        date1(j) = CDate("2008/9/30")
        j = j + 1
        date1(j) = CDate("2008/12/31")
        j = j + 1
        date1(j) = CDate("2009/3/31")
        j = j + 1
        date1(j) = CDate("2009/6/30")
        j = j + 1
        date1(j) = CDate("2009/9/30")
        j = j + 1
        date1(j) = CDate("2009/12/31")
        j = j + 1
        date1(j) = CDate("2010/3/31")
        j = j + 1
        date1(j) = CDate("2010/6/30")
        j = j + 1
        date1(j) = CDate("2010/9/30")
        j = j + 1
        date1(j) = CDate("2010/12/31")
        j = j + 1
        date1(j) = CDate("2011/3/31")
        j = j + 1
        date1(j) = CDate("2011/6/30")
        j = j + 1
        date1(j) = CDate("2011/9/30")
        j = j + 1
        date1(j) = CDate("2011/12/31")
        j = j + 1
        date1(j) = CDate("2012/3/31")
        j = j + 1
        date1(j) = CDate("2012/6/30")
        j = j + 1
        date1(j) = CDate("2012/9/30")
        j = j + 1
        date1(j) = CDate("2012/12/31")
        j = j + 1
        date1(j) = CDate("2013/3/31")
        j = j + 1
        date1(j) = CDate("2013/6/30")
        j = j + 1
        date1(j) = CDate("2013/9/30")
        j = j + 1
        date1(j) = CDate("2013/12/31")
        j = j + 1
        date1(j) = CDate("2014/3/31")
        j = j + 1
        date1(j) = CDate("2014/6/30")
        j = j + 1
        date1(j) = CDate("2014/9/30")
        j = j + 1
        date1(j) = CDate("2014/12/31")
        j = j + 1
        date1(j) = CDate("2015/3/31")
        j = j + 1
        date1(j) = CDate("2015/6/30")
        j = j + 1
        date1(j) = CDate("2015/9/30")
        j = j + 1
        date1(j) = CDate("2015/12/31")
        j = j + 1
        date1(j) = CDate("2016/3/31")
        j = j + 1
        date1(j) = CDate("2016/6/30")
        j = j + 1
        date1(j) = CDate("2016/9/30")
        j = j + 1
        date1(j) = CDate("2016/12/31")
        j = j + 1
        date1(j) = CDate("2017/3/31")
        j = j + 1
        date1(j) = CDate("2017/6/30")
        j = j + 1
        date1(j) = CDate("2017/9/30")
        j = j + 1
        date1(j) = CDate("2017/12/31")
        j = j + 1
        date1(j) = CDate("2018/3/31")
        j = j + 1
        date1(j) = CDate("2018/6/30")
        j = j + 1
        date1(j) = CDate("2018/9/30")
        j = j + 1
        date1(j) = CDate("2018/12/31")
        j = j + 1
        date1(j) = CDate("2019/3/31")
        j = j + 1
        date1(j) = CDate("2019/6/30")
        j = j + 1
        date1(j) = CDate("2019/9/30")
        j = j + 1
        date1(j) = CDate("2019/12/31")
        j = j + 1
        date1(j) = CDate("2020/3/31")
        j = j + 1
        date1(j) = CDate("2020/6/30")
        j = j + 1
        date1(j) = CDate("2020/9/30")
        j = j + 1
        date1(j) = CDate("2020/12/31")
        j = j + 1
        date1(j) = CDate("2021/3/31")
        j = j + 1
        date1(j) = CDate("2021/6/30")
        j = j + 1
        date1(j) = CDate("2021/9/30")
        j = j + 1
        date1(j) = CDate("2021/12/31")
        j = j + 1
        date1(j) = CDate("2022/3/31")
        j = j + 1
        date1(j) = CDate("2022/6/30")
        j = j + 1
        date1(j) = CDate("2022/9/30")

        k = 0
        For i = 1 To j - 1
            If tdate >= date1(i) AndAlso tdate < date1(i + 1) Then
                k = i
            End If
        Next

        date_change_n = k

    End Function


    ''' <summary>
    ''' Inverse of date_change_n: case n returns entry n of the same table, so for a d inside the
    ''' table's range, n_change_date(date_change_n(d)) is the last table date on or before d. An n
    ''' outside 1 to 100 matches no case and returns the default Date.
    ''' </summary>
    Public Function n_change_date(ByRef n As Integer) As Date
        Select Case n
            Case 1
                n_change_date = CDate("1997/12/31")
            Case 2
                n_change_date = CDate("1998/3/31")
            Case 3
                n_change_date = CDate("1998/6/30")
            Case 4
                n_change_date = CDate("1998/9/30")
            Case 5
                n_change_date = CDate("1998/12/31")
            Case 6
                n_change_date = CDate("1999/3/31")
            Case 7
                n_change_date = CDate("1999/6/30")
            Case 8
                n_change_date = CDate("1999/9/30")
            Case 9
                n_change_date = CDate("1999/12/31")
            Case 10
                n_change_date = CDate("2000/3/31")
            Case 11
                n_change_date = CDate("2000/6/30")
            Case 12
                n_change_date = CDate("2000/9/30")
            Case 13
                n_change_date = CDate("2000/12/31")
            Case 14
                n_change_date = CDate("2001/3/31")
            Case 15
                n_change_date = CDate("2001/6/30")
            Case 16
                n_change_date = CDate("2001/9/30")
            Case 17
                n_change_date = CDate("2001/12/31")
            Case 18
                n_change_date = CDate("2002/3/31")
            Case 19
                n_change_date = CDate("2002/6/30")
            Case 20
                n_change_date = CDate("2002/9/30")
            Case 21
                n_change_date = CDate("2002/12/31")
            Case 22
                n_change_date = CDate("2003/3/31")
            Case 23
                n_change_date = CDate("2003/6/30")
            Case 24
                n_change_date = CDate("2003/9/30")
            Case 25
                n_change_date = CDate("2003/12/31")
            Case 26
                n_change_date = CDate("2004/3/31")
            Case 27
                n_change_date = CDate("2004/6/30")
            Case 28
                n_change_date = CDate("2004/9/30")
            Case 29
                n_change_date = CDate("2004/12/31")
            Case 30
                n_change_date = CDate("2005/3/31")
            Case 31
                n_change_date = CDate("2005/6/30")
            Case 32
                n_change_date = CDate("2005/9/30")
            Case 33
                n_change_date = CDate("2005/12/31")
            Case 34
                n_change_date = CDate("2006/3/31")
            Case 35
                n_change_date = CDate("2006/6/30")
            Case 36
                n_change_date = CDate("2006/9/30")
            Case 37
                n_change_date = CDate("2006/12/31")
            Case 38
                n_change_date = CDate("2007/3/31")
            Case 39
                n_change_date = CDate("2007/6/30")
            Case 40
                n_change_date = CDate("2007/9/30")
            Case 41
                n_change_date = CDate("2007/12/31")
            Case 42
                n_change_date = CDate("2008/3/31")
            Case 43
                n_change_date = CDate("2008/6/30")
            Case 44
                n_change_date = CDate("2008/9/30")
            Case 45
                n_change_date = CDate("2008/12/31")
            Case 46
                n_change_date = CDate("2009/3/31")
            Case 47
                n_change_date = CDate("2009/6/30")
            Case 48
                n_change_date = CDate("2009/9/30")
            Case 49
                n_change_date = CDate("2009/12/31")
            Case 50
                n_change_date = CDate("2010/3/31")
            Case 51
                n_change_date = CDate("2010/6/30")
            Case 52
                n_change_date = CDate("2010/9/30")
            Case 53
                n_change_date = CDate("2010/12/31")
            Case 54
                n_change_date = CDate("2011/3/31")
            Case 55
                n_change_date = CDate("2011/6/30")
            Case 56
                n_change_date = CDate("2011/9/30")
            Case 57
                n_change_date = CDate("2011/12/31")
            Case 58
                n_change_date = CDate("2012/3/31")
            Case 59
                n_change_date = CDate("2012/6/30")
            Case 60
                n_change_date = CDate("2012/9/30")
            Case 61
                n_change_date = CDate("2012/12/31")
            Case 62
                n_change_date = CDate("2013/3/31")
            Case 63
                n_change_date = CDate("2013/6/30")
            Case 64
                n_change_date = CDate("2013/9/30")
            Case 65
                n_change_date = CDate("2013/12/31")
            Case 66
                n_change_date = CDate("2014/3/31")
            Case 67
                n_change_date = CDate("2014/6/30")
            Case 68
                n_change_date = CDate("2014/9/30")
            Case 69
                n_change_date = CDate("2014/12/31")
            Case 70
                n_change_date = CDate("2015/3/31")
            Case 71
                n_change_date = CDate("2015/6/30")
            Case 72
                n_change_date = CDate("2015/9/30")
            Case 73
                n_change_date = CDate("2015/12/31")
            Case 74
                n_change_date = CDate("2016/3/31")
            Case 75
                n_change_date = CDate("2016/6/30")
            Case 76
                n_change_date = CDate("2016/9/30")
            Case 77
                n_change_date = CDate("2016/12/31")
            Case 78
                n_change_date = CDate("2017/3/31")
            Case 79
                n_change_date = CDate("2017/6/30")
            Case 80
                n_change_date = CDate("2017/9/30")
            Case 81
                n_change_date = CDate("2017/12/31")
            Case 82
                n_change_date = CDate("2018/3/31")
            Case 83
                n_change_date = CDate("2018/6/30")
            Case 84
                n_change_date = CDate("2018/9/30")
            Case 85
                n_change_date = CDate("2018/12/31")
            Case 86
                n_change_date = CDate("2019/3/31")
            Case 87
                n_change_date = CDate("2019/6/30")
            Case 88
                n_change_date = CDate("2019/9/30")
            Case 89
                n_change_date = CDate("2019/12/31")
            Case 90
                n_change_date = CDate("2020/3/31")
            Case 91
                n_change_date = CDate("2020/6/30")
            Case 92
                n_change_date = CDate("2020/9/30")
            Case 93
                n_change_date = CDate("2020/12/31")
            Case 94
                n_change_date = CDate("2021/3/31")
            Case 95
                n_change_date = CDate("2021/6/30")
            Case 96
                n_change_date = CDate("2021/9/30")
            Case 97
                n_change_date = CDate("2021/12/31")
            Case 98
                n_change_date = CDate("2022/3/31")
            Case 99
                n_change_date = CDate("2022/6/30")
            Case 100
                n_change_date = CDate("2022/9/30")
        End Select
    End Function

    ''' <summary>
    ''' Maps date_change_n's index to a number that cycles 4, 1, 2, 3 from index 1, equal to (n + 2)
    ''' Mod 4 + 1. For example, index 5 gives 4 and index 6 gives 1. Index 0, for a date outside the
    ''' table, matches no case and returns 0.
    ''' </summary>
    Public Function date_change_n_季度(ByRef tdate As Date) As Integer
        Dim date1(120) As Date

        Select Case date_change_n(tdate)
            Case 1
                date_change_n_季度 = 4
            Case 2
                date_change_n_季度 = 1
            Case 3
                date_change_n_季度 = 2
            Case 4
                date_change_n_季度 = 3
            Case 5
                date_change_n_季度 = 4
            Case 6
                date_change_n_季度 = 1
            Case 7
                date_change_n_季度 = 2
            Case 8
                date_change_n_季度 = 3
            Case 9
                date_change_n_季度 = 4
            Case 10
                date_change_n_季度 = 1
            Case 11
                date_change_n_季度 = 2
            Case 12
                date_change_n_季度 = 3
            Case 13
                date_change_n_季度 = 4
            Case 14
                date_change_n_季度 = 1
            Case 15
                date_change_n_季度 = 2
            Case 16
                date_change_n_季度 = 3
            Case 17
                date_change_n_季度 = 4
            Case 18
                date_change_n_季度 = 1
            Case 19
                date_change_n_季度 = 2
            Case 20
                date_change_n_季度 = 3
            Case 21
                date_change_n_季度 = 4
            Case 22
                date_change_n_季度 = 1
            Case 23
                date_change_n_季度 = 2
            Case 24
                date_change_n_季度 = 3
            Case 25
                date_change_n_季度 = 4
            Case 26
                date_change_n_季度 = 1
            Case 27
                date_change_n_季度 = 2
            Case 28
                date_change_n_季度 = 3
            Case 29
                date_change_n_季度 = 4
            Case 30
                date_change_n_季度 = 1
            Case 31
                date_change_n_季度 = 2
            Case 32
                date_change_n_季度 = 3
            Case 33
                date_change_n_季度 = 4
            Case 34
                date_change_n_季度 = 1
            Case 35
                date_change_n_季度 = 2
            Case 36
                date_change_n_季度 = 3
            Case 37
                date_change_n_季度 = 4
            Case 38
                date_change_n_季度 = 1
            Case 39
                date_change_n_季度 = 2
            Case 40
                date_change_n_季度 = 3
            Case 41
                date_change_n_季度 = 4
            Case 42
                date_change_n_季度 = 1
            Case 43
                date_change_n_季度 = 2
            Case 44
                date_change_n_季度 = 3
            Case 45
                date_change_n_季度 = 4
            Case 46
                date_change_n_季度 = 1
            Case 47
                date_change_n_季度 = 2
            Case 48
                date_change_n_季度 = 3
            Case 49
                date_change_n_季度 = 4
            Case 50
                date_change_n_季度 = 1
            Case 51
                date_change_n_季度 = 2
            Case 52
                date_change_n_季度 = 3
            Case 53
                date_change_n_季度 = 4
            Case 54
                date_change_n_季度 = 1
            Case 55
                date_change_n_季度 = 2
            Case 56
                date_change_n_季度 = 3
            Case 57
                date_change_n_季度 = 4
            Case 58
                date_change_n_季度 = 1
            Case 59
                date_change_n_季度 = 2
            Case 60
                date_change_n_季度 = 3
            Case 61
                date_change_n_季度 = 4
            Case 62
                date_change_n_季度 = 1
            Case 63
                date_change_n_季度 = 2
            Case 64
                date_change_n_季度 = 3
            Case 65
                date_change_n_季度 = 4
            Case 66
                date_change_n_季度 = 1
            Case 67
                date_change_n_季度 = 2
            Case 68
                date_change_n_季度 = 3
            Case 69
                date_change_n_季度 = 4
            Case 70
                date_change_n_季度 = 1
            Case 71
                date_change_n_季度 = 2
            Case 72
                date_change_n_季度 = 3
            Case 73
                date_change_n_季度 = 4
            Case 74
                date_change_n_季度 = 1
            Case 75
                date_change_n_季度 = 2
            Case 76
                date_change_n_季度 = 3
            Case 77
                date_change_n_季度 = 4
            Case 78
                date_change_n_季度 = 1
            Case 79
                date_change_n_季度 = 2
            Case 80
                date_change_n_季度 = 3
            Case 81
                date_change_n_季度 = 4
            Case 82
                date_change_n_季度 = 1
            Case 83
                date_change_n_季度 = 2
            Case 84
                date_change_n_季度 = 3
            Case 85
                date_change_n_季度 = 4
            Case 86
                date_change_n_季度 = 1
            Case 87
                date_change_n_季度 = 2
            Case 88
                date_change_n_季度 = 3
            Case 89
                date_change_n_季度 = 4
            Case 90
                date_change_n_季度 = 1
            Case 91
                date_change_n_季度 = 2
            Case 92
                date_change_n_季度 = 3
            Case 93
                date_change_n_季度 = 4
            Case 94
                date_change_n_季度 = 1
            Case 95
                date_change_n_季度 = 2
            Case 96
                date_change_n_季度 = 3
            Case 97
                date_change_n_季度 = 4
            Case 98
                date_change_n_季度 = 1
            Case 99
                date_change_n_季度 = 2
            Case 100
                date_change_n_季度 = 3

        End Select

    End Function


End Module
