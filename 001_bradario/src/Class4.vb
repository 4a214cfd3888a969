''' <summary>
''' The type of Form1.aea01. No code calls a member of it, so it holds none.
''' </summary>
Public Class Class4
End Class
