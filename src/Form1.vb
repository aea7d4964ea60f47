Public Class Form1
    Inherits System.Windows.Forms.Form

    ' 1 is the demo edition: Convert keeps a screen's first five objects. The program holds no
    ' way to register, so nothing sets it otherwise.
    Public edmocos As Integer = 1

End Class
