Partial Class main_thang
    Inherits System.Windows.Forms.Form

End Class
