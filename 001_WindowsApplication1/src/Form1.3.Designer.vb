Partial Class Form1
    Inherits System.Windows.Forms.Form

End Class
