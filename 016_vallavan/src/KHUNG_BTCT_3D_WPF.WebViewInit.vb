' Prepares the window when it loads. It starts the WebView2 viewer with its own data folder and
' wires its message and navigation handlers. It then loads index3d.html from _dataPath when that
' folder exists. After that, it hooks grid edits and AutoCAD shutdown, refreshes the grids and the
' story combo, and restores saved state. If WebView2 fails to start, the viewer wiring is skipped
' but the grid and AutoCAD setup still runs.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.Wpf
Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window

#Region "=== WINDOW ==="
    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' ===== KHỞI TẠO WEBVIEW2 =====
        SetStatus("Đang khởi tạo WebView2...")
        Try
            Dim userDataFolder As String = System.IO.Path.Combine(
            System.IO.Path.GetTempPath(), "sxCAD", "WebView2Data")
            System.IO.Directory.CreateDirectory(userDataFolder)
            ' Passing Nothing as the browser folder uses the installed WebView2 runtime.
            Dim env = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, Nothing)
            Await webView3D.EnsureCoreWebView2Async(env)
        Catch ex As Exception
            SetStatus("Lỗi WebView2 init: " & ex.Message)
            ' Skips the handler wiring, because CoreWebView2 is unavailable after a failed init.
            GoTo SkipSetup
        End Try

        Try
            AddHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
            AddHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            ' If the folder is missing, the viewer stays blank and only the status shows why.
            If System.IO.Directory.Exists(_dataPath) Then
                Dim htmlPath = System.IO.Path.Combine(_dataPath, "index3d.html")
                SetStatus("Đang load: " & htmlPath)
                webView3D.Source = New Uri(htmlPath)
            Else
                SetStatus("Thiếu WebAssets: " & _dataPath)
            End If
        Catch ex As Exception
            SetStatus("Lỗi WebView2 setup: " & ex.Message)
        End Try

' This part runs whether or not the WebView2 setup succeeded.
SkipSetup:
        ' Bắt event chỉnh sửa trực tiếp trên grid để cập nhật đồ họa
        AddHandler dgZ.CellEditEnding, AddressOf dgZ_CellEditEnding
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.QuitWillStart, AddressOf OnAutoCADQuit
        RefreshAllGrids()
        RefreshStoryCombo()
        AutoRestoreState()
    End Sub
#End Region
End Class
