<Serializable()> _
Public Class ItemLicense 'dinh nghia 1 pc : pcname, serialkey, hdd
    Public Property ID As String = Guid.NewGuid.ToString
    Public Property SERIAL_KEY As String
    Public Property HDD As String
    Public Property PCNAME As String
    Public Property CREATED_DATE As DateTime

End Class
