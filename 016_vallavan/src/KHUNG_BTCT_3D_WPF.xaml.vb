Imports System.ComponentModel
Imports Microsoft.Web.WebView2.Wpf
Imports Microsoft.Web.WebView2.Core
Imports System.Text

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports ExcelDataReader
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' ==========================================================
    ' === BIẾN DỮ LIỆU CHÍNH ===
    ' ==========================================================
    ' Thêm flag để nhận biết cửa sổ đang đóng thực sự (thoát AutoCAD)
    ' hay chỉ đóng tạm (click X) để giữ instance trong vòng đời của sxcad.appctxt.
    Private _isAppQuitting As Boolean = False

    ' AutoSave: tự động lưu trạng thái mỗi khi đóng cửa sổ
    Private Shared ReadOnly AutoSavePath As String =
        System.IO.Path.Combine(
            System.IO.Path.GetDirectoryName(GetType(KHUNG_BTCT_3D_WPF).Assembly.Location),
            "Settings", "khung3d_autosave.kbtc3d")

    ' Dữ liệu chính sử dụng các class trong KHUNG_BTCT_3D.vb
    Private _grid As New GridSystem()
    Private _members As New MemberCollection()
    Private _filePath As String = ""
    ''' <summary>
    ''' This is resolved once per instance, when the window is constructed.
    ''' </summary>
    Private ReadOnly _dataPath As String = ResolveWebAssetsPath()  ' thư mục WebAssets đã resolve
    Private _webReady As Boolean = False
    Private _pendingSaveImagePath As String = ""

    ' MODE CHỈNH SỬA - Theo dõi trục đang được chỉnh sửa
    Private _editingAxisX As GridAxis = Nothing
    Private _editingAxisY As GridAxis = Nothing
    Private _editingAxisZ As GridAxis = Nothing

    ' UNDO Stack (simple JSON history)
    Private _undoStack As New Stack(Of String)

    Private _slabCells As New SlabCellCollection()
    Private _currentStoryId As String = ""
    Private _steelColumns As New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))
    Private _steelColumnForm As SteelColumnListForm = Nothing
    Private _steelBeams As New Dictionary(Of String, BeamDesignData)
    Private _beamSteelForm As BeamSteelMainForm = Nothing
    Private _beamDrawConfig As New BeamDrawConfig()
    Private _foundations As New Dictionary(Of String, PilecapDesignData)
    Private _hiddenFoundations As New HashSet(Of String)
    Private _pilecapListForm As PilecapListForm = Nothing
    Private _pilecapDetailForm As PilecapDetailForm = Nothing

    ' Các control của giao diện

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PushUndo()
        ' The snapshot holds only grid, members and slab cells. Foundations, hidden foundations
        ' and steel data are not part of the undo history.
        Dim state = JsonConvert.SerializeObject(New With {.grid = _grid, .members = _members, .slabCells = _slabCells})
        _undoStack.Push(state)
        ' Stack.ToArray returns the newest state first, so arr(0) is the latest. Pushing arr(29)
        ' down to arr(0) rebuilds the stack with the 30 newest states and drops the oldest one.
        ' Only one state is pushed per call, so at most one entry is dropped here.
        If _undoStack.Count > 30 Then
            ' Keep only latest 30
            Dim arr = _undoStack.ToArray()
            _undoStack.Clear()
            For i = 29 To 0 Step -1
                _undoStack.Push(arr(i))
            Next
        End If
    End Sub

    Private Shared Function ResolveWebAssetsPath() As String
        ' Thử thư mục deploy trước (Data\KHUNG_BTCT_3D)
        Dim deploy = System.IO.Path.Combine(
            System.IO.Path.GetDirectoryName(GetType(KHUNG_BTCT_3D_WPF).Assembly.Location),
            "Data", "KHUNG_BTCT_3D")
        If System.IO.Directory.Exists(deploy) Then
            ' Chỉ dùng trực tiếp khi ổ đĩa là Fixed hoặc Ram
            Try
                Dim root = System.IO.Path.GetPathRoot(deploy)
                Dim di As New System.IO.DriveInfo(root)
                ' The deploy folder is used in place only on a fixed or RAM drive. Any other drive
                ' type, or a failure reading the drive, falls through to copying into temp.
                If di.DriveType = System.IO.DriveType.Fixed OrElse
                   di.DriveType = System.IO.DriveType.Ram Then
                    Return deploy
                End If
            Catch
            End Try
        End If
        ' Fallback: sao chép từ source root (dev) sang %TEMP% rồi dùng
        Dim temp = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "sxCAD", "KHUNG_BTCT_3D")
        Try
            Dim srcRoot = System.IO.Path.Combine("D:\Du an Antigravity\code sxcad\@sxCAD\sxcad\14. MBKC\KHUNG_BTCT_3D\WebAssets")
            If System.IO.Directory.Exists(srcRoot) Then
                CopyDirectory(srcRoot, temp)
                Return temp
            End If
            ' Nếu deploy tồn tại nhưng ổ đĩa không phải Fixed/Ram → copy lên temp
            If System.IO.Directory.Exists(deploy) Then
                CopyDirectory(deploy, temp)
                Return temp
            End If
        Catch
        End Try
        ' The temp path is returned even when nothing was copied, so this folder may not exist.
        Return temp
    End Function

    Private Shared Sub CopyDirectory(src As String, dst As String)
        System.IO.Directory.CreateDirectory(dst)
        For Each f In System.IO.Directory.GetFiles(src, "*", System.IO.SearchOption.AllDirectories)
            ' This is the file path relative to src. For example, src "C:\a" and f
            ' "C:\a\img\x.png" give "img\x.png", which is then placed under dst.
            Dim rel = f.Substring(src.Length).TrimStart(System.IO.Path.DirectorySeparatorChar)
            Dim d = System.IO.Path.Combine(dst, rel)
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(d))
            ' Existing files are overwritten, so a repeated call refreshes the copy in temp
            ' instead of failing.
            System.IO.File.Copy(f, d, True)
        Next
    End Sub

    ' Đánh dấu thoát AutoCAD để cửa sổ cho phép đóng khi AutoCAD chấm dứt.
    Private Sub OnAutoCADQuit(sender As Object, e As EventArgs)
        ' Set first so that Window_Closing lets the window really close instead of cancelling and
        ' hiding it.
        _isAppQuitting = True
        ' Gỡ hook trước khi Dispose
        Try
            ' Detach OnWebMessage and OnNavCompleted from the core before the control is disposed.
            If webView3D IsNot Nothing AndAlso webView3D.CoreWebView2 IsNot Nothing Then
                RemoveHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
                RemoveHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            End If
        Catch
        End Try
        ' Giải phóng WebView
        Try
            ' The ?. skips Dispose when webView3D is Nothing. Errors are swallowed so the autosave
            ' below still runs.
            CType(webView3D, IDisposable)?.Dispose()
        Catch
        End Try
        ' AutoSave trước khi thoát
        AutoSaveState()
    End Sub

    ' Chặn đóng cửa sổ, ẩn thay vì Dispose — giữ instance sống trong suốt vòng đời sxcad.appctxt.
    ' Khi AutoCAD thoát, _isAppQuitting = True mới cho phép đóng thực sự.
    Private Sub Window_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' When quitting, the close goes ahead without saving here, because OnAutoCADQuit has
        ' already saved.
        If _isAppQuitting Then Return  ' đóng thực khi AutoCAD thoát
        ' Cancel plus Hide keeps this instance and all its fields alive, so reopening shows the
        ' same model from memory.
        e.Cancel = True
        Me.Hide()
        ' The window is hidden before the save, and any save error is swallowed inside
        ' AutoSaveState.
        AutoSaveState()
    End Sub

    ' AutoSave: lưu trạng thái hiện tại vào file tự động
    Private Sub AutoSaveState()
        Try
            ' The Settings folder beside the assembly is created on every save if it is missing.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(AutoSavePath))
            ' The autosave stores foundations and hidden foundations in addition to the undo
            ' fields. Steel column and beam data, the current story and the file path are not
            ' saved.
            Dim state As New JObject(
                New JProperty("grid", JToken.FromObject(_grid)),
                New JProperty("members", JToken.FromObject(_members)),
                New JProperty("slabCells", JToken.FromObject(_slabCells)),
                New JProperty("foundations", JToken.FromObject(_foundations)),
                New JProperty("hiddenFoundations", JToken.FromObject(System.Linq.Enumerable.ToList(_hiddenFoundations)))
            )
            ' Compact single-line JSON that replaces the whole previous autosave file. Any error
            ' in this method is swallowed with no message.
            IO.File.WriteAllText(AutoSavePath, state.ToString(Formatting.None), Encoding.UTF8)
        Catch
        End Try
    End Sub


End Class
