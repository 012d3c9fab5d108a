Partial Class Main_MongDon
    Inherits System.Windows.Forms.Form

End Class
