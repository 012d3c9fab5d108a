' Wraps calls to a single licensing endpoint. Each public helper packs its fields into a
' dictionary and passes an action name to SendRequest, which POSTs them over TLS 1.2 and
' deserializes the JSON reply into the requested type. Any network or parsing failure comes back
' as Nothing, so callers must check for Nothing instead of catching exceptions.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Public Class LicenseAPIHelper
    Private Const API_URL As String = "https://licensing.example/dangky/api.php"

    Public Shared Function SendRequest(Of T)(ByVal action As String, ByVal params As Dictionary(Of String, String)) As T
        Try
            ' This sets a process-wide value on every call, so it also affects other requests made
            ' in the same process.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' The action travels in the query string, while the parameters go in the form-encoded
            ' body.
            Dim url As String = API_URL & "?action=" & action
            Dim postData As New StringBuilder()

            If params IsNot Nothing Then
                For Each kvp In params
                    ' Adds a separator before every pair except the first, so {email="a b"}
                    ' becomes email=a%20b; Nothing params give an empty body.
                    If postData.Length > 0 Then postData.Append("&")
                    postData.Append(Uri.EscapeDataString(kvp.Key))
                    postData.Append("=")
                    postData.Append(Uri.EscapeDataString(kvp.Value))
                Next
            End If

            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            ' The timeout is in milliseconds (15 seconds); when it expires a WebException is
            ' raised, which returns Nothing.
            request.Timeout = 15000
            request.UserAgent = "sxCAD-Desktop/1.0"

            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData.ToString())
            ' The length is the UTF-8 byte count, not the character count, so non-ASCII values are
            ' sized correctly.
            request.ContentLength = byteArray.Length

            Using dataStream As Stream = request.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
            End Using

            Using response As HttpWebResponse = request.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                    Dim responseFromServer As String = reader.ReadToEnd()
                    Return JsonConvert.DeserializeObject(Of T)(responseFromServer)
                End Using
            End Using
        Catch ex As WebException
            ' GetResponse also throws WebException for non-success HTTP status codes, so those end
            ' here as Nothing.
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function GetPricing() As PricingResponse
        Return SendRequest(Of PricingResponse)("get_pricing", Nothing)
    End Function

    Public Shared Function CreateOrder(ByVal email As String, ByVal appName As String, ByVal pricingId As Integer) As OrderResponse
        Dim p As New Dictionary(Of String, String)
        p.Add("email", email)
        p.Add("app_name", appName)
        p.Add("pricing_id", pricingId.ToString())
        Return SendRequest(Of OrderResponse)("create_order", p)
    End Function

    Public Shared Function CheckOrder(ByVal orderCode As String) As CheckOrderResponse
        Dim p As New Dictionary(Of String, String)
        p.Add("order_code", orderCode)
        Return SendRequest(Of CheckOrderResponse)("check_order", p)
    End Function
End Class
