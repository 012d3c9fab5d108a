''' <summary>
''' Holds one license record: a new GUID ID per instance, serial key, disk fingerprint, machine name
''' and creation time.
''' </summary>
<Serializable()>
Public Class ItemLicense
    Public Sub New()
        Me.ID = Guid.NewGuid.ToString
    End Sub
    Public Property ID As String
    Public Property SERIAL_KEY As String
    Public Property HDD As String
    Public Property PCNAME As String
    Public Property CREATED_DATE As Date
End Class
Public Class LicenseStatus
    Public Property IsValid As Boolean
    Public Property License As ItemLicense
End Class
