Public Class Form大规模扫描地址表

    ''' <summary>
    ''' One line per code-list entry: its code, its name and the path of its data file.
    ''' </summary>
    Private Sub Form大规模扫描地址表_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Me.TextBox1.Text = ""
        For i = 1 To codelist_iii
            Me.TextBox1.Text = Me.TextBox1.Text & codelist(i).code & "  " & codelist(i).name & "  " & mypath & "\Data\new_data_free\" & codelist(i).code & 换行符
        Next
    End Sub
End Class
