' Stand-in for the vendor's close-data feed, which cannot be had here. It writes a close-data
' install file, the format install_closedata reads, from prices it generates itself.
' Usage: mono closedata.exe <install file> [first day] [last day]   (days from 1990-12-18)
Public Module 收盘数据

    Sub Main(ByVal args() As String)
        Dim first_day As Integer = 5000
        Dim last_day As Integer = 11570
        If args.Length > 1 Then first_day = CInt(args(1))
        If args.Length > 2 Then last_day = CInt(args(2))
        生成收盘数据(args(0), first_day, last_day)
    End Sub

    ''' <summary>
    ''' Writes every weekday from first_day to last_day: a random walk from 1000 points with its
    ''' own open, high, low, volume, amount and buy / sale flows, then the closing record.
    ''' </summary>
    Public Sub 生成收盘数据(ByVal filename As String, ByVal first_day As Integer, ByVal last_day As Integer)
        Dim rnd As New Random(first_day)
        Dim w As New IO.BinaryWriter(IO.File.Create(filename))
        Dim d As Integer
        Dim open, close, vol As Single
        close = 1000
        For d = first_day To last_day
            Select Case DateAdd("d", d, #12/18/1990#).DayOfWeek
                Case DayOfWeek.Saturday, DayOfWeek.Sunday
                Case Else
                    open = close * (1 + (rnd.NextDouble() - 0.5) / 50)
                    close = open * (1 + (rnd.NextDouble() - 0.5) / 25)
                    vol = 1000000 + rnd.Next(2000000)
                    写收盘记录(w, d, open, Math.Max(open, close) * 1.01, Math.Min(open, close) * 0.99, close, vol, vol * close / 100, 100 + rnd.Next(900), 100 + rnd.Next(900))
            End Select
        Next d
        写收盘记录(w, 0, 0, 0, 0, -1000, 0, 0, 0, 0)
        w.Close()
    End Sub

    ''' <summary>
    ''' One 38-byte record: "sh" and buy and sale in thousandths (three digits each) as the 8-char
    ''' name, the day (Int16), open, high, low, close, volume, amount (Singles) and an Int32.
    ''' </summary>
    Public Sub 写收盘记录(ByVal w As IO.BinaryWriter, ByVal day As Integer, ByVal open As Single, ByVal high As Single, ByVal low As Single, ByVal close As Single, ByVal vol As Single, ByVal amount As Single, ByVal buy As Integer, ByVal sale As Integer)
        w.Write(("sh" & Format(buy, "000") & Format(sale, "000")).ToCharArray())
        w.Write(CShort(day))
        w.Write(open)
        w.Write(high)
        w.Write(low)
        w.Write(close)
        w.Write(vol)
        w.Write(amount)
        w.Write(0)
    End Sub
End Module
