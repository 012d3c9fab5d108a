''' <summary>
''' A serializable license record; each new instance gets a fresh GUID string as its ID.
''' </summary>
<Serializable()>
Public Class ItemLicense
    Property ID As String = Guid.NewGuid.ToString
    Property SERIAL_KEY As String
    Property HDD As String
    Property PCNAME As String
    Property CREATED_DATE As DateTime
End Class
