''' <summary>
''' Declares the form class; this declaration adds no members or event handlers.
''' </summary>
Public Class Form当前电脑用户使用截止期

End Class
