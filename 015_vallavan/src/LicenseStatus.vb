''' <summary>
''' Holds the result of a license check: a validity flag, a message and the license.
''' </summary>
Public Class LicenseStatus
    Public Property IsValid As Boolean
    Public Property Message As String
    Public Property License As ItemLicense
End Class
