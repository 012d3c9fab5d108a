Imports System.IO

Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading.Tasks

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

#Region "Init Web — Khởi tạo WebView2 + tải mô hình"

    ''' <summary>
    ''' Khởi tạo WebView2 và load viewer HTML (index3d.html)
    ''' </summary>
    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetStatus("Đang khởi tạo WebView2...")
        Dim webInitOk As Boolean = False
        Try
            ' Tạo môi trường WebView2 với user data folder
            Dim webDataPath = System.IO.Path.Combine(
                System.IO.Path.GetTempPath(), "vallaVan", "WebView2Data")
            System.IO.Directory.CreateDirectory(webDataPath)

            Dim env = Await Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(
                Nothing, webDataPath, Nothing)
            Await webView3D.EnsureCoreWebView2Async(env)
            webInitOk = True
        Catch ex As Exception
            SetStatus("Lỗi WebView2 init: " & ex.Message)
        End Try

        ' If WebView2 setup failed, CoreWebView2 is not usable, so event wiring and page loading
        ' are skipped. The grid, quit handler and session restore below still run.
        If webInitOk Then
            Try
                ' Đăng ký nhận message từ JS
                AddHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
                ' Both handlers are attached before Source is set, so the first navigation's
                ' completion is not missed.
                AddHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted

                ' Load HTML (asset chính)
                If Directory.Exists(_dataPath) Then
                    Dim htmlPath = System.IO.Path.Combine(_dataPath, "index3d.html")
                    SetStatus("Đang load: " & htmlPath)
                    webView3D.Source = New Uri(htmlPath)
                Else
                    SetStatus("Thiếu WebAssets: " & _dataPath)
                End If
            Catch ex As Exception
                SetStatus("Lỗi WebView2 setup: " & ex.Message)
            End Try
        End If

        ' Đăng ký cell edit ending cho dgZ
        AddHandler dgZ.CellEditEnding, AddressOf dgZ_CellEditEnding

        ' Đăng ký lifecycle handlers
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.QuitWillStart,
            AddressOf OnAutoCADQuit

        ' Khởi tạo danh sách
        RefreshAllGrids()
        RefreshStoryCombo()

        ' Khôi phục dữ liệu phiên cũ (nếu có)
        AutoRestoreState()
    End Sub


    Private Async Sub OnNavCompleted(
        sender As Object,
        e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs)

        ' A failed navigation never reaches the fallback send.
        If Not e.IsSuccess Then
            ' Điều hướng thất bại
            SetStatus("Nav lỗi — HttpStatus=" & CStr(e.HttpStatusCode) & " | Path=" & _dataPath)
            Return
        End If

        ' Kiểm tra JS đã sẵn sàng
        SetStatus("Page loaded OK — chờ JS ready...")
        ' ExecuteScriptAsync returns the result JSON-encoded, so the status shows the word in
        ' quotes.
        Dim jsCheck = Await webView3D.ExecuteScriptAsync("typeof THREE !== 'undefined' ? 'THREE_OK' : 'THREE_MISSING'")
        SetStatus("THREE check: " & jsCheck)
        ' Fallback: nếu JS không gửi "ready" trong 2s → tự gửi model
        Await Task.Delay(2000)
        ' The await resumes on the UI thread, so the model is sent from there. Setting the flag
        ' first stops this branch from sending again.
        If Not _webReady Then
            SetStatus("Fallback: tự gửi model (JS chưa gửi ready)")
            _webReady = True
            Send3DModel(False)
        End If
    End Sub


#End Region

End Class
