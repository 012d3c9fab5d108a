Imports System.Text
Imports System.IO

Public Module Constants
    ''' <summary>
    ''' TÊN ỨNG DỤNG
    ''' </summary>
    Public APP_NAME As String = "SXCAD"
    ''' <summary>
    ''' ĐƯỜNG LƯU FILE CẤU HÌNH
    ''' </summary>
    Public Path_Store As String = Path.GetTempPath & "8Vq6CAlpS5BlXuyFcB9A7pPZMMDvH\" & APP_NAME & "\"
    ''' <summary>
    ''' ĐƯỜNG LƯU FILE CẤU HÌNH BẢN QUYỀN
    ''' </summary>
    Public Path_File_Store As String = Path.GetTempPath & "\8Vq6CAlpS5BlXuyFcB9A7pPZMMDvH\" & APP_NAME & "\usb.temp"
    Public PCNAME As String = My.Computer.Name
    Public statusThoiHanSuDung As String
    Public ISREGISTER As Object = False
    Public username As String
    Public ISLOGINDED As Boolean = False
    Public RuntimeVerificationToken As String = "" ' Token session hiện tại
    Public SoNgayConLai As Integer = -1

    Public Function IsValidEmailFormat(ByVal s As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(s, "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$")
    End Function
End Module
