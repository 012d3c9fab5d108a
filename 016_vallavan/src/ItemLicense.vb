''' <summary>
''' Serializable license record tying a serial key to machine details.
''' </summary>
<Serializable()> _
Public Class ItemLicense
	''' <summary>
	''' Each new instance gets a fresh GUID string.
	''' </summary>
	Public Property ID As String = Guid.NewGuid.ToString

	Public Property SERIAL_KEY As String
	Public Property HDD As String
	Public Property PCNAME As String
	Public Property CREATED_DATE As DateTime
End Class
