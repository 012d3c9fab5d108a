Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

''' <summary>
''' Helper class để gọi API server phía PHP
''' Có backup server tự động switch
''' </summary>
Public Class APIHelper
    ' API Base URL - Server chính
    Private Const BaseUrl As String = "http://admin.vendor.example/api"

    ' API Base URL - Server backup
    Private Const BackupUrl As String = "http://api2.vendor.example:8081/api"

    ' Biến lưu server hiện tại đang dùng
    Public Shared LastServerUsed As String = ""

    ''' <summary>
    ''' Deserialize JSON thành object
    ''' </summary>
    Public Shared Function Deserialize(Of T)(jsonData As String) As T
        Return JsonConvert.DeserializeObject(Of T)(jsonData)
    End Function

    ''' <summary>
    ''' Serialize object thành JSON
    ''' </summary>
    Public Shared Function Serialize(Of T)(obj As T) As String
        Return JsonConvert.SerializeObject(obj)
    End Function

    ''' <summary>
    ''' Gửi POST request với FormData
    ''' </summary>
    Public Shared Function SendPostRequest(Of T)(endpoint As String, data As Object) As T
        Dim url As String = BaseUrl & endpoint

        ' Tạo Web Request
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"

        ' Serialize data và convert thành form data
        Dim jsonData As String = APIHelper.Serialize(data)
        Dim postData As String = BuildQueryString(jsonData)

        ' Gửi request
        Using requestStream As Stream = request.GetRequestStream()
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
            requestStream.Write(byteArray, 0, byteArray.Length)
        End Using

        ' Nhận response
        Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Using responseStream As Stream = response.GetResponseStream()
                Using reader As New StreamReader(responseStream)
                    Dim responseData As String = reader.ReadToEnd()
                    Return APIHelper.Deserialize(Of T)(responseData)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gửi POST request với Server Backup
    ''' Tự động switch sang server backup nếu server chính fail
    ''' </summary>
    Public Shared Function SendPostRequestWithFallback(Of T)(endpoint As String, data As Object) As T
        Try
            ' Thử gọi server chính trước
            LastServerUsed = "Server 1 (Chính): http://admin.vendor.example/api"
            Dim result As T = SendPostRequest(Of T)(endpoint, data)
            Return result

        Catch ex As Exception
            ' Server chính fail, thử gọi server backup
            Try
                LastServerUsed = "Server 2 (Backup): http://api2.vendor.example:8081/api"

                Dim url As String = BackupUrl & endpoint

                ' Tạo Web Request
                Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                request.Timeout = 10000 ' 10 seconds timeout

                ' Serialize data và convert thành form data
                Dim jsonData As String = APIHelper.Serialize(data)
                Dim postData As String = BuildQueryString(jsonData)

                ' Gửi request
                Using requestStream As Stream = request.GetRequestStream()
                    Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
                    requestStream.Write(byteArray, 0, byteArray.Length)
                End Using

                ' Nhận response
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Using responseStream As Stream = response.GetResponseStream()
                        Using reader As New StreamReader(responseStream)
                            Dim responseData As String = reader.ReadToEnd()
                            Return APIHelper.Deserialize(Of T)(responseData)
                        End Using
                    End Using
                End Using

            Catch ex2 As Exception
                ' Cả 2 server đều fail
                LastServerUsed = "Cả 2 server đều FAIL"
                Throw New Exception("Không thể kết nối đến server bản quyền.")
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Build query string từ JSON data
    ''' </summary>
    Private Shared Function BuildQueryString(jsonData As String) As String
        Dim dataObj = JsonConvert.DeserializeObject(jsonData)
        Dim dataDict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(jsonData)

        Dim sb As New StringBuilder()
        For Each kvp In dataDict
            Dim key = Uri.EscapeDataString(kvp.Key)
            Dim value = Uri.EscapeDataString(Convert.ToString(kvp.Value))
            sb.AppendFormat("{0}={1}&", key, value)
        Next

        ' Remove trailing &
        If sb.Length > 0 Then
            sb.Remove(sb.Length - 1, 1)
        End If

        Return sb.ToString()
    End Function

End Class
