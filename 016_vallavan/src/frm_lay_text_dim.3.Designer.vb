Partial Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

End Class
