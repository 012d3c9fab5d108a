''' <summary>
''' Result of a licence check: whether it passed, and the licence record found, if any.
''' </summary>
Public Class LicenseStatus
    Public Property IsValid As Boolean
    Public Property License As ItemLicense
End Class
