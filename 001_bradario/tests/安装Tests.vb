<TestFixture>
Public Class 安装Tests

    Private Function 记录收盘(ByVal 文件 As String, ByVal k As Integer) As Single
        Dim b() As Byte = IO.File.ReadAllBytes(mypath & 文件)
        Return BitConverter.ToSingle(b, (k - 1) * 38 + 12)
    End Function

    ''' <summary>
    ''' An install file goes through Form数据安装: days after 2005-06-30 into new_data_free, older
    ''' ones into old_data, buy and sale into metadata.txt, nothing after the closing record, and the
    ''' marker with the newest day, after which the start-up check goes on and the chart loads. A
    ''' file with only the closing record installs no bars and leaves the bar files as they were.
    ''' </summary>
    <Test>
    Public Sub 安装文件写入数据和标记()
        mypath = IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location)
        Dim f As String = mypath & "\install.dat"
        Dim w As New IO.BinaryWriter(IO.File.Create(f))
        写收盘记录(w, 5300, 10, 12, 9, 11, 100, 1000, 500, 250)
        写收盘记录(w, 11000, 20, 23, 19, 22, 200, 2000, 900, 125)
        写收盘记录(w, 0, 0, 0, 0, -1000, 0, 0, 0, 0)
        写收盘记录(w, 11001, 30, 33, 29, 32, 300, 3000, 100, 100)
        w.Close()
        清除数据()
        样本已安装 = False

        Global.bradario.My.MyProject.Forms.Form数据安装.数据安装(f)

        Assert.That(记录收盘("\Data\new_data_free\sh1a0001", 11000 - 5308), Iz.EqualTo(22))
        Assert.That(New IO.FileInfo(mypath & "\Data\new_data_free\sh1a0001").Length, Iz.EqualTo((11000 - 5308) * 38))
        Assert.That(记录收盘("\Data\old_data\sh1a0001", 5308 - 5300 + 1), Iz.EqualTo(11))
        Assert.That(IO.File.ReadAllLines(mypath & "\Data\new_data_free\metadata.txt"), Iz.EqualTo({"5300,0.5,0.25", "11000,0.9,0.125"}))
        Assert.That(IO.File.ReadAllText(mypath & "\Data\MetaData\jet.ralnelin"), Does.StartWith("sh1a0001,11000"))

        Assert.That(metadata_buy(11000), Iz.EqualTo(0.9F))
        Datenewest_i = 0
        forzsh_beg()
        Assert.That(Datenewest_i, Iz.EqualTo(11000))
        u_期限 = 11580
        Data_Initialize("sh1a0001", "复权", "日")
        Assert.That(iii, Iz.EqualTo(2))
        Assert.That(price(1), Iz.EqualTo(22))
        Assert.That(price_open(2), Iz.EqualTo(10))

        w = New IO.BinaryWriter(IO.File.Create(f))
        写收盘记录(w, 0, 0, 0, 0, -1000, 0, 0, 0, 0)
        w.Close()
        Global.bradario.My.MyProject.Forms.Form数据安装.数据安装(f)
        Assert.That(记录收盘("\Data\new_data_free\sh1a0001", 11000 - 5308), Iz.EqualTo(22))
    End Sub
End Class
