' Handles WebView2 navigation completion: on success it reports whether the THREE global loaded,
' waits two seconds, and sends the 3D model itself if the page has not yet flagged readiness; on
' failure it shows the HTTP status and data path.
Imports System.IO
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    Private Async Sub OnNavCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs)
        If e.IsSuccess Then
            SetStatus("Page loaded OK — chờ JS ready...")
            ' Check xem THREE đã load chưa
            Dim check = Await webView3D.ExecuteScriptAsync(
            "typeof THREE !== 'undefined' ? 'THREE_OK' : 'THREE_MISSING'")
            SetStatus($"THREE check: {check}")

            ' JS gửi ready trong vài giây — đợi hay fallback tự gửi
            Await Task.Delay(2000)
            ' If the ready flag was set during the delay, nothing is sent from here.
            If Not _webReady Then
                SetStatus("Fallback: tự gửi model (JS chưa gửi ready)")
                _webReady = True
                Send3DModel(False)
            End If
        Else
            SetStatus($"Nav lỗi — HttpStatus={e.HttpStatusCode} | Path={_dataPath}")
        End If
    End Sub

End Class
