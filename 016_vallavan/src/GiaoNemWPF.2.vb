Partial Public Class GiaoNemWPF

End Class
