' WPF window code for a 3D frame model that keeps a grid, members, slab cells and foundation data
' in memory, locates the HTML assets a WebView2 view loads, and saves state as JSON. Undo
' snapshots capture only the grid, members and slab cells, while the autosave also writes
' foundations and hidden foundations. Closing the window normally hides it and autosaves. Only the
' AutoCAD quit handler lets it close for real, after detaching the web view's handlers and
' disposing it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports System.IO

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ''' <summary>
    ''' Set only by the quit handler; Window_Closing reads it to tell a real shutdown from a user
    ''' closing the window.
    ''' </summary>
    Private _isAppQuitting As Boolean = False
    Private _grid As New GridSystem
    Private _members As New MemberCollection
    Private _filePath As String = ""
    Private _webReady As Boolean = False
    Private _pendingSaveImagePath As String = ""

    Private _editingAxisX As GridAxis = Nothing
    Private _editingAxisY As GridAxis = Nothing
    Private _editingAxisZ As GridAxis = Nothing

    Private _undoStack As New Stack(Of String)
    Private _slabCells As New SlabCellCollection
    Private _currentStoryId As String = ""
    ''' <summary>
    ''' Two-level lookup: an outer string key, then a story key for per-story data.
    ''' </summary>
    Private _steelColumns As New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))
    Private _steelBeams As New Dictionary(Of String, BeamDesignData)
    Private _beamSteelForm As BeamSteelMainForm = Nothing
    Private _beamDrawConfig As New BeamDrawConfig
    Private _foundations As New Dictionary(Of String, PilecapDesignData)
    Private _hiddenFoundations As New HashSet(Of String)

    Private ReadOnly _dataPath As String = ResolveWebAssetsPath()
    ''' <summary>
    ''' Sits in a Settings folder beside the loaded assembly, so every session overwrites the same
    ''' file.
    ''' </summary>
    Private Shared ReadOnly AutoSavePath As String = Path.Combine(Path.GetDirectoryName(GetType(KHUNG_BTCT_3D_WPF).Assembly.Location), "Settings", "khung3d_autosave.kbtc3d")

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps at most 30 snapshots. ToArray returns newest first, so pushing indices 29 down to 0
    ''' rebuilds the stack with the newest still on top. With 31 entries, arr(30), the oldest, is
    ''' dropped.
    ''' </summary>
    Private Sub PushUndo()
        Dim json = JsonConvert.SerializeObject(New With {.grid = _grid, .members = _members, .slabCells = _slabCells})
        _undoStack.Push(json)
        If _undoStack.Count > 30 Then
            Dim arr = _undoStack.ToArray()
            _undoStack.Clear()
            For i = 29 To 0 Step -1
                _undoStack.Push(arr(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the bundled Data folder in place only when it is on a fixed or RAM drive. Otherwise it
    ''' copies assets into the temp folder, trying a hard-coded local folder first. It returns the
    ''' temp path even when no copy happened or a copy failed.
    ''' </summary>
    Private Shared Function ResolveWebAssetsPath() As String
        Dim dllDir As String = Path.GetDirectoryName(GetType(KHUNG_BTCT_3D_WPF).Assembly.Location)
        Dim srcDir As String = Path.Combine(dllDir, "Data", "KHUNG_BTCT_3D")
        If Directory.Exists(srcDir) Then
            Try
                Dim drvInfo = New DriveInfo(Path.GetPathRoot(srcDir))
                If drvInfo.DriveType = DriveType.Fixed OrElse drvInfo.DriveType = DriveType.Ram Then Return srcDir
            Catch
            End Try
        End If
        Dim tempFolder = Path.Combine(Path.GetTempPath(), "vallaVan", "KHUNG_BTCT_3D")
        Try
            Dim devSrc = "D:\Du an Antigravity\code vallavan\@vallaVan\vallavan\14. MBKC\KHUNG_BTCT_3D\WebAssets"
            If Directory.Exists(devSrc) Then
                CopyDirectory(devSrc, tempFolder)
                Return tempFolder
            End If
            If Directory.Exists(srcDir) Then
                CopyDirectory(srcDir, tempFolder)
                Return tempFolder
            End If
        Catch
        End Try
        Return tempFolder
    End Function

    Private Shared Sub CopyDirectory(src As String, dst As String)
        Directory.CreateDirectory(dst)
        For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            ' The relative path comes from stripping the source prefix, so the subfolder layout is
            ' kept. Existing files are overwritten.
            Dim rel = f.Substring(src.Length).TrimStart(Path.DirectorySeparatorChar)
            Dim target = Path.Combine(dst, rel)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target, True)
        Next
    End Sub

    Private Sub OnAutoCADQuit(sender As Object, e As EventArgs)
        _isAppQuitting = True
        Try
            If Me.webView3D IsNot Nothing AndAlso Me.webView3D.CoreWebView2 IsNot Nothing Then
                ' Handlers are removed before Dispose so that no web message or navigation event
                ' reaches a half-torn-down window.
                RemoveHandler Me.webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
                RemoveHandler Me.webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            End If
        Catch
        End Try
        Try
            webView3D?.Dispose()
        Catch
        End Try
        AutoSaveState()
    End Sub

    Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If _isAppQuitting Then Return
        ' Cancelling and hiding keeps the in-memory model alive so the window can be shown again.
        e.Cancel = True
        Me.Hide()
        AutoSaveState()
    End Sub

    Private Sub AutoSaveState()
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(AutoSavePath))
            Dim obj = New JObject(
                New JProperty("grid", JToken.FromObject(_grid)),
                New JProperty("members", JToken.FromObject(_members)),
                New JProperty("slabCells", JToken.FromObject(_slabCells)),
                New JProperty("foundations", JToken.FromObject(_foundations)),
                New JProperty("hiddenFoundations", JToken.FromObject(_hiddenFoundations.ToList())))
            ' Written as compact UTF-8. Any I/O or serialization error is swallowed, so a failed
            ' autosave leaves the previous file in place.
            File.WriteAllText(AutoSavePath, obj.ToString(Formatting.None), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

End Class
