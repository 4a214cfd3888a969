''' <summary>
''' 002's main form: it shows this computer's serial, runs the start-up and opens Form1. Closing
''' Form1 closes it, and with it the program.
''' </summary>
Public Class FormSerial

    Private Sub FormSerial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        zqhse()
        Me.TextBox1.Text = se39
        系统启动()
        Form1.Show()
    End Sub
End Class
