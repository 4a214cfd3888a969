Imports System.Reflection

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' What the tests of both parts share: the program's folder with the sample data installed through
''' Form数据安装, u_期限 set as a licensed user's would be, Form1 shown, and keys and mouse buttons
''' raised on its controls as Windows Forms raises them.
''' </summary>
Public Module 测试助手
    Public 样本已安装 As Boolean

    Public ReadOnly Property 窗体 As Form1
        Get
            Return Global.bradario.My.MyProject.Forms.Form1
        End Get
    End Property

    Public Sub 安装样本()
        If 样本已安装 Then Return
        mypath = IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location)
        清除数据()
        Dim f As String = mypath & "\sample.dat"
        生成收盘数据(f, 5000, 11570)
        Global.bradario.My.MyProject.Forms.Form数据安装.数据安装(f)
        get_codelist()
        u_期限 = 11580
        样本已安装 = True
    End Sub

    Public Sub 清除数据()
        For Each d As String In {"\Data\new_data_free", "\Data\old_data"}
            If IO.Directory.Exists(mypath & d) Then IO.Directory.Delete(mypath & d, True)
        Next
        IO.File.Delete(mypath & "\Data\MetaData\jet.ralnelin")
    End Sub

    ''' <summary>Form1 on the main page, with the start's step and panels.</summary>
    Public Sub 打开主页()
        安装样本()
        If Not 窗体.Visible Then 窗体.Show()
        jet_10000_beginset6()
        jet_10000_beginset8()
        返回上一主页()
        Application.DoEvents()
    End Sub

    Public Sub 引发(ByVal c As Control, ByVal 事件 As String, ByVal e As EventArgs)
        GetType(Control).GetMethod("On" & 事件, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Public Sub 按键(ByVal k As Keys)
        引发(窗体, "KeyDown", New KeyEventArgs(k))
        引发(窗体, "KeyUp", New KeyEventArgs(k))
    End Sub

    Public Sub 输入(ByVal text As String)
        窗体.Text_InputCode.Text = text
        按键(Keys.Enter)
    End Sub

    Public Function 画面(ByVal c As Control) As Bitmap
        画面 = New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(画面, New Rectangle(0, 0, c.Width, c.Height))
    End Function

    ''' <summary>How many pixels in rows y1 to y2 have one of the colours.</summary>
    Public Function 点数(ByVal bmp As Bitmap, ByVal y1 As Integer, ByVal y2 As Integer, ByVal ParamArray 颜色() As Color) As Integer
        Dim x, y As Integer
        For y = Math.Max(y1, 0) To Math.Min(y2, bmp.Height - 1)
            For x = 0 To bmp.Width - 1
                If Array.Exists(颜色, Function(c) c.ToArgb() = bmp.GetPixel(x, y).ToArgb()) Then 点数 += 1
            Next
        Next
    End Function
End Module
