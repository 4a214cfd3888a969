Public Class Form数据安装

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            数据安装(OpenFileDialog1.FileName)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Installs a close-data file with install_closedata, then writes the marker forzsh_beg waits
    ''' for: Data\MetaData\jet.ralnelin holding the code and the newest installed day. forzsh_beg
    ''' ends its loop once the marker is there, so the metadata is read here, by get_jmpoint.
    ''' </summary>
    Public Sub 数据安装(ByVal tinstall_filename As String)
        IO.Directory.CreateDirectory(mypath & "\Data\new_data_free")
        IO.Directory.CreateDirectory(mypath & "\Data\old_data")
        install_closedata(tinstall_filename)
        get_Datenewest_i()

        FileOpen(9, mypath & "\Data\MetaData\jet.ralnelin", OpenMode.Output)
        PrintLine(9, "sh1a0001," & Datenewest_i)
        FileClose(9)
        get_jmpoint()
    End Sub
End Class
