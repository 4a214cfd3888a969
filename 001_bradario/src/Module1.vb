' Shared state and helpers for a stock-charting program: record layouts for prices, ex-rights
' events, financial and licence data, a disk-identity reader, a machine-identity builder, two
' drawing helpers, and a loader that turns one stock's binary day file into chart arrays. The
' loader fills the module-level stock array by calendar day and compacts the trading days. It can
' then apply ex-rights adjustment from pow and regroup into weeks or months through
' get_week_position or get_month_position. Finally it publishes newest-first arrays such as price,
' stockdate and vol2 and calls zavenge_all. zqhse calls cSerial.GetHDData and WMI and leaves its
' results in se99, se39 and seopen. Nearly all state lives in public module fields sized 11580, so
' mypath, pow, pow_iii, u_期限 and the pane indicator names must be set before loading.
Imports System.Math
Imports System.Management
Imports System.Runtime.InteropServices
Module Module1
    ''' <summary>
    ''' One ex-rights event. The loader matches code case-insensitively against the requested stock
    ''' and uses intdate as a day offset from datebeg. Its scratch copies use sg = 9999 to mean no
    ''' event on a day, so real sg values must stay below 9990 to be seen.
    ''' </summary>
    Public Structure dsc_pow_type
        <VBFixedString(8)> Dim code As String
        Dim intdate As Short
        Dim sg As Single  '送股率 保留2位小数
        Dim pg As Single  '配股率 保留2位小数
        Dim pgj As Single '配股价 保留2位小数
        Dim fh As Single  '分红率 保留4位小数 10送10元 fh=1
        Dim reserve1 As Short '应用时：0 未使用；1 应用
    End Structure
    Public Structure logout_type
        Dim date_Renamed As Double
        Dim rnd_data As Integer
    End Structure
    Public Structure 加密点格式  '时间1+时间2乱数     日期SYS乱数    打上指定记号乱数 名字用0
        Dim date1 As Double
        Dim date2 As Double
        Dim sys As Double
        Dim name As Double
        Dim rnd_data As Integer
        Dim unuse As Short
    End Structure
    Public Structure z波段线
        Dim Line1 As Double
        Dim Line2 As Double
        Dim Line3 As Double
    End Structure
    Public Structure z孟氏短线买卖辅助
        Dim Line1 As Double
        Dim Line2 As Double
        Dim Line3 As Double
    End Structure
    Public Structure z小哨兵
        Dim Line1 As Double
        Dim Line2 As Double
    End Structure
    Public Structure z买卖K线
        Dim Line1 As Double
        Dim Line2 As Double
    End Structure
    Public Structure z波段乖离线
        Dim Line1 As Double
        Dim Line2 As Double
    End Structure
    Public Structure z相对强弱
        Dim stock As Double
        Dim zghz As Double
    End Structure
    Public Structure z涨幅排行
        Dim code As String
        Dim rate_Renamed As Double
    End Structure
    Public Structure z资金排行
        Dim code As String
        Dim AMOUNT As Double
    End Structure

    Public Structure install_stockdata
        <VBFixedString(8)> Dim name As String
        Dim intdate As Short
        Dim open As Single
        Dim high As Single
        Dim low As Single
        Dim close As Single
        Dim VOL As Single
        Dim AMOUNT As Single
        Dim reserve1 As Integer
    End Structure
    ''' <summary>
    ''' Field order follows the 38-byte record read by the loader: six Singles, then Int16, Int32
    ''' and Int64. In the stock array, close = -999 marks an empty slot and close &gt; 0.001 marks a
    ''' trading day.
    ''' </summary>
    Public Structure use_stockdata
        Dim open As Single
        Dim high As Single
        Dim low As Single
        Dim close As Single
        Dim VOL As Single
        Dim AMOUNT As Single
        Dim reserve1 As Short     'ver 6.0 used:0 free; 1 used
        Dim reserve2 As Integer   'reserv
        Dim reserve3 As Long      'reserv
    End Structure
    ''' <summary>
    ''' The code field is marshalled as an inline fixed buffer of eight characters rather than a
    ''' string pointer, so the structure has a fixed unmanaged size.
    ''' </summary>
    Public Structure dsc_closedata_type
        <VBFixedString(8), _
          System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                                                   sizeconst:=8)> Dim code As String
        Dim intdate As Short
        Dim open As Single
        Dim high As Single
        Dim low As Single
        Dim close As Single
        Dim VOL As Single
        Dim AMOUNT As Single
    End Structure
    Public Structure sname_type
        Dim code As String
        Dim name As String
    End Structure
    Public Structure dsc_codelist_type
        Dim code As String
        Dim name As String
    End Structure
    Public Structure stockdata
        Dim intdate As Short
        Dim open As Single
        Dim high As Single
        Dim low As Single
        Dim close As Single
        Dim VOL As Single 'Vol2
        Dim AMOUNT As Single
    End Structure
    Public Structure baseinfo_type
        <VBFixedString(8)> Dim code As String
        Dim season As Short         '季度号
        Dim 总股本 As Double        '总股本
        Dim 实际流通A股 As Double
        Dim 净资产 As Double
        Dim 投资收益 As Double
        Dim 净利润 As Double
        Dim 股东户数 As Double
    End Structure
    Public Structure mima_time_type
        Dim t As Integer
    End Structure
    Public Structure mima_type   '保密密码结构  密码与密文一一对应
        Dim c1 As Integer
        Dim c2 As Integer
    End Structure
    Public Structure mima_insert_type  '保密密码插入结构
        Dim c1 As Integer
        Dim c2 As Integer
    End Structure
    Public Structure 解密文件格式
        Dim intdate As Short
        Dim name As String
        Dim sys As Short
        Dim color As Short
        '       0           1    用于确定兄弟品种
    End Structure

    Public Structure flash_type
        Dim shape As String '400点平推方式
        Dim left_Renamed As Single
        Dim top As Single
        Dim width As Single
        Dim height As Single
        Dim times As Short
        Dim begnumb As Short
    End Structure
    Public Structure ralvador_交易日格式数组_type   '只用于概率线，和先知地带专用
        Dim 日期 As Date
        Dim 开盘价 As Single
        Dim 最高价 As Single
        Dim 最低价 As Single
        Dim 收盘价 As Single
        Dim 成交量 As Single
        Dim 成交额 As Single
        Dim 概率线自然日格式对应值 As Integer  '取得两组数据之间的距离
    End Structure
    ''' <summary>
    ''' Y positions of the seven dashed horizontal grid lines that Draw_All坐标线 draws as pixel rows
    ''' on PictureBox1.
    ''' </summary>
    Public Structure XLine_坐标横线_type
        Dim Xline11_y As Single
        Dim Xline12_y As Single
        Dim Xline13_y As Single
        Dim xline21_y As Single
        Dim xline20_y As Single
        Dim xline31_y As Single
        Dim xline30_y As Single
    End Structure

    ''' <summary>
    ''' Reads identity strings from a disk by sending the ATA IDENTIFY command through
    ''' DeviceIoControl. The nested classes are the input and output buffers, laid out sequentially
    ''' so the marshalled bytes line up with what the driver expects.
    ''' </summary>
    Public Class cSerial
        Private Const VER_PLATFORM_WIN32_NT As Integer = 2
        Private Const FILE_SHARE_READ As Integer = 1
        Private Const FILE_SHARE_WRITE As Integer = 2
        Private Const GENERIC_READ As Integer = &H80000000
        Private Const GENERIC_WRITE As Integer = &H40000000
        Private Const CREATE_NEW As Integer = 1
        Private Const OPEN_EXISTING As Integer = 3
        Private Const DFP_RECEIVE_DRIVE_DATA As Integer = &H7C088
        Private Const INVALID_HANDLE_VALUE As Integer = -1

        Private Declare Ansi Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
        Private Declare Ansi Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
        ''' <summary>
        ''' Both buffers are classes passed ByVal and marked In and Out, so the marshaller copies
        ''' the driver's output back into sco's fields after the call. Without Out, the identity
        ''' data would never reach sco.
        ''' </summary>
        Private Declare Ansi Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, <[In](), Out()> ByVal lpInBuffer As SENDCMDINPARAMS, ByVal nInBufferSize As Integer, <[In](), Out()> ByVal lpOutBuffer As SENDCMDOUTPARAMS, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As Integer) As Integer

        ''' <summary>
        ''' IDENTIFY strings hold two characters per 16-bit word in swapped byte order, so each
        ''' adjacent pair is reversed: "eHll" becomes "Hell". With an odd length the last character
        ''' stays put. Trim drops the space padding the drive uses to fill the field. The array
        ''' passed in is reversed in place.
        ''' </summary>
        Private Function SwapChars(ByVal sChars() As Char) As String
            Dim i As Integer
            For i = 0 To sChars.Length - 2 Step 2
                Array.Reverse(sChars, i, 2)
            Next
            Dim sTemp As String = New String(sChars)
            Return sTemp.Trim
        End Function

        ''' <summary>
        ''' Returns True only when the IOCTL succeeds. Otherwise the function value stays at its
        ''' default False and the three ByRef strings keep what the caller passed in. An opened
        ''' handle is closed whether or not the IOCTL succeeded.
        ''' </summary>
        Public Function GetHDData(ByVal lDriveNumber As Integer, ByRef sSerial As String, ByRef sModel As String, ByRef sFirmware As String) As Boolean
            Dim hdh As Integer
            Dim bytesReturned As Integer
            Dim sci As New SENDCMDINPARAMS
            Dim sco As New SENDCMDOUTPARAMS
            Dim sDevice As String
            ' NT-family systems open the physical drive by number with shared read/write access.
            ' Other platforms open the Smartvsd device instead.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                sDevice = "\\.\PhysicalDrive" & lDriveNumber
                hdh = CreateFile(sDevice, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, 0, 0)
            Else
                sDevice = "\\.\Smartvsd"
                hdh = CreateFile(sDevice, 0, 0, 0, CREATE_NEW, 0, 0)
            End If
            ' CreateFile returns -1 on failure, and with no handle the function returns False
            ' without sending anything.
            If hdh <> INVALID_HANDLE_VALUE Then
                sci.bDriveNumber = CByte(lDriveNumber)
                sci.cBufferSize = Marshal.SizeOf(sco)
                ' In the drive/head register, &HA0 sets the fixed bits and shifting the drive
                ' number left by 4 sets the device-select bit. Drive 0 gives &HA0 and drive 1
                ' gives &HB0.
                sci.irDriveRegs.bDriveHeadReg = CByte(&HA0 Or (lDriveNumber << 4))
                ' &HEC is the ATA IDENTIFY DEVICE command, whose returned sector is read through
                ' the IDSECTOR layout.
                sci.irDriveRegs.bCommandReg = &HEC
                sci.irDriveRegs.bSectorCountReg = 1
                sci.irDriveRegs.bSectorNumberReg = 1
                If DeviceIoControl(hdh, DFP_RECEIVE_DRIVE_DATA, sci, Marshal.SizeOf(sci), sco, Marshal.SizeOf(sco), bytesReturned, 0) <> 0 Then
                    sSerial = SwapChars(sco.ids.sSerialNumber)
                    sModel = SwapChars(sco.ids.sModelNumber)
                    sFirmware = SwapChars(sco.ids.sFirmwareRev)
                    GetHDData = True
                End If
                CloseHandle(hdh)
            End If
        End Function

        ''' <summary>
        ''' The eight task-file register bytes in ATA order. Size 8 pins the marshalled size.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Size:=8)> _
        Public Class IDEREGS
            Public bFeaturesReg As Byte
            Public bSectorCountReg As Byte
            Public bSectorNumberReg As Byte
            Public bCylLowReg As Byte
            Public bCylHighReg As Byte
            Public bDriveHeadReg As Byte
            Public bCommandReg As Byte
            Public bReserved As Byte
        End Class

        ''' <summary>
        ''' Size 32 fixes the marshalled input block, reserved tail included. The constructor
        ''' creates the nested register object and each array at its SizeConst length, so every
        ''' field has a value to marshal.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Size:=32)> _
        Public Class SENDCMDINPARAMS
            Public cBufferSize As Integer
            Public irDriveRegs As IDEREGS
            Public bDriveNumber As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Public bReserved() As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public dwReserved() As Integer
            Public Sub New()
                irDriveRegs = New IDEREGS
                ReDim bReserved(2)
                ReDim dwReserved(3)
            End Sub
        End Class

        <StructLayout(LayoutKind.Sequential, Size:=12)> _
        Public Class DRIVERSTATUS
            Public bDriveError As Byte
            Public bIDEStatus As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public bReserved() As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public dwReserved() As Integer
            Public Sub New()
                ReDim bReserved(1)
                ReDim dwReserved(1)
            End Sub
        End Class

        ''' <summary>
        ''' Layout of the identify sector. The serial, firmware and model fields hold the
        ''' pair-swapped text that SwapChars repairs.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Class IDSECTOR
            Public wGenConfig As Short
            Public wNumCyls As Short
            Public wReserved As Short
            Public wNumHeads As Short
            Public wBytesPerTrack As Short
            Public wBytesPerSector As Short
            Public wSectorsPerTrack As Short
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Public wVendorUnique() As Short
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public sSerialNumber() As Char
            Public wBufferclass As Short
            Public wBufferSize As Short
            Public wECCSize As Short
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public sFirmwareRev() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Public sModelNumber() As Char
            Public wMoreVendorUnique As Short
            Public wDoubleWordIO As Short
            Public wCapabilities As Short
            Public wReserved1 As Short
            Public wPIOTiming As Short
            Public wDMATiming As Short
            Public wBS As Short
            Public wNumCurrentCyls As Short
            Public wNumCurrentHeads As Short
            Public wNumCurrentSectorsPerTrack As Short
            Public ulCurrentSectorCapacity As Integer
            Public wMultSectorCapacity As Short
            Public wMultSectorStuff As Short
            Public ulTotalAddressableSectors As Integer
            Public wSingleWordDMA As Short
            Public wMultiWordDMA As Short
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=382)> Public bReserved() As Byte
            Public Sub New()
                ReDim wVendorUnique(2)
                ReDim bReserved(381)
                ReDim sFirmwareRev(7)
                ReDim sSerialNumber(19)
                ReDim sModelNumber(39)
            End Sub
        End Class

        ''' <summary>
        ''' Output buffer: a status header followed by the identify sector. The constructor creates
        ''' both nested objects so the returned data has targets to be copied into.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Class SENDCMDOUTPARAMS
            Public cBufferSize As Integer
            Public DStatus As DRIVERSTATUS
            Public ids As IDSECTOR
            Public Sub New()
                DStatus = New DRIVERSTATUS
                ids = New IDSECTOR
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Builds machine-identity strings from the disk serial and CPU ID. se99 is the filtered,
    ''' uppercased serial. se39 is a padded or truncated form of it plus five CPU characters, and
    ''' seopen is se99 plus the same five characters. Results go only to module fields, and sjxc,
    ''' ms(1) and mi(1) are overwritten along the way.
    ''' </summary>
    Public Sub zqhse()

        Dim ralnelin, i, z As Integer
        Dim zqhs As String = ""
        Dim strHardDiskModel As String = "" '硬盘型号
        Dim strHardDiskSerial As String = "" '硬盘序列号
        Dim strHardDiskFirmware As String = "" '固件版本,一般是一样的所以不要了
        Dim tsserial As cSerial = New cSerial
        Dim ts As String = ""

        ' Only physical drive 0 is queried. If the call fails, zqhs stays empty and the
        ' short-serial fallback below applies.
        If tsserial.GetHDData(0, strHardDiskSerial, strHardDiskModel, strHardDiskFirmware) Then '得到硬盘序列号
            ts = strHardDiskSerial
            ' sjxc keeps the raw serial length, measured before any filtering.
            sjxc = strHardDiskSerial.Length
            ralnelin = ts.Length '去掉空格，去掉非 字母数字 '-' 等字符
            zqhs = ""
            For i = 1 To ralnelin
                strHardDiskSerial = ts.Substring(i - 1, 1)
                z = Asc(strHardDiskSerial)
                ' Filtering drops spaces and punctuation, so padding and separators in the raw
                ' serial do not change the key.
                If z = 45 Or (48 <= z And z <= 57) Or (65 <= z And z <= 90) Or (97 <= z And z <= 122) Then
                    '45 - 0-9 A-Z a-z
                    zqhs = zqhs & strHardDiskSerial
                End If
            Next
        End If

        ms(1) = zqhs.Trim
        se99 = ms(1).ToUpper
        mi(1) = se99.Length
        ' A serial of four characters or fewer, including an empty one, is replaced by a fixed
        ' string.
        If mi(1) <= 4 Then
            zqhs = "555555555555555555"
        Else
            ' Serials of five to 19 characters are repeated four times and the last 19 characters
            ' taken; five characters give 20, so the substring start never goes negative. Example:
            ' ABCDE becomes ABCDEABCDEABCDEABCDE, which yields BCDEABCDEABCDEABCDE. Longer serials
            ' keep their last 19 characters.
            If mi(1) <= 19 Then
                Dim sszz As String = se99 & se99 & se99 & se99
                zqhs = sszz.Substring(sszz.Length - 19)
            Else
                zqhs = se99.Substring(se99.Length - 19)
            End If
        End If

        se39 = zqhs

        ' 取得CPU序列号
        Dim strCPUId As String
        strCPUId = ""

        Try
            ' WMI query over Win32_Processor. If several processors are reported, the last one
            ' enumerated wins, and any exception leaves the ID empty.
            Dim st = New System.Management.SelectQuery("Win32_Processor")
            Dim mosearcher = New System.Management.ManagementObjectSearcher(st)
            For Each oSubItem As System.Management.ManagementBaseObject In mosearcher.Get()
                If Not oSubItem("ProcessorId") Is Nothing Then
                    strCPUId = oSubItem("ProcessorId").ToString
                Else
                    strCPUId = ""
                End If
            Next
        Catch ex As Exception
            strCPUId = ""
        End Try

        mi(1) = strCPUId.Length

        ' CPU IDs of four characters or fewer get a fixed fallback. Otherwise the last five
        ' characters are kept and then uppercased.
        If mi(1) <= 4 Then
            zqhs = "QQQQQ"
        Else
            zqhs = strCPUId.Substring(strCPUId.Length - 5)
        End If
        strCPUId = zqhs.ToUpper

        ' se39 uses the padded or truncated serial and seopen the unmodified one. The two differ
        ' unless the filtered serial is exactly 19 characters long.
        se39 = se39 & strCPUId
        seopen = se99 & strCPUId

    End Sub
    ''' <summary>
    ''' Draws straight onto PictureBox1 through CreateGraphics, so the line is not part of the
    ''' control's paint cycle and is lost on the next repaint. The pen and graphics object are
    ''' disposed because they hold GDI resources.
    ''' </summary>
    Public Sub DrawALine(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        Dim MyPen As Pen = New Pen(Color.Red, 10)
        Dim GraphicsObj As Graphics

        GraphicsObj = Form1.PictureBox1.CreateGraphics
        GraphicsObj.DrawLine(MyPen, X1, Y1, X2, Y2)

        GraphicsObj.Dispose()
        MyPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the seven grid lines from x = 0 to view_x at the Y positions stored in XLine. Like
    ''' DrawALine, the output is transient.
    ''' </summary>
    Public Sub Draw_All坐标线()
        Dim mypen As Pen = New Pen(Color.LightSteelBlue, 1)
        mypen.DashStyle = Drawing2D.DashStyle.Dash ': 虚线


        Dim g1 As Graphics = Form1.PictureBox1.CreateGraphics()
        g1.DrawLine(mypen, 0, XLine.Xline11_y, view_x, XLine.Xline11_y)
        g1.DrawLine(mypen, 0, XLine.Xline12_y, view_x, XLine.Xline12_y)
        g1.DrawLine(mypen, 0, XLine.Xline13_y, view_x, XLine.Xline13_y)
        g1.DrawLine(mypen, 0, XLine.xline21_y, view_x, XLine.xline21_y)
        g1.DrawLine(mypen, 0, XLine.xline20_y, view_x, XLine.xline20_y)
        g1.DrawLine(mypen, 0, XLine.xline31_y, view_x, XLine.xline31_y)
        g1.DrawLine(mypen, 0, XLine.xline30_y, view_x, XLine.xline30_y)
        g1.Dispose()
        mypen.Dispose()

    End Sub
    Public sse(10) As String
    ''' <summary>
    ''' Loads one stock's day file, rebuilds the calendar-indexed stock array and publishes
    ''' newest-first chart arrays. t复权 = "复权" turns on ex-rights adjustment, and t周期 = "周" or "月"
    ''' regroups into weeks or months; any other value keeps daily bars. If the file is missing,
    ''' stock holds only -999 markers and iii is left unchanged.
    ''' </summary>
    Public Sub Data_Initialize_OnlyReadnew_data_free(ByVal tcode As String, ByVal t复权 As String, ByVal t周期 As String)
        Dim i, k, d As Integer
        ' Local series indexed by trading-day number 1..iii, oldest first. Index 0 holds a copy of
        ' the first close so that lookups of i - 1 work at i = 1.
        Dim v_open(11580), v_high(11580), v_low(11580), v_close(11580), v_vol(11580), v_amount(11580) As Double
        Dim Q_p(11580), Q_vol2(11580) As Double
        Dim ch(11580) As dsc_pow_type
        Dim pss(3000) As String, psg(3000), ppg(3000), pgj(3000), pfh(3000) As Double
        Dim psn As Integer
        Dim displaydate1(11580) As String
        ' Maps a calendar-day offset to its trading-day number. Days without a bar stay 0.
        Dim datenum(11580) As Integer
        Dim k1, i1 As Integer
        Dim zdate, zdate1, zdate3 As DateTime
        Dim aflag As Boolean
        Dim xj As Double
        aflag = False
        ' Resets the view so drawing starts from the first record.
        picture_beg = 0 '    0 开始点的坐标
        draw_beg = 1 '    1 开始点的记录号  应使用picture_beg+draw_beg=1个数据
        find_k = draw_beg

        ' The epoch datebeg is built from digits and parsed with CDate. The stock array, the pow
        ' day offsets and datenum all count days from it.
        Dim shrp As String = 1 & 9 & 9 & 0 & "/" & 1 & 2 & "/" & 1 & 8
        datebeg = CDate(shrp)


        shrp = 2 & 0 & 0 & 5 & "/" & 6 & "/" & 3 & 0
        datemid = CDate(shrp)

        tcode = tcode.ToLower
        ' mid_iii is the number of days from datebeg to datemid; record n of the day file lands on
        ' day mid_iii + n.
        mid_iii = DateDiff("d", datebeg, datemid)

        ' -999 marks a day with no data. Index 0 is not reset.
        For i = 1 To 11580
            stock(i).close = -999
        Next

        If System.IO.File.Exists(mypath & "\Data\new_data_free\" & tcode) Then
            Dim fs As New IO.FileStream(mypath & "\Data\new_data_free\" & tcode, IO.FileMode.Open, IO.FileAccess.Read)
            Dim rd As New IO.BinaryReader(fs)
            Dim fs1len As Long

            ' Records are 38 bytes: six Singles (24) plus Int16, Int32 and Int64 (14). A short
            ' last record counts when it holds the six Singles. Example: 100 bytes gives 3
            ' records, while 76 or 90 bytes gives 2.
            fs1len = (fs.Length + 14) \ 38


            k1 = 0
            For i = 1 To fs1len
                ' k1 advances for every record, empty or not, so a record's position alone fixes
                ' its calendar day.
                k1 += 1
                With rd
                    use_stock0.open = .ReadSingle
                    use_stock0.high = .ReadSingle
                    use_stock0.low = .ReadSingle
                    use_stock0.close = .ReadSingle
                    use_stock0.VOL = .ReadSingle
                    use_stock0.AMOUNT = .ReadSingle
                    ' The last record skips the 14 reserve bytes, so a file whose final record
                    ' lacks them is read without running past the end.
                    If i < fs1len Then
                        use_stock0.reserve1 = .ReadInt16
                        use_stock0.reserve2 = .ReadInt32
                        use_stock0.reserve3 = .ReadInt64
                    End If
                End With
                ' Records with close at or below 0.001 are non-trading days and are skipped. Days
                ' beyond u_期限 are dropped, so a zero u_期限 leaves stock empty.
                If use_stock0.close > 0.001 Then
                    i1 = mid_iii + k1
                    If u_期限 >= i1 Then
                        stock(i1) = use_stock0
                    End If

                End If

            Next
            rd.Close()
            fs.Close()
            aflag = True
        End If
        '=======1.获得数据============
        If aflag = True Then


            k1 = 0
            ' Compacts the calendar array into consecutive trading days, oldest first, recording
            ' each bar's date string and the calendar-to-trading map.
            For i = 1 To 11580
                If stock(i).close > 0.001 Then
                    k1 += 1


                    ' Adding i days to datebeg reverses the offset used when the bar was stored.
                    displaydate1(k1) = DateAdd("d", i, datebeg)

                    v_close(k1) = stock(i).close
                    v_open(k1) = stock(i).open
                    v_high(k1) = stock(i).high
                    v_low(k1) = stock(i).low
                    v_vol(k1) = stock(i).VOL
                    v_amount(k1) = stock(i).AMOUNT
                    datenum(i) = k1
                End If
            Next

            ' iii now holds the number of trading days, and everything below works over 1..iii.
            iii = k1
            v_close(0) = v_close(1)
            If iii >= 1 Then
                '==========2 得到复权价格 复权线 开始==============
                If t复权 = "复权" Then
                    ' ch is a per-day event table in which sg = 9999 means no event. A later pow
                    ' entry for the same day replaces an earlier one.
                    For i = 1 To 11580
                        ch(i).sg = 9999
                    Next
                    ' Only entries for this code with a positive day offset are used, and that
                    ' offset indexes ch directly.
                    For i = 1 To pow_iii
                        If tcode = pow(i).code.ToLower AndAlso pow(i).intdate > 0 Then
                            ch(pow(i).intdate) = pow(i)
                        End If
                    Next

                    ' Gathers the events in calendar order into the parallel arrays pss, psg, ppg,
                    ' pgj and pfh.
                    psn = 0
                    For i = 1 To 11580
                        If ch(i).sg < 9990 Then
                            psn += 1
                            pss(psn) = DateAdd("d", i, datebeg)
                            psg(psn) = ch(i).sg
                            ppg(psn) = ch(i).pg
                            pgj(psn) = ch(i).pgj
                            pfh(psn) = ch(i).fh
                        End If
                    Next

                    If psn > 0 Then

                        ' A factor of 1 means no adjustment on that day.
                        For i = 0 To iii
                            Q_p(i) = 1
                            Q_vol2(i) = 1
                        Next

                        For i1 = 1 To psn

                            datebeg_x = pss(i1)
                            ' Turns the event date back into a day offset, then into a trading-day
                            ' number through datenum. A result of 0 means the event day had no
                            ' bar.
                            d = datebeg_x.ToOADate() - datebeg.ToOADate()
                            If d >= 0 Then
                                i = datenum(d)
                                ' An event on a trading day sets that day's factor directly.
                                If i >= 1 And i <= iii Then
                                    ' Adjustment factor for one event. The previous close is
                                    ' turned into an ex-right reference price: subtract the
                                    ' dividend, add the rights-issue cost, then divide by the new
                                    ' share count. Example: prev 10, fh 0.1, sg 0.5, pg 0 gives
                                    ' (10 - 0.1) / 1.5 = 6.6, so Q_p = 10 / 6.6 ≈ 1.515 and Q_vol2
                                    ' = 1 / 1.5 ≈ 0.667.
                                    Q_p(i) = v_close(i - 1) / ((v_close(i - 1) - pfh(i1) + ppg(i1) * pgj(i1)) / (1.0# + psg(i1) + ppg(i1)))
                                    Q_vol2(i) = 1.0# / (1.0# + psg(i1) + ppg(i1))

                                Else


                                    ' An event on a non-trading day is applied to the first
                                    ' trading day after it, but only when it falls strictly
                                    ' between the first and last bar dates. Events outside that
                                    ' range are ignored.
                                    zdate3 = pss(i1)
                                    zdate = displaydate1(iii)
                                    zdate1 = displaydate1(1)
                                    If zdate3 < zdate And zdate3 > zdate1 Then
                                        For k = 1 To iii
                                            zdate = displaydate1(k)
                                            If zdate > zdate3 Then
                                                datebeg_x = displaydate1(k)
                                                i = datebeg_x.ToOADate() - datebeg.ToOADate()
                                                i = datenum(i)
                                                ' Pushing k past iii ends the search at the first
                                                ' later bar.
                                                k = iii + 10
                                            End If
                                        Next
                                        ' A factor still at 1 is set, and otherwise multiplied, so
                                        ' several events rolling onto the same bar combine.
                                        If Q_p(i) = 1 Then
                                            Q_p(i) = v_close(i - 1) / ((v_close(i - 1) - pfh(i1) + ppg(i1) * pgj(i1)) / (1.0# + psg(i1) + ppg(i1)))
                                            Q_vol2(i) = 1.0# / (1.0# + psg(i1) + ppg(i1))
                                        Else
                                            Q_p(i) = Q_p(i) * (v_close(i - 1) / ((v_close(i - 1) - pfh(i1) + ppg(i1) * pgj(i1)) / (1.0# + psg(i1) + ppg(i1))))
                                            Q_vol2(i) = Q_vol2(i) * 1.0# / (1.0# + psg(i1) + ppg(i1))
                                        End If
                                    End If

                                End If
                            End If
                        Next
                        ' Running product, so Q_p(i) covers every event up to day i. Q_p(0) and
                        ' Q_vol2(0) are 1 from the loop starting at 0, which keeps i = 1 valid.
                        For i = 1 To iii
                            Q_p(i) = Q_p(i) * Q_p(i - 1)
                            Q_vol2(i) = Q_vol2(i) * Q_vol2(i - 1)
                        Next
                        ' Keeps the unadjusted latest close before any scaling.
                        xj = v_close(iii)

                        For i = 1 To iii
                            v_open(i) = v_open(i) * Q_p(i)
                            v_high(i) = v_high(i) * Q_p(i)
                            v_low(i) = v_low(i) * Q_p(i)
                            v_close(i) = v_close(i) * Q_p(i)
                            ' The Q_vol2(i) / Q_vol2(iii) ratio leaves the newest volume unchanged and
                            ' scales earlier volumes up. Example: Q_vol2 1 before an event and 0.667
                            ' after it, so the earlier bars are multiplied by 1.5. Amount is left
                            ' as is.
                            v_vol(i) = v_vol(i) * Q_vol2(i) / Q_vol2(iii)

                        Next

                        ' Rescales so the latest close equals its original value, a forward
                        ' adjustment. Example with one event of factor 1.515: a latest close of 8
                        ' becomes 12.12 and xj = 8 / 12.12 ≈ 0.66. A pre-event close of 10 then
                        ' ends at 6.6, and the latest close ends at 8. Volume is not rescaled
                        ' here.
                        xj = xj / v_close(iii)
                        For i = 1 To iii
                            v_open(i) = v_open(i) * xj
                            v_high(i) = v_high(i) * xj
                            v_low(i) = v_low(i) * xj
                            v_close(i) = v_close(i) * xj

                        Next
                    End If
                End If

                ' Weekly mode fills the public arrays newest-first and calls get_week_position.
                ' With more than one bar, it copies the weekly arrays back into the local series
                ' in reverse index order and sets iii to week_iii.
                If t周期 = "周" Then

                    For i = 1 To iii
                        k = iii - i + 1
                        stockdate(i) = displaydate1(k)
                        price(i) = v_close(k)
                        price_open(i) = v_open(k)
                        price_high(i) = v_high(k)
                        price_low(i) = v_low(k)
                        vol2(i) = v_vol(k)
                        vol3(i) = v_amount(k)
                    Next
                    Call get_week_position()
                    If iii > 1 Then


                        For i = 1 To week_iii
                            k = week_iii - i + 1
                            displaydate1(i) = week_date(k)

                            v_open(i) = week_price_open(k)
                            v_high(i) = week_price_high(k)
                            v_low(i) = week_price_low(k)
                            v_close(i) = week_price(k)
                            v_vol(i) = week_vol2(k)
                            v_amount(i) = week_vol3(k)
                        Next
                        iii = week_iii

                    End If
                ElseIf t周期 = "月" Then
                    For i = 1 To iii
                        k = iii - i + 1
                        stockdate(i) = displaydate1(k)
                        price(i) = v_close(k)
                        price_open(i) = v_open(k)
                        price_high(i) = v_high(k)
                        price_low(i) = v_low(k)
                        vol2(i) = v_vol(k)
                        vol3(i) = v_amount(k)
                    Next
                    Call get_month_position()
                    If iii > 1 Then

                        For i = 1 To month_iii
                            k = month_iii - i + 1
                            displaydate1(i) = month_date(k)

                            v_open(i) = month_price_open(k)
                            v_high(i) = month_price_high(k)
                            v_low(i) = month_price_low(k)
                            v_close(i) = month_price(k)
                            v_vol(i) = month_vol2(k)
                            v_amount(i) = month_vol3(k)
                        Next

                        iii = month_iii
                    End If

                End If
                ' Index 0 is refreshed because adjustment or regrouping may have changed the first
                ' close.
                v_close(0) = v_close(1)
                ' Publishes the bars newest-first, so index 1 is the latest bar. Each bar is also
                ' written back into stock at its calendar offset, which keeps stock in step with
                ' the adjusted or regrouped values.
                For i = 1 To iii
                    k = iii - i + 1

                    stockdate(i) = displaydate1(k)
                    price(i) = v_close(k)
                    price_open(i) = v_open(k)
                    price_high(i) = v_high(k)
                    price_low(i) = v_low(k)
                    vol2(i) = v_vol(k)
                    vol3(i) = v_amount(k)

                    ' The date string converts implicitly back to a DateTime so the day offset can
                    ' be recovered.
                    datebeg_x = stockdate(i)
                    d = datebeg_x.ToOADate() - datebeg.ToOADate() '获得日期的数轴距离
                    stock(d).close = price(i)
                    stock(d).high = price_high(i)
                    stock(d).low = price_low(i)
                    stock(d).open = price_open(i)
                    stock(d).VOL = vol2(i)
                    stock(d).AMOUNT = vol3(i)
                Next
                ' zavenge_all runs on the published arrays. The 买卖K线 indicator is recomputed only
                ' outside automatic stock selection, once for each lower pane that shows it.
                zavenge_all()

                If 自动选股状态 = False Then

                    Select Case pic2_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select
                    Select Case pic3_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select

                End If
            End If
        End If
    End Sub

    Public NetAddress(20), WrongInfo(20) As String
    Public x_总股本 As Double
    Public x_实际流通股 As Double
    Public n_季度 As Integer '季度
    Public n_总季度 As Integer '季度
    Public pjsyl_保存 As Double
    Public ralvador_交易日格式数组(11580) As ralvador_交易日格式数组_type
    Public ralvador_自然日对应交易日老数组_i(11580) As Long
    ''' <summary>
    ''' General scratch slots; zqhse writes ms(1) and mi(1).
    ''' </summary>
    Public mi(50) As Long
    Public mx(50) As Double
    Public ms(50) As String
    Public Help_n As Integer
    Public 关闭所有程序_n As Boolean
    Public ralnelin_先知地带(11580) As Integer
    Public ralnelin_股指期货量化策略交易系统日K(11580) As Integer
    Public mima(30) As mima_type
    Public mima_insert(100) As mima_insert_type
    Public new_jm_k(30) As Long
    Public new_jm_kx(30) As Double
    Public da(11580), ralvador_price(11580), z_quanzhong(11580) As Single
    Public zghz_10days(11580) As Double
    Public sname(11580) As sname_type
    Public baseinfo(120), baseinfo_1(120) As baseinfo_type '季度财务数据
    Public 排序前_str(36000), 排序后_str(36000) As String
    ''' <summary>
    ''' Ex-rights events for all stocks; the loader scans only 1..pow_iii.
    ''' </summary>
    Public pow(98000) As dsc_pow_type
    Public codelist(20000) As dsc_codelist_type
    ''' <summary>
    ''' Bars indexed by calendar-day offset from datebeg. A close at or below 0.001, including the
    ''' -999 marker, means no bar.
    ''' </summary>
    Public stock(11580) As use_stockdata
    Public zqh_买卖K线(11580) As z买卖K线
    ''' <summary>
    ''' Chart series filled newest-first by the loader, index 1 being the latest bar; stockdate
    ''' holds dates as strings.
    ''' </summary>
    Public stockdate(11580) As String, price_open(11580), price_high(11580), price_low(11580), vol2(11580), vol3(11580), price(11580) As Double
    ''' <summary>
    ''' Weekly series read back by the loader over 1..week_iii after get_week_position.
    ''' </summary>
    Public week_price(11580), week_price_open(11580), week_price_high(11580), week_price_low(11580), week_vol2(11580), week_vol3(11580) As Double
    Public week_date(11580) As String
    Public week_position(11580) As Integer  '周集合标记位置
    Public week_day_i(11580), day_week_i(11580) As Integer
    Public week_i_price(11580), week_i_price_open(11580), week_i_price_high(11580), week_i_price_low(11580), week_i_vol2(11580), week_i_vol3(11580) As Double
    Public week_i_date(11580) As String
    Public kdj_k(11580), kdj_d(11580), kdj_j(11580), week_kdj_k(11580), week_kdj_d(11580), week_kdj_j(11580) As Double
    Public month_position(11580) As Integer  '月集合标记位置
    Public month_day_i(11580), day_month_i(11580) As Integer
    ''' <summary>
    ''' Monthly series read back by the loader over 1..month_iii after get_month_position.
    ''' </summary>
    Public month_price(11580), month_price_open(11580), month_price_high(11580), month_price_low(11580), month_vol2(11580), month_vol3(11580) As Double
    Public month_date(11580) As String
    Public month_i_price(11580), month_i_price_open(11580), month_i_price_high(11580), month_i_price_low(11580), month_i_vol2(11580), month_i_vol3(11580) As Double
    Public month_i_date(11580) As String
    Public vol_5days(11580), vol_10days(11580), vol_30days(11580), price_5days(11580), price_10days(11580), price_30days(11580), price_60days(11580), price_120days(11580), price_250days(11580) As Double
    Public code_data(390000) As 解密文件格式
    Public logout(3900) As logout_type '用户记录
    Public ema_x(11580), ema_0(11580), ema_18(11580), ema_30(11580), ema_20(11580), ema_120(11580) As Double '用于平均线 如180平均线
    Public metadata_buy(11580), metadata_sale(11580), install_metadata_buy(11580), install_metadata_sale(11580) As Single

    Public install_data As install_stockdata
    ''' <summary>
    ''' Single buffer reused for each record read from the day file.
    ''' </summary>
    Public use_stock0 As use_stockdata
    Public 缺省_各自(20) As Double
    Public c_缺省序列号字符(20) As Long
    Public 是否是正式用户, 想初始安装5天数据, 数安5出错 As Boolean
    Public 密码正确取得 As Boolean
    Public 是否安装过5天收盘数据 As Boolean
    Public 是否找到并安装过密码 As Boolean
    Public 是否安装过新数据 As Boolean
    Public 是否需要新的除权切割 As Boolean
    Public 显示图标 As Boolean
    Public free_porgram As Boolean
    Public 退出整个程序 As Boolean
    Public 数据安装过 As Boolean
    Public LeftRightKeyPress As Boolean
    Public 按钮_密码远程安装 As Boolean
    Public 密码二进制全文 As String
    Public 缺省数据记录计算用 As String
    Public 缺省数据记录用户对应标识 As String
    ''' <summary>
    ''' zqhse stores the raw disk-serial length in sjxc. u_期限 is the highest day offset the loader
    ''' will store.
    ''' </summary>
    Public sjxc, uui, u_期限, sjyxq As Integer
    Public err001 As Integer
    Public year_rar_文件号 As Integer
    Public year_rar_转存到电脑里暂用名 As String
    Public jet_初始安装 As Boolean
    Public jet_xj, user_期限内 As Boolean
    Public aea03_1_run As Boolean
    Public week_rar_文件号, mon_rar_文件号 As Integer
    Public week_rar_转存到电脑里暂用名, mon_rar_转存到电脑里暂用名 As String
    Public ps_tx, 保密md5_硬盘序列号, 公开md5_硬盘序列号 As String
    Public fileyear_n As Integer
    Public code_iii As Integer
    Public quesheng_byte_iii As Long
    Public quesheng_byte As Byte()
    Public gust_ut As DateTime
    ''' <summary>
    ''' iii is the current bar count, and mid_iii the day offset just before the day file's first
    ''' record. week_iii and month_iii are the counts after regrouping.
    ''' </summary>
    Public iii, mid_iii, week_iii, month_iii As Integer
    Public Datenewest_i As Integer
    Public logout_iii, ruledisplay_n As Integer
    Public 显示免责条款, 首次加载程序 As Boolean, curve_iii As Integer
    Public codelist_iii, pow_iii As Integer
    ''' <summary>
    ''' se99, se39 and seopen hold the identity strings built by zqhse.
    ''' </summary>
    Public se99, se39, seopen, download_error, findstock_command, fq_开关, zq_开关, code_name As String
    Public str标题, version_number As String
    Public mypath, help_index, stockcode, data_end_i, memory_command As String
    Public dsc_closedata As dsc_closedata_type
    Public dsc_pow As dsc_pow_type
    Public dsc_jmpoint As 加密点格式
    Public XLine As XLine_坐标横线_type
    Public Line1MouseDown, Line2MouseDown As Boolean
    Public OldLine1Top, OldLine2Top As Integer
    Public findstock_command_n As Integer
    ''' <summary>
    ''' When True, the loader skips the per-pane indicator recompute.
    ''' </summary>
    Public 自动选股状态 As Boolean
    Public pic1_indexname, pic2_indexname, pic3_indexname As String
    Public FindpriceLine_y1, FindpriceLine_y2, FindpriceLine_x As Integer
    Public index_区域, index_区域_control As Integer
    Public ka, find_days, find_days1, find_days2, find_days3, find_days4, find_days5, find_days6, find_days7, find_days8, find_days9, find_days10 As Integer

    Public find_k_擦除 As Integer

    Public snameiii, snamei As Integer

    Public zcommand, 换行符 As String
    Public MouseRightClick As Boolean
    Public get_snamei_on As Integer
    Public FindPriceState As Boolean 'false :no find price
    Public i_left_查价格重画, i_right_查价格重画 As Integer
    Public first_input As Integer '速度开关 第一次打开，就不用速度移动了！
    Public view_i As Integer
    ''' <summary>
    ''' picture_beg and draw_beg are reset by each load so drawing starts from the first record.
    ''' </summary>
    Public picture_beg As Integer
    Public picture_step As Integer
    Public picture_b As Integer
    Public draw_beg As Integer
    Public draw_end As Integer
    Public price_viewmax, price_viewmin As Double
    ''' <summary>
    ''' Set to draw_beg at the start of every load.
    ''' </summary>
    Public find_k As Long
    Public 排序_iii As Integer

    Public picture_move_Dblick As Long
    Public position_mouse_x, position_mouse_y As Double
    ''' <summary>
    ''' datebeg is the epoch for every day offset, and datemid fixes where the day file starts;
    ''' datebeg_x is scratch for the loader.
    ''' </summary>
    Public datebeg_x, datebeg, datemid As DateTime
    ''' <summary>
    ''' view_x is the width that the grid lines span.
    ''' </summary>
    Public display_x, display_y, view_x, view_y As Integer
    Public display_x_k, display_y_k As Double

    Public mima_time1 As mima_time_type, mima_time2 As mima_time_type, mima_time3 As mima_time_type
    Public k_恢复性重画 As Double
    Public n_移动K线速率 As Integer
    Public price_view_high As Double
    Public Pic1_DrawKline_high As Double '//窗口高度，最高点然后判断价格最大值
    Public x00, y00 As Integer
    Public Pic1_DrawKline_high_Mod_Price_k As Double
End Module
