Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "System Attribute"
#End Region

End Class
