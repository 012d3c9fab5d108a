Namespace Mat_Bang_Dam
Partial Public Class TaoMBWPF

End Class
End Namespace
