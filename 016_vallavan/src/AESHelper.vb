' Hashes text with MD5 into raw bytes or lowercase hex, and joins the physical addresses of active
' network adapters with "|". MD55 formats the digest from encryptData, while GetAllMacAddresses
' reads the adapters directly and shares no state with the hashing.
Imports System.Text
Public Module AESHelper
	Public Enum TRANGTHAI
		CHUA_DANGNHAP
		HETHAN_SUDUNG
		TAIKHOAN_DANG_DANGNHAP_MAYKHAC
		TAIKHOAN_CHUA_ACTIVE
		OK
	End Enum
	Public Function encryptData(ByVal data As [String]) As Byte()
		Dim md5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider()
		Dim encryptedBytes As Byte()
		Dim coder As New System.Text.UTF8Encoding
		' The text is encoded as UTF-8 before hashing, so the result is always a 16-byte digest.
		encryptedBytes = md5Hasher.ComputeHash(coder.GetBytes(data))
		Return encryptedBytes
	End Function
	Public Function MD55(data As String) As String
		' BitConverter yields "AB-CD-…", so removing dashes and lowering gives 32 hex characters.
		Return BitConverter.ToString(encryptData(data)).Replace("-", "").ToLower
	End Function
	Public Function GetAllMacAddresses() As String
		Dim macAddresses As New StringBuilder()
		Dim nics As System.Net.NetworkInformation.NetworkInterface() =
		System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
		For Each adapter As System.Net.NetworkInformation.NetworkInterface In nics
			' Only adapters that are up are used.
			If adapter.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up AndAlso
			adapter.GetPhysicalAddress() IsNot Nothing Then

				' Nếu tìm thấy Vmware thì bỏ qua
				If adapter.GetPhysicalAddress().ToString.Contains("005056C00001") Or adapter.GetPhysicalAddress().ToString.Contains("005056C00008") Then
					Continue For
				End If
				' "= Not True" means the address must not contain fourteen zeros.
				If adapter.GetPhysicalAddress().ToString.Contains("00000000000000") = Not True And
					Not String.IsNullOrEmpty(adapter.GetPhysicalAddress().ToString) Then
					macAddresses.Append(adapter.GetPhysicalAddress().ToString())

					macAddresses.Append("|")
				End If


			End If
		Next
		If macAddresses.Length > 0 Then
			' Drops the trailing separator, so "A|B|" becomes "A|B"; it is skipped when nothing
			' was added.
			macAddresses.Length -= 1
		End If

		Return macAddresses.ToString()
	End Function

End Module
