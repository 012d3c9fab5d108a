''' <summary>
''' Plain data holder; starts not valid with empty strings until a caller assigns values.
''' </summary>
Public Class LicenseResult
    Public Property IsValid As Boolean = False
    Public Property Message As String = ""
    ''' <summary>
    ''' With no initializer, this stays DateTime.MinValue unless set.
    ''' </summary>
    Public Property ExpirationDate As DateTime
    Public Property Token As String = ""
    Public Property LicenseData As ItemLicense
End Class
