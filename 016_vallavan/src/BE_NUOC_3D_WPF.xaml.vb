' Hosts a WPF window inside AutoCAD for editing a tank model made of X and Y wall axes, a tank
' height, base and lid slabs, wall and lid openings, and per-wall design data, all held in one
' TankGridSystem in _grid. A WebView2 control loads a local HTML viewer. BuildModelJson serialises
' the grid, and Send3DModel pushes it through receiveModel. The page sends JSON messages back with
' an "action" field, which OnWebMessage dispatches. Window_Loaded sets things up in order: it
' creates WebView2, hooks the page and AutoCAD events, builds the default grid, then restores the
' autosave. Closing only hides the window; a document switch or an AutoCAD quit tears it down.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Windows.Interop
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports vallavan.BE_NUOC_3D

Partial Public Class BE_NUOC_3D_WPF

    ''' <summary>
    ''' Set by OnAutoCADQuit. Together with _isClosingForDocSwitch, it lets Window_Closing really
    ''' close the window instead of hiding it.
    ''' </summary>
    Private _isAppQuitting As Boolean = False
    ''' <summary>
    ''' Set at the start of OnDocumentChanging. A second DocumentCreated or DocumentToBeDestroyed
    ''' event, or the Closing event that Close raises, then returns early instead of tearing down
    ''' twice.
    ''' </summary>
    Private _isClosingForDocSwitch As Boolean = False
    ''' <summary>
    ''' Gates every Changed handler. It stays False until Window_Loaded has built the default grid,
    ''' and SyncUIFromGrid clears it for a while so that filling the controls does not write back
    ''' into _grid.
    ''' </summary>
    Private _isLoaded As Boolean = False

    ''' <summary>
    ''' The single model instance. InitDefaultGrid, AutoRestoreState and ts_Open_Click replace it
    ''' wholesale. Handlers read the field at call time, so work queued with Dispatcher.BeginInvoke
    ''' acts on whichever grid is current when it runs.
    ''' </summary>
    Private _grid As New TankGridSystem()
    ''' <summary>
    ''' An empty string means the model has no file yet, and ts_Save_Click then falls through to
    ''' Save As.
    ''' </summary>
    Private _filePath As String = ""
    ''' <summary>
    ''' Every script call into the page checks this first. It becomes True on the page's "ready"
    ''' message, or through the timed fallback in OnNavCompleted, and goes back to False when a
    ''' document switch starts tearing the window down.
    ''' </summary>
    Private _webReady As Boolean = False
    ''' <summary>
    ''' Resolved once in the constructor, before InitializeComponent, so it is fixed by the time
    ''' Window_Loaded navigates.
    ''' </summary>
    Private ReadOnly _dataPath As String
    ''' <summary>
    ''' One fixed file in a Settings folder beside the assembly. Every window writes the same path,
    ''' so the last save wins.
    ''' </summary>
    Private Shared ReadOnly AutoSavePath As String =
        Path.Combine(Path.GetDirectoryName(GetType(BE_NUOC_3D_WPF).Assembly.Location), "Settings", "benuoc3d_autosave.bn3d")

    Public Sub New()
        _dataPath = ResolveWebAssetsPath()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Picks the folder the viewer loads from. The Data\BE_NUOC_3D folder beside the assembly is
    ''' used in place only when its drive reports Fixed or Ram. For example, an assembly on a
    ''' network share fails that test, so its folder is copied to the temp folder instead. A
    ''' DriveInfo exception also falls through to copying. When no source folder exists, the temp
    ''' path is still returned, so a copy left there by an earlier run is reused; if none exists,
    ''' Window_Loaded reports the missing assets.
    ''' </summary>
    Private Shared Function ResolveWebAssetsPath() As String
        Dim asmDir As String = Path.GetDirectoryName(GetType(BE_NUOC_3D_WPF).Assembly.Location)
        Dim networkPath As String = Path.Combine(asmDir, "Data", "BE_NUOC_3D")
        If Directory.Exists(networkPath) Then
            Try
                Dim drv As New System.IO.DriveInfo(System.IO.Path.GetPathRoot(networkPath))
                If drv.DriveType = System.IO.DriveType.Fixed OrElse
                   drv.DriveType = System.IO.DriveType.Ram Then
                    Return networkPath
                End If
            Catch
            End Try
        End If
        Dim tempPath As String = Path.Combine(Path.GetTempPath(), "vallaVan", "BE_NUOC_3D")
        Try
            ' When this development folder exists, it wins over the folder beside the assembly.
            ' Its files are copied over the temp copy, overwriting any file with the same name.
            Dim projectPath As String = "D:\Du an Antigravity\code vallavan\@vallaVan\vallavan\13.Be\BE_NUOC_3D\WebAssets"
            If Directory.Exists(projectPath) Then
                CopyDirectory(projectPath, tempPath)
                Return tempPath
            End If
            If Directory.Exists(networkPath) Then
                CopyDirectory(networkPath, tempPath)
                Return tempPath
            End If
        Catch
        End Try
        Return tempPath
    End Function

    ''' <summary>
    ''' Recursively copies every file, overwriting existing ones; files already in dst that are not
    ''' in src are left alone. The relative path comes from stripping the src prefix. For example,
    ''' src "C:\a" and file "C:\a\js\v.js" give "\js\v.js", which TrimStart turns into "js\v.js".
    ''' Each target subfolder is created before its copy.
    ''' </summary>
    Private Shared Sub CopyDirectory(src As String, dst As String)
        Directory.CreateDirectory(dst)
        For Each srcFile In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim relativePath As String = srcFile.Substring(src.Length).TrimStart(Path.DirectorySeparatorChar)
            Dim destPath As String = Path.Combine(dst, relativePath)
            Directory.CreateDirectory(Path.GetDirectoryName(destPath))
            File.Copy(srcFile, destPath, True)
        Next
    End Sub

    ''' <summary>
    ''' Builds the starting 2×2 grid. X axes sit at 0 and 4000, Y axes at 0 and 3000, every wall
    ''' SectionB is 200, and the height is 3000, all in the millimetre units that AutoRestoreState
    ''' migrates to. The first axis has Spacing 0 at Coordinate 0, and each later Coordinate equals
    ''' the previous Coordinate plus its Spacing, the same pattern btnXAdd_Click follows.
    ''' </summary>
    Private Sub InitDefaultGrid()
        _grid = New TankGridSystem()

        ' 2 trục X
        _grid.AxesX.Add(New WallAxis With {.Id = "A", .Name = "A", .Spacing = 0, .Coordinate = 0, .SectionB = 200})
        _grid.AxesX.Add(New WallAxis With {.Id = "B", .Name = "B", .Spacing = 4000, .Coordinate = 4000, .SectionB = 200})

        ' 2 trục Y
        _grid.AxesY.Add(New WallAxis With {.Id = "1", .Name = "1", .Spacing = 0, .Coordinate = 0, .SectionB = 200})
        _grid.AxesY.Add(New WallAxis With {.Id = "2", .Name = "2", .Spacing = 3000, .Coordinate = 3000, .SectionB = 200})

        _grid.TankHeight = 3000
    End Sub

    ''' <summary>
    ''' Handles both DocumentCreated and DocumentToBeDestroyed. The flag is set first, then the
    ''' steps run in order: autosave, unhook the AutoCAD events, unhook the page events, dispose
    ''' WebView2, close. Each step has its own Try, so one failure does not skip the remaining
    ''' teardown.
    ''' </summary>
    Private Sub OnDocumentChanging(sender As Object, e As EventArgs)
        If _isAppQuitting OrElse _isClosingForDocSwitch Then Return
        _isClosingForDocSwitch = True

        ' ── Reset _webReady ──
        _webReady = False

        Try
            AutoSaveState()
        Catch
        End Try
        Try
            ' These handlers are added again only by Window_Loaded, so a window torn down here no
            ' longer reacts to AutoCAD.
            RemoveHandler Application.QuitWillStart, AddressOf OnAutoCADQuit
            RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf OnDocumentChanging
            RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentChanging
        Catch
        End Try

        ' ── Ngắt event WebView2 ──
        Try
            If webView3D?.CoreWebView2 IsNot Nothing Then
                RemoveHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
                RemoveHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            End If
        Catch
        End Try

        ' ── Giải phóng WebView2 trước khi Close ──
        ' WebView2 là thành phần nặng nhất phải giải phóng trước.
        Try
            webView3D?.Dispose()
        Catch
        End Try

        Try
            ' Close raises Window_Closing, which sees _isClosingForDocSwitch and lets the close
            ' proceed instead of cancelling and hiding.
            Me.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets the quit flag first, so any Closing raised during shutdown is not cancelled. It unhooks
    ''' the document events and page events, disposes WebView2, and saves last. AutoSaveState only
    ''' serialises _grid to disk, so it still works after the viewer is gone. This method does not
    ''' close the window itself, and it does not remove its own QuitWillStart handler.
    ''' </summary>
    Private Sub OnAutoCADQuit(sender As Object, e As EventArgs)
        _isAppQuitting = True
        Try
            RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf OnDocumentChanging
            RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentChanging
        Catch
        End Try
        Try
            If webView3D?.CoreWebView2 IsNot Nothing Then
                RemoveHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
                RemoveHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            End If
        Catch
        End Try
        Try
            webView3D?.Dispose()
        Catch
        End Try
        AutoSaveState()
    End Sub

    ''' <summary>
    ''' An ordinary close is cancelled and the window is hidden, so _grid, the loaded page and every
    ''' event hookup survive for the next time the window is shown. The state is autosaved at that
    ''' point. Only the quit and document-switch paths let the window actually close.
    ''' </summary>
    Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If _isAppQuitting OrElse _isClosingForDocSwitch Then Return
        e.Cancel = True
        Me.Hide()
        AutoSaveState()
    End Sub

    ''' <summary>
    ''' Writes the whole grid as compact JSON to the autosave file and creates the Settings folder
    ''' if needed. Errors are swallowed. Edits made through JS messages and dialogs call it right
    ''' away. Text box and axis grid edits do not; they reach disk on hide, document switch or quit.
    ''' </summary>
    Private Sub AutoSaveState()
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(AutoSavePath))
            Dim json As String = JsonConvert.SerializeObject(_grid, Formatting.None)
            File.WriteAllText(AutoSavePath, json, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Đảm bảo SlabBePanels tồn tại. Nếu chưa có thì generate từ grid.
    ''' </summary>
    Private Sub EnsureSlabPanels()
        If _grid.SlabBePanels Is Nothing Then
            _grid.SlabBePanels = New SlabBeCollection()
        End If

        ' Bảo toàn các panel đã bị xóa (IsActive=False) trước khi Regenerate
        Dim inactiveIds As New HashSet(Of String)
        ' The ids are collected before GenerateFromGrid and reapplied by id afterwards. A panel
        ' turned off in the 3D view therefore stays off as long as the regenerated set contains a
        ' panel with the same id. Ids that are no longer generated are simply dropped.
        For Each p In _grid.SlabBePanels.Panels
            If Not p.IsActive Then inactiveIds.Add(p.Id)
        Next

        ' Passes the current default thicknesses and HasLid, so the panel set follows the grid as
        ' it is now.
        _grid.SlabBePanels.GenerateFromGrid(_grid.AxesX, _grid.AxesY,
            _grid.DefaultBaseThickness, _grid.DefaultLidThickness, _grid.HasLid)

        ' Khôi phục trạng thái inactive cho panels đã bị xóa
        For Each p In _grid.SlabBePanels.Panels
            If inactiveIds.Contains(p.Id) Then p.IsActive = False
        Next
    End Sub

    ''' <summary>
    ''' Runs after InitDefaultGrid, so a missing autosave file leaves the default grid in place. Any
    ''' exception while reading, parsing or migrating ends the method silently, without the status
    ''' message.
    ''' </summary>
    Private Sub AutoRestoreState()
        If Not File.Exists(AutoSavePath) Then Return
        Try
            Dim json As String = File.ReadAllText(AutoSavePath, System.Text.Encoding.UTF8)
            _grid = JsonConvert.DeserializeObject(Of TankGridSystem)(json)

            ' === MIGRATION: dữ liệu cũ tính bằng mét → mm ===
            If _grid.TankHeight > 0 AndAlso _grid.TankHeight < 50 Then
                _grid.TankHeight *= 1000
                _grid.DefaultBaseThickness *= 1000
                _grid.DefaultLidThickness *= 1000
                _grid.BaseExtraWidth *= 1000
                _grid.LidExtraWidth *= 1000
                For Each axis In _grid.AxesX
                    axis.Spacing *= 1000 : axis.Coordinate *= 1000 : axis.SectionB *= 1000
                Next
                For Each axis In _grid.AxesY
                    axis.Spacing *= 1000 : axis.Coordinate *= 1000 : axis.SectionB *= 1000
                Next
                AutoSaveState()
            End If

            ' Recalculates coordinates and fills the grids and text boxes. It does not call
            ' Send3DModel; the restored grid reaches the page the next time the model is sent,
            ' such as on the "ready" message.
            RefreshAllGrids()
            SetStatus("Đã khôi phục dữ liệu phiên trước")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each message is a JSON object with an "action" key. A non-string message, bad JSON, or a
    ''' value that cannot convert is caught and the message is dropped. Actions that open modal
    ''' windows are queued with Dispatcher.BeginInvoke, so the dialog runs after this WebView2
    ''' callback has returned.
    ''' </summary>
    Private Sub OnWebMessage(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Try
            Dim msg As String = e.TryGetWebMessageAsString()
            Dim json = JObject.Parse(msg)
            Dim action As String = json("action")?.ToString()
            Select Case action
                Case "ready"
                    ' Whichever comes first sends the model: this message or the two-second
                    ' fallback in OnNavCompleted. A "ready" that arrives after the fallback sends
                    ' the model again.
                    _webReady = True
                    Send3DModel()
                    SetStatus("3D viewer sẵn sàng")
                Case "updateWall"
                    Dim axisId As String = json("axisId")?.ToString()
                    Dim dir As String = json("dir")?.ToString()
                    ' A missing key yields Nothing, and UpdateWallFromJS then ignores that value.
                    ' A present value that is not numeric throws and drops the whole message.
                    Dim newB As Double? = json("b")?.ToObject(Of Double)()
                    Dim newH As Double? = json("h")?.ToObject(Of Double)()
                    UpdateWallFromJS(dir, axisId, newB, newH)
                Case "updateSlab"
                    Dim slabType As String = json("slabType")?.ToString()
                    Dim thick As Double? = json("thick")?.ToObject(Of Double)()
                    ' A missing or non-positive thickness, or a slabType other than "base" or
                    ' "lid", changes nothing. Writing the text box raises its Changed handler,
                    ' which parses the "0"-formatted text back into the same field and sends the
                    ' model. For thick 250.4, the text becomes "250" and the stored value ends up
                    ' as 250.
                    If thick IsNot Nothing AndAlso thick > 0 Then
                        If slabType = "base" Then
                            _grid.DefaultBaseThickness = CDbl(thick)
                            txtBaseThick.Text = CDbl(thick).ToString("0")
                        ElseIf slabType = "lid" Then
                            _grid.DefaultLidThickness = CDbl(thick)
                            txtLidThick.Text = CDbl(thick).ToString("0")
                        End If
                        Send3DModel()
                    End If
                Case "designRequest"
                    Dim dReqAxisId As String = json("axisId")?.ToString()
                    Dim dReqDir As String = json("dir")?.ToString()
                    Dim dReqId As String = json("id")?.ToString()
                    ' The axis and direction are required. The clicked mesh id is optional and may
                    ' be Nothing; GetOrCreateWallDesign then falls back to the axis's first
                    ' segment.
                    If Not String.IsNullOrEmpty(dReqAxisId) AndAlso Not String.IsNullOrEmpty(dReqDir) Then
                        Dispatcher.BeginInvoke(Sub() OpenWallDesignById(dReqDir, dReqAxisId, dReqId))
                    End If
                Case "addOpening"
                    ' Yêu cầu thêm ô thủng từ JS
                    Dim aoType As String = json("type")?.ToString()
                    Dim aoAxisId As String = json("axisId")?.ToString()
                    Dim aoDir As String = json("dir")?.ToString()
                    Dim aoId As String = json("id")?.ToString()
                    ' No validation happens here. OnAddOpeningRequest acts only on the types
                    ' "wall" and "lid" and ignores any other type.
                    Dispatcher.BeginInvoke(Sub() OnAddOpeningRequest(aoType, aoDir, aoAxisId, aoId))
                Case "toggleWallMaterial"
                    Dim tmAxisId As String = json("axisId")?.ToString()
                    Dim tmDir As String = json("dir")?.ToString()
                    Dim tmId As String = json("id")?.ToString()
                    Dispatcher.BeginInvoke(Sub() OnToggleWallMaterialRequest(tmDir, tmAxisId, tmId))
                Case "log"
                    SetStatus("JS: " & json("msg")?.ToString())
                Case "saveImage"
                    Dim b64 As String = json("data")?.ToString()
                    ' The image is written only when btnCapture_Click has set a pending path.
                    ' Clearing the path afterwards means a further "saveImage" message without a
                    ' new capture request is ignored.
                    If Not String.IsNullOrEmpty(b64) AndAlso Not String.IsNullOrEmpty(_pendingSaveImagePath) Then
                        SaveImageFromBase64(b64, _pendingSaveImagePath)
                        _pendingSaveImagePath = ""
                    End If
                Case "deletePanel"
                    Dim id As String = json("id")?.ToString()
                    ' The id is added to DeletedMeshIds at most once. Ids starting with BASE_ or
                    ' LID_ are slab panels, so EnsureSlabPanels first makes the panel set exist
                    ' and match the current grid, and the matching panel is then marked inactive.
                    ' BuildModelJson reports it as deleted either way.
                    If Not String.IsNullOrEmpty(id) Then
                        ' Thêm vào danh sách đã xóa trong Grid
                        If Not _grid.DeletedMeshIds.Contains(id) Then
                            _grid.DeletedMeshIds.Add(id)
                        End If

                        ' Đồng bộ hóa với SlabBePanels
                        If id.StartsWith("BASE_") OrElse id.StartsWith("LID_") Then
                            EnsureSlabPanels()
                            Dim p = _grid.SlabBePanels.Panels.FirstOrDefault(Function(x) x.Id = id)
                            If p IsNot Nothing Then p.IsActive = False
                        End If
                        AutoSaveState()
                        SetStatus("Đã xóa: " & id)
                    End If
                Case "restorePanel"
                    Dim id As String = json("id")?.ToString()
                    If Not String.IsNullOrEmpty(id) Then
                        ' Xóa khỏi danh sách đã xóa
                        _grid.DeletedMeshIds.Remove(id)

                        If id.StartsWith("BASE_") OrElse id.StartsWith("LID_") Then
                            Dim p = _grid.SlabBePanels?.Panels.FirstOrDefault(Function(x) x.Id = id)
                            If p IsNot Nothing Then p.IsActive = True
                        End If
                        AutoSaveState()
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' B is per axis, while H sets the tank-wide height, so changing one wall's height changes
    ''' every wall. When dir is neither "X" nor "Y", or the axis id is unknown, nothing changes, but
    ''' the grids are still refreshed and the model resent.
    ''' </summary>
    Private Sub UpdateWallFromJS(dir As String, axisId As String, newB As Double?, newH As Double?)
        If dir = "X" Then
            Dim axis = _grid.AxesX.FirstOrDefault(Function(a) a.Id = axisId)
            If axis IsNot Nothing Then
                If newB IsNot Nothing AndAlso newB > 0 Then axis.SectionB = newB.Value
                If newH IsNot Nothing AndAlso newH > 0 Then _grid.TankHeight = newH.Value
            End If
        ElseIf dir = "Y" Then
            Dim axis = _grid.AxesY.FirstOrDefault(Function(a) a.Id = axisId)
            If axis IsNot Nothing Then
                If newB IsNot Nothing AndAlso newB > 0 Then axis.SectionB = newB.Value
                If newH IsNot Nothing AndAlso newH > 0 Then _grid.TankHeight = newH.Value
            End If
        End If
        RefreshAllGrids()
        Send3DModel()
    End Sub
    ''' <summary>
    ''' Builds the payload for the page's receiveModel. Anonymous type member names become the JSON
    ''' keys as written, so these lower-case names are the contract with the page. The deleted set
    ''' is the union of DeletedMeshIds and the ids of inactive slab panels; a HashSet drops ids that
    ''' appear in both.
    ''' </summary>
    Private Function BuildModelJson() As String
        Dim axX = _grid.AxesX.Select(Function(a) New With {.id = a.Id, .name = a.Name, .coord = a.Coordinate, .b = a.SectionB}).ToList()
        Dim axY = _grid.AxesY.Select(Function(a) New With {.id = a.Id, .name = a.Name, .coord = a.Coordinate, .b = a.SectionB}).ToList()

        ' ── Danh sách mesh đã xóa ──
        Dim actualDeletedMeshIds As New HashSet(Of String)
        If _grid.DeletedMeshIds IsNot Nothing Then
            actualDeletedMeshIds.UnionWith(_grid.DeletedMeshIds)
        End If

        If _grid.SlabBePanels IsNot Nothing Then
            For Each p In _grid.SlabBePanels.Panels
                If Not p.IsActive Then actualDeletedMeshIds.Add(p.Id)
            Next
        End If

        ' ── Ô thủng vách ──
        Dim walls = _grid.WallDesigns.Values.SelectMany(Function(wd) _
            wd.WallOpenings.Select(Function(wo) New With {.dir = wd.AxisDir, .axisId = wd.AxisId, .posAlongWall = wo.PosAlongWall, .zHeight = wo.ZHeight, .width = wo.Width, .height = wo.Height})).ToList()

        ' ── Vật liệu từng vách ──
        Dim matColors = _grid.WallDesigns.Values.Select(Function(wd) New With {.dir = wd.AxisDir, .axisId = wd.AxisId, .vatLieu = wd.VatLieu}).ToList()

        Dim lidOpens = _grid.LidOpenings.Select(Function(o) New With {.x = o.X, .y = o.Y, .width = o.Width, .height = o.Height}).ToList()

        ' WallDesigns and LidOpenings are dereferenced without null checks, so any grid reaching
        ' this point, including a deserialised one, must have both collections.
        Return JsonConvert.SerializeObject(New With {
            .axesX = axX, .axesY = axY,
            .tankHeight = _grid.TankHeight, .hasLid = _grid.HasLid,
            .baseThickness = _grid.DefaultBaseThickness, .lidThickness = _grid.DefaultLidThickness,
            .baseExtra = _grid.BaseExtraWidth, .lidExtra = _grid.LidExtraWidth,
            .deletedMeshIds = actualDeletedMeshIds,
            .wallOpenings = walls,
            .lidOpenings = lidOpens,
            .wallMaterials = matColors
        })
    End Function

    ''' <summary>
    ''' ExecuteScriptAsync is not awaited, so script errors in the page do not surface here. Only
    ''' synchronous failures, such as CoreWebView2 being Nothing, reach the Catch. JSON is a valid
    ''' JavaScript expression, so it is inlined directly as the call argument.
    ''' </summary>
    Public Sub Send3DModel()
        If Not _webReady Then Return
        Try
            Dim json As String = BuildModelJson()
            webView3D.CoreWebView2.ExecuteScriptAsync($"receiveModel({json});")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only an explicit No cancels. The grid is replaced by the 2×2 default, and the file path is
    ''' cleared, so the next Save asks for a name.
    ''' </summary>
    Private Sub ts_New_Click(sender As Object, e As RoutedEventArgs)
        Dim res = MessageBox.Show("Tạo bể mới? Dữ liệu hiện tại sẽ bị xóa.", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question)
        If res = MessageBoxResult.No Then Return
        InitDefaultGrid()
        _filePath = ""
        Me.Title = "vallaVan — Bể Nước BTCT 3D"
        RefreshAllGrids()
        Send3DModel()
        SetStatus("Đã tạo mới")
    End Sub

    ''' <summary>
    ''' The deserialiser throws before _grid is assigned on bad JSON, so a failed open keeps the
    ''' current model and file path. A successful open does not autosave; the new model reaches disk
    ''' on the next autosave.
    ''' </summary>
    Private Sub ts_Open_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New OpenFileDialog With {
            .Filter = "Bể Nước 3D (*.bn3d)|*.bn3d|Tất cả (*.*)|*.*",
            .Title = "Mở file bể nước"
        }
        If dlg.ShowDialog() <> True Then Return
        Try
            Dim json As String = File.ReadAllText(dlg.FileName, System.Text.Encoding.UTF8)
            _grid = JsonConvert.DeserializeObject(Of TankGridSystem)(json)
            _filePath = dlg.FileName
            Me.Title = "vallaVan — " & Path.GetFileNameWithoutExtension(dlg.FileName)
            RefreshAllGrids()
            Send3DModel()
            SetStatus("Đã mở: " & dlg.FileName)
        Catch ex As Exception
            MessageBox.Show("Lỗi mở file: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ts_Save_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(_filePath) Then
            ts_SaveAs_Click(sender, e)
        Else
            SaveToFile(_filePath)
        End If
    End Sub

    ''' <summary>
    ''' The suggested name is the current file name, or "BeNuoc" for an unsaved model. Cancelling
    ''' leaves _filePath unchanged.
    ''' </summary>
    Private Sub ts_SaveAs_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New SaveFileDialog With {
            .Filter = "Bể Nước 3D (*.bn3d)|*.bn3d",
            .Title = "Lưu file bể nước",
            .FileName = If(String.IsNullOrEmpty(_filePath), "BeNuoc", Path.GetFileNameWithoutExtension(_filePath))
        }
        If dlg.ShowDialog() <> True Then Return
        _filePath = dlg.FileName
        SaveToFile(_filePath)
    End Sub

    ''' <summary>
    ''' Uses the same serialiser as AutoSaveState, only indented, so a .bn3d file and the autosave
    ''' file share one format.
    ''' </summary>
    Private Sub SaveToFile(filePath As String)
        Try
            Dim json As String = JsonConvert.SerializeObject(_grid, Formatting.Indented)
            File.WriteAllText(filePath, json, System.Text.Encoding.UTF8)
            Me.Title = "vallaVan — " & Path.GetFileNameWithoutExtension(filePath)
            SetStatus("Đã lưu: " & filePath)
        Catch ex As Exception
            MessageBox.Show("Lỗi lưu file: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The four view buttons send fixed mode strings to the page's setViewMode; before the page is
    ''' ready they do nothing.
    ''' </summary>
    Private Sub btnView3D_Click(sender As Object, e As RoutedEventArgs)
        SendViewCommand("view3d")
    End Sub
    Private Sub btnViewPlan_Click(sender As Object, e As RoutedEventArgs)
        SendViewCommand("viewPlan")
    End Sub
    Private Sub btnViewX_Click(sender As Object, e As RoutedEventArgs)
        SendViewCommand("viewSectionX")
    End Sub
    Private Sub btnViewY_Click(sender As Object, e As RoutedEventArgs)
        SendViewCommand("viewSectionY")
    End Sub

    ''' <summary>
    ''' Shared by the visibility checkboxes. The _isLoaded guard suppresses the events raised while
    ''' the window initialises.
    ''' </summary>
    Private Sub VisibilityChanged(sender As Object, e As RoutedEventArgs)
        If Not _isLoaded Then Return
        SendVisibility()
    End Sub

    Private Sub SendViewCommand(cmd As String)
        If Not _webReady Then Return
        webView3D.CoreWebView2.ExecuteScriptAsync($"setViewMode('{cmd}');")
    End Sub

    ''' <summary>
    ''' IsChecked is a nullable Boolean, so an indeterminate checkbox is sent as JSON null.
    ''' </summary>
    Private Sub SendVisibility()
        If Not _webReady Then Return
        Dim v = New With {
            .showWalls = chk_ShowWalls.IsChecked,
            .showBase = chk_ShowBase.IsChecked,
            .showLid = chk_ShowLid.IsChecked,
            .showGrid = chk_ShowGrid.IsChecked
        }
        webView3D.CoreWebView2.ExecuteScriptAsync($"setVisibility({JsonConvert.SerializeObject(v)});")
    End Sub

    ''' <summary>
    ''' Text that does not parse, or a value of zero or less, is ignored, and the previous height
    ''' stays in the model while the box shows the typed text.
    ''' </summary>
    Private Sub txtTankHeight_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtTankHeight.Text, val) AndAlso val > 0 Then
            _grid.TankHeight = val
            lblTankHeightY.Text = val.ToString("N0")
            UpdateSizeInfo()
            Send3DModel()
        End If
    End Sub

    ''' <summary>
    ''' Appends after the last axis. The new axis has spacing 3000 when axes exist, otherwise 0 at
    ''' coordinate 0. For example, axes at 0 and 4000 give a new axis at 7000 with spacing 3000. The
    ''' size label is not refreshed here.
    ''' </summary>
    Private Sub btnXAdd_Click(sender As Object, e As RoutedEventArgs)
        Dim newId = _grid.NextAxisXName()
        Dim lastCoord = If(_grid.AxesX.Count > 0, _grid.AxesX.Last().Coordinate, 0)
        Dim defSpacing As Double = If(_grid.AxesX.Count > 0, 3000, 0)
        _grid.AxesX.Add(New WallAxis With {
            .Id = newId, .Name = newId,
            .Spacing = defSpacing, .Coordinate = lastCoord + defSpacing, .SectionB = 200
        })
        RefreshDgX()
        Send3DModel()
    End Sub

    ''' <summary>
    ''' Requires a selected row and refuses when two or fewer axes remain. The selected index is
    ''' used directly as the list index, because the DataGrid is bound to the list itself.
    ''' </summary>
    Private Sub btnXDel_Click(sender As Object, e As RoutedEventArgs)
        If dgX.SelectedIndex < 0 Then Return
        If _grid.AxesX.Count <= 2 Then
            MessageBox.Show("Bể cần ít nhất 2 trục X.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information) : Return
        End If
        _grid.AxesX.RemoveAt(dgX.SelectedIndex)
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshDgX()
        Send3DModel()
    End Sub

    ''' <summary>
    ''' Swaps with the previous axis, then runs RecalcCoordinates on the reordered list. The
    ''' selection is set after RefreshDgX, because rebinding clears it.
    ''' </summary>
    Private Sub btnXUp_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = dgX.SelectedIndex
        If idx <= 0 Then Return
        Dim tmp = _grid.AxesX(idx)
        _grid.AxesX(idx) = _grid.AxesX(idx - 1)
        _grid.AxesX(idx - 1) = tmp
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshDgX()
        dgX.SelectedIndex = idx - 1
        Send3DModel()
    End Sub

    ''' <summary>
    ''' The last row cannot move down; idx must be below Count - 1.
    ''' </summary>
    Private Sub btnXDown_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = dgX.SelectedIndex
        If idx < 0 OrElse idx >= _grid.AxesX.Count - 1 Then Return
        Dim tmp = _grid.AxesX(idx)
        _grid.AxesX(idx) = _grid.AxesX(idx + 1)
        _grid.AxesX(idx + 1) = tmp
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshDgX()
        dgX.SelectedIndex = idx + 1
        Send3DModel()
    End Sub

    Private Sub btnXFromCAD_Click(sender As Object, e As RoutedEventArgs)
        MessageBox.Show("Tính năng lấy từ AutoCAD sẽ được bổ sung ở phiên bản tiếp theo.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ''' <summary>
    ''' Column 0 writes the trimmed text to both Id and Name. Column 1 accepts a Spacing of 0 or
    ''' more. Column 2 accepts a SectionB above 0. Invalid numbers are silently ignored. The
    ''' recalculation and rebinding are queued until after the edit commits, because replacing
    ''' ItemsSource while the DataGrid is still in edit mode is not allowed.
    ''' </summary>
    Private Sub dgX_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction = DataGridEditAction.Cancel Then Return
        Dim txt = TryCast(e.EditingElement, TextBox)
        If txt Is Nothing Then Return
        Dim axis = CType(e.Row.Item, WallAxis)
        Select Case dgX.Columns.IndexOf(e.Column)
            Case 0 : axis.Id = txt.Text.Trim() : axis.Name = txt.Text.Trim()
            Case 1 : Dim v As Double : If Double.TryParse(txt.Text, v) AndAlso v >= 0 Then axis.Spacing = v
            Case 2 : Dim c As Double : If Double.TryParse(txt.Text, c) AndAlso c > 0 Then axis.SectionB = c
        End Select
        Dispatcher.BeginInvoke(New Action(Sub()
                                              _grid.RecalcCoordinates(_grid.AxesX)
                                              RefreshDgX() : UpdateSizeInfo() : Send3DModel()
                                          End Sub))
    End Sub

    Private Sub btnYAdd_Click(sender As Object, e As RoutedEventArgs)
        Dim newId = _grid.NextAxisYName()
        Dim lastCoord = If(_grid.AxesY.Count > 0, _grid.AxesY.Last().Coordinate, 0)
        Dim defSpacing As Double = If(_grid.AxesY.Count > 0, 3000, 0)
        _grid.AxesY.Add(New WallAxis With {
            .Id = newId, .Name = newId,
            .Spacing = defSpacing, .Coordinate = lastCoord + defSpacing, .SectionB = 200
        })
        RefreshDgY()
        Send3DModel()
    End Sub

    Private Sub btnYDel_Click(sender As Object, e As RoutedEventArgs)
        If dgY.SelectedIndex < 0 Then Return
        If _grid.AxesY.Count <= 2 Then
            MessageBox.Show("Bể cần ít nhất 2 trục Y.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information) : Return
        End If
        _grid.AxesY.RemoveAt(dgY.SelectedIndex)
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshDgY()
        Send3DModel()
    End Sub

    Private Sub btnYUp_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = dgY.SelectedIndex
        If idx <= 0 Then Return
        Dim tmp = _grid.AxesY(idx)
        _grid.AxesY(idx) = _grid.AxesY(idx - 1)
        _grid.AxesY(idx - 1) = tmp
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshDgY()
        dgY.SelectedIndex = idx - 1
        Send3DModel()
    End Sub

    Private Sub btnYDown_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = dgY.SelectedIndex
        If idx < 0 OrElse idx >= _grid.AxesY.Count - 1 Then Return
        Dim tmp = _grid.AxesY(idx)
        _grid.AxesY(idx) = _grid.AxesY(idx + 1)
        _grid.AxesY(idx + 1) = tmp
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshDgY()
        dgY.SelectedIndex = idx + 1
        Send3DModel()
    End Sub

    Private Sub btnYFromCAD_Click(sender As Object, e As RoutedEventArgs)
        MessageBox.Show("Tính năng lấy từ AutoCAD sẽ được bổ sung ở phiên bản tiếp theo.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ''' <summary>
    ''' Same rules as dgX_CellEditEnding, applied to the Y axes and dgY.
    ''' </summary>
    Private Sub dgY_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction = DataGridEditAction.Cancel Then Return
        Dim txt = TryCast(e.EditingElement, TextBox)
        If txt Is Nothing Then Return
        Dim axis = CType(e.Row.Item, WallAxis)
        Select Case dgY.Columns.IndexOf(e.Column)
            Case 0 : axis.Id = txt.Text.Trim() : axis.Name = txt.Text.Trim()
            Case 1 : Dim v As Double : If Double.TryParse(txt.Text, v) AndAlso v >= 0 Then axis.Spacing = v
            Case 2 : Dim c As Double : If Double.TryParse(txt.Text, c) AndAlso c > 0 Then axis.SectionB = c
        End Select
        Dispatcher.BeginInvoke(New Action(Sub()
                                              _grid.RecalcCoordinates(_grid.AxesY)
                                              RefreshDgY() : UpdateSizeInfo() : Send3DModel()
                                          End Sub))
    End Sub

    ''' <summary>
    ''' Slab thickness must be above 0. The two extra-width fields below also accept 0. None of
    ''' these four handlers updates the size label.
    ''' </summary>
    Private Sub txtBaseThick_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtBaseThick.Text, val) AndAlso val > 0 Then
            _grid.DefaultBaseThickness = val
            Send3DModel()
        End If
    End Sub

    Private Sub txtLidThick_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtLidThick.Text, val) AndAlso val > 0 Then
            _grid.DefaultLidThickness = val
            Send3DModel()
        End If
    End Sub

    Private Sub txtBaseExtra_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtBaseExtra.Text, val) AndAlso val >= 0 Then
            _grid.BaseExtraWidth = val
            Send3DModel()
        End If
    End Sub

    Private Sub txtLidExtra_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtLidExtra.Text, val) AndAlso val >= 0 Then
            _grid.LidExtraWidth = val
            Send3DModel()
        End If
    End Sub

    ''' <summary>
    ''' Turning the lid off clears cH_NAP_V on every stored wall design and autosaves. Turning it
    ''' back on leaves those flags False.
    ''' </summary>
    Private Sub chkHasLid_Changed(sender As Object, e As RoutedEventArgs)
        If Not _isLoaded Then Return
        _grid.HasLid = chkHasLid.IsChecked.Value
        pnlLidOptions.Visibility = If(_grid.HasLid, Visibility.Visible, Visibility.Collapsed)

        ' Bỏ cờ có nắp ở các vách nếu nắp bị tắt
        If Not _grid.HasLid Then
            For Each wd In _grid.WallDesigns.Values
                wd.cH_NAP_V = False
            Next
            AutoSaveState()
        End If

        Send3DModel()
    End Sub

    Private Sub btnRebuildModel_Click(sender As Object, e As RoutedEventArgs)
        Send3DModel()
        SetStatus("Đã cập nhật mô hình 3D")
    End Sub

    ''' <summary>
    ''' The window is hidden while the drawing routine runs in AutoCAD with the current grid, and
    ''' shown again once the routine returns.
    ''' </summary>
    Private Sub btnExportSectionXY_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        WallDrawModule_Be3D.VeMatCatGhep_CaHai(_grid)
        Me.Show()
    End Sub

    Private Sub btnShopThepVach_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        ShopThepModule_Be3D.XuatShopThepVachBe(_grid)
        Me.Show()
    End Sub

    ''' <summary>
    ''' The quantity routine runs only when Kiem_Tra_Ban_Quyen99 returns True; otherwise the
    ''' Active_main form is shown as an AutoCAD modal dialog.
    ''' </summary>
    Private Sub btnExportQuantity_Click(sender As Object, e As RoutedEventArgs)
        Dim frmActive As New Active_main()
        If frmActive.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmActive)
        Else
            KL_Main_Be3D.TinhVaHienThi(_grid)
        End If
    End Sub

    ''' <summary>
    ''' Filled by btnCapture_Click and consumed by the page's later "saveImage" message. The capture
    ''' is a two-step round trip.
    ''' </summary>
    Private _pendingSaveImagePath As String = ""

    ''' <summary>
    ''' The path is chosen first. The page then renders and answers asynchronously with base64 PNG
    ''' data, which OnWebMessage writes to this path.
    ''' </summary>
    Private Sub btnCapture_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then Return
        Dim dlg As New SaveFileDialog With {
            .Filter = "PNG (*.png)|*.png",
            .Title = "Lưu ảnh 3D",
            .FileName = "BeNuoc_3D"
        }
        If dlg.ShowDialog() <> True Then Return
        _pendingSaveImagePath = dlg.FileName
        webView3D.CoreWebView2.ExecuteScriptAsync("captureImage();")
    End Sub

    ''' <summary>
    ''' The list window's highlight requests are forwarded to the viewer while it is open. The empty
    ''' list sent after the dialog closes clears any highlight left behind.
    ''' </summary>
    Private Sub btnDesignWall_Click(sender As Object, e As RoutedEventArgs)
        If _grid Is Nothing Then
            MessageBox.Show("Chưa có dữ liệu lưới bể. Vui lòng tạo hoặc mở file bể trước.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        Dim wlWin As New WallListWindow(_grid) With {.Owner = Me}
        AddHandler wlWin.HighlightWallRequested, Sub(panelIds) HighlightWallsIn3D(panelIds)
        wlWin.ShowDialog()
        HighlightWallsIn3D(New List(Of String)())
    End Sub

    ''' <summary>
    ''' The openings window edits the shared grid directly, so the model is saved and resent after
    ''' it closes, whatever the user did in it.
    ''' </summary>
    Private Sub btnOpeningsList_Click(sender As Object, e As RoutedEventArgs)
        If _grid Is Nothing Then
            MessageBox.Show("Chưa có dữ liệu lưới bể. Vui lòng tạo hoặc mở file bể trước.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        Dim winOpenings As New OpeningsListWindow(_grid) With {.Owner = Me}
        winOpenings.ShowDialog()
        AutoSaveState()
        Send3DModel()
    End Sub

    Private Sub HighlightWallsIn3D(panelIds As List(Of String))
        If Not _webReady Then Return
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(panelIds)
        webView3D.CoreWebView2.ExecuteScriptAsync($"highlightWalls({json});")
    End Sub

    ''' <summary>
    ''' Returns the stored design for a wall segment, or a new one that is not yet stored; callers
    ''' store it under wd.DictKey, which must equal the key built here for later lookups to find it.
    ''' The first and last axis in a direction get the edge label, the others the middle label. For
    ''' example, with three X axes, indexes 0 and 2 are edge walls and index 1 is a middle wall. An
    ''' unknown axis or a direction other than "X" or "Y" returns Nothing.
    ''' </summary>
    Private Function GetOrCreateWallDesign(dir As String, axisId As String, Optional panelId As String = "") As WallDesignData
        If _grid Is Nothing Then Return Nothing

        Dim tK As Integer = _grid.AxesX.Count
        Dim tD As Integer = _grid.AxesY.Count
        Dim ltV As String
        Dim B_THANH_V As Double
        Dim idx As Integer
        If dir = "X" Then
            Dim ax = _grid.AxesX.FirstOrDefault(Function(a) a.Id = axisId)
            If ax Is Nothing Then Return Nothing
            idx = _grid.AxesX.IndexOf(ax)
            ltV = If(idx = 0 OrElse idx = tK - 1, "Vách biên", "Vách giữa")
            B_THANH_V = ax.SectionB
        ElseIf dir = "Y" Then
            Dim ay = _grid.AxesY.FirstOrDefault(Function(a) a.Id = axisId)
            If ay Is Nothing Then Return Nothing
            idx = _grid.AxesY.IndexOf(ay)
            ltV = If(idx = 0 OrElse idx = tD - 1, "Vách biên", "Vách giữa")
            B_THANH_V = ay.SectionB
        Else
            Return Nothing
        End If

        ' --- Tìm đoạn tường từ panelId (id chính xác của mesh được click) ---
        ' panelId format: dir_AXISID_segStartId_segEndId (ví dụ "X_2_3_4")
        Dim seg As WallSegmentInfo = Nothing
        If Not String.IsNullOrEmpty(panelId) Then
            ' Parts 2 and 3 of the mesh id are taken as the segment's start and end ids. For
            ' example, "X_2_3_4" yields start "3" and end "4".
            Dim pparts = panelId.Split("_"c)
            If pparts.Length >= 4 Then
                seg = _grid.FindSegmentForPanel(dir, axisId, pparts(2), pparts(3))
            End If
        End If

        ' Fallback: nếu không tìm được từ panelId, thử tìm đoạn đầu tiên của trục
        If seg Is Nothing Then
            seg = _grid.GetWallSegments(dir, axisId).FirstOrDefault()
        End If

        ' With no segment found, both ids are empty and the length is 0, giving a key such as
        ' "X_A__".
        Dim segStartId As String = If(seg IsNot Nothing, seg.StartId, "")
        Dim segEndId As String = If(seg IsNot Nothing, seg.EndId, "")
        Dim segLength As Double = If(seg IsNot Nothing, seg.Length, 0)

        ' The segment number is appended only when the axis has more than one segment. For
        ' example, axis "2" split in three gives names like "Tường T2-1".
        Dim tName As String = "Tường T" & axisId &
            If(seg IsNot Nothing AndAlso seg.TotalSegCount > 1, "-" & seg.SegIndex, "")

        ' ── Vách cuối được đánh dấu đối xứng (mirrored) ──
        ' Vách cuối (axisIndex = tK-1) theo X và vách cuối (axisIndexY = tD-1) theo Y.
        Dim isEndWallX As Boolean = (dir = "X" AndAlso idx = tK - 1 AndAlso tK > 1)
        Dim isMirrored As Boolean = isEndWallX OrElse (dir = "Y" AndAlso idx = tD - 1 AndAlso tD > 1)

        ' ── dictKey theo đoạn tường ──
        Dim dictKey As String = dir & "_" & axisId & "_" & segStartId & "_" & segEndId

        ' An existing design gets IsMirrored recomputed, because the axis order may have changed
        ' since it was stored.
        If _grid.WallDesigns.ContainsKey(dictKey) Then
            Dim ex = _grid.WallDesigns(dictKey)
            ex.IsMirrored = isMirrored
            Return ex
        End If

        Dim wd As New vallavan.BE_NUOC_3D.WallDesignData With {
            .AxisId = axisId,
            .AxisDir = dir,
            .SegStartId = segStartId,
            .SegEndId = segEndId,
            .IsMirrored = isMirrored,
            .LOAI_VACH = ltV,
            .Ten_V = tName,
            .L_V = segLength,
            .B_THANH_V = B_THANH_V,
            .CDD_V = _grid.TankHeight,
            .H_NAP_V = _grid.DefaultLidThickness,
            .H_DAY_V = _grid.DefaultBaseThickness,
            .CDN_V = 0,
            .SL_V = 1,
            .cH_NAP_V = _grid.HasLid
        }

        Return wd
    End Function

    ''' <summary>
    ''' The key and name are captured before the dialog, which receives wd and the grid. The design
    ''' is stored under the captured key, and only on OK, so cancelling a brand-new design leaves
    ''' nothing in WallDesigns.
    ''' </summary>
    Private Sub OpenWallDesignById(dir As String, axisId As String, Optional panelId As String = "")
        Dim wd = GetOrCreateWallDesign(dir, axisId, panelId)
        If wd Is Nothing Then Return

        Dim savedKey As String = wd.DictKey
        Dim savedTen As String = wd.Ten_V

        Dim win As New WallDesignWindow(wd, _grid) With {.Owner = Me}
        If win.ShowDialog() = True Then
            wd.IsDesigned = True
            _grid.WallDesigns(savedKey) = wd
            AutoSaveState()
            SetStatus("Đã lưu thiết kế: " & savedTen)
        End If
    End Sub

    ''' <summary>
    ''' Xử lý yêu cầu thêm ô thủng từ JS: openId là userData.id của mesh được click,
    ''' dùng để tìm CHÍNH XÁC đoạn tường vật lý (không nhầm sang đoạn khác cùng trục).
    ''' </summary>
    Private Sub OnAddOpeningRequest(openType As String, openDir As String, openAxisId As String, openId As String)
        Try
            If openType = "wall" Then
                Dim wd = GetOrCreateWallDesign(openDir, openAxisId, openId)
                If wd Is Nothing Then Return
                Dim win As New OpeningEditWindow("Wall", Nothing, Nothing) With {.Owner = Me}
                ' The opening is added only when the dialog returns True and also reports Saved.
                If win.ShowDialog() = True AndAlso win.Saved Then
                    wd.WallOpenings.Add(win.WallData)
                    ' QUAN TRỌNG: Gán lại WallDesigns(DictKey) để đảm bảo cập nhật
                    _grid.WallDesigns(wd.DictKey) = wd
                    AutoSaveState()
                    Send3DModel()
                    SetStatus("Đã thêm ô thủng cho " & wd.Ten_V)
                End If

            ElseIf openType = "lid" Then
                Dim win As New OpeningEditWindow("Lid", Nothing, Nothing) With {.Owner = Me}
                If win.ShowDialog() = True AndAlso win.Saved Then
                    _grid.LidOpenings.Add(win.LidData)
                    AutoSaveState()
                    Send3DModel()
                    SetStatus("Đã thêm ô thủng nắp bể")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Lỗi khi thêm ô thủng: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any material other than "Gạch", including an unset one, becomes "Gạch", and "Gạch" becomes
    ''' "Bê tông". The design is stored even when it was just created, so toggling adds it to
    ''' WallDesigns.
    ''' </summary>
    Private Sub OnToggleWallMaterialRequest(matDir As String, matAxisId As String, matId As String)
        Try
            ' Kích hoạt hoặc tạo mới WallDesign cho vách này
            Dim wd = GetOrCreateWallDesign(matDir, matAxisId, matId)
            If wd Is Nothing Then Return

            ' Đổi vật liệu
            wd.VatLieu = If(wd.VatLieu = "Gạch", "Bê tông", "Gạch")

            _grid.WallDesigns(wd.DictKey) = wd
            AutoSaveState()
            Send3DModel()
            SetStatus("Đã chuyển " & wd.Ten_V & " thành " & wd.VatLieu)
        Catch ex As Exception
            MessageBox.Show("Lỗi khi đổi vật liệu tường: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog works on the grid's steel objects, and the state is autosaved however it closes.
    ''' A requested drawing is not made here; the panels are regenerated and the drawing waits for
    ''' AutoCAD's next Idle event.
    ''' </summary>
    Private Sub btnDesignSlab_Click(sender As Object, e As RoutedEventArgs)
        Dim winSlab As New SlabDesignWindow(_grid.SteelBase, _grid.SteelLid, _grid) With {.Owner = Me}
        winSlab.ShowDialog()
        AutoSaveState()

        If winSlab.Saved Then SetStatus("Đã lưu thiết kế thép đáy / nắp bể.")

        If winSlab.PendingDraw.HasValue Then
            EnsureSlabPanels()
            _pendingSlabType = winSlab.PendingDraw.Value
            AddHandler Application.Idle, AddressOf OnIdleDrawSlab
        End If
    End Sub

    Private _pendingSlabType As SlabDrawModule_Be3D.SlabBeType? = Nothing

    ''' <summary>
    ''' Unhooks itself first, so it runs once per request. It hands the slab type, steel data and
    ''' grid to the command through shared fields on Cmd_BeNuoc3D, then queues the command string;
    ''' the trailing space submits it. With no active document nothing is queued, but the shared
    ''' fields stay set.
    ''' </summary>
    Private Sub OnIdleDrawSlab(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf OnIdleDrawSlab
        If Not _pendingSlabType.HasValue Then Return

        Dim slabType = _pendingSlabType.Value
        _pendingSlabType = Nothing

        Cmd_BeNuoc3D.PendingSlabDraw = slabType
        Cmd_BeNuoc3D.PendingSlabBase = _grid.SteelBase
        Cmd_BeNuoc3D.PendingSlabLid = _grid.SteelLid
        Cmd_BeNuoc3D.PendingSlabGrid = _grid

        Dim doc = Application.DocumentManager.MdiActiveDocument
        doc?.SendStringToExecute("VE_THEP_BE3D_INT_VALLAVAN ", True, False, True)
    End Sub

    ''' <summary>
    ''' Recalculates both axis lists, rebinds the grids, refills the controls and updates the size
    ''' label. It does not send the model.
    ''' </summary>
    Private Sub RefreshAllGrids()
        _grid.RecalcCoordinates(_grid.AxesX)
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshDgX() : RefreshDgY() : SyncUIFromGrid() : UpdateSizeInfo()
    End Sub

    ''' <summary>
    ''' Setting ItemsSource to Nothing first makes the DataGrid re-read the list; assigning the same
    ''' list instance again would not refresh the rows.
    ''' </summary>
    Private Sub RefreshDgX()
        dgX.ItemsSource = Nothing : dgX.ItemsSource = _grid.AxesX
    End Sub
    Private Sub RefreshDgY()
        dgY.ItemsSource = Nothing : dgY.ItemsSource = _grid.AxesY
    End Sub

    ''' <summary>
    ''' Restores the previous flag value instead of forcing True, so a call made before loading
    ''' finishes leaves it False. The "N0" format adds group separators, for example 3000 as "3,000"
    ''' in an en-US culture, and Double.TryParse in the handlers accepts them back.
    ''' </summary>
    Private Sub SyncUIFromGrid()
        Dim wasLoaded As Boolean = _isLoaded
        _isLoaded = False
        txtTankHeight.Text = _grid.TankHeight.ToString("N0")
        lblTankHeightY.Text = _grid.TankHeight.ToString("N0")
        txtBaseThick.Text = _grid.DefaultBaseThickness.ToString("N0")
        txtLidThick.Text = _grid.DefaultLidThickness.ToString("N0")
        txtBaseExtra.Text = _grid.BaseExtraWidth.ToString("N0")
        txtLidExtra.Text = _grid.LidExtraWidth.ToString("N0")
        chkHasLid.IsChecked = _grid.HasLid
        pnlLidOptions.Visibility = If(_grid.HasLid, Visibility.Visible, Visibility.Collapsed)
        ' Hiển thị các tham số mặc định
        txtCover.Text = _grid.NorlazoVeThep.ToString("N0")
        txtTyLe.Text = _grid.TyLeBanVe.ToString("N0")
        txtBeTongLot.Text = _grid.ChieuDayBeTongLot.ToString("N0")
        _isLoaded = wasLoaded
    End Sub

    ' ── Sự kiện tham số mặc định ──
    Private Sub txtCover_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtCover.Text, val) AndAlso val > 0 Then _grid.NorlazoVeThep = val
    End Sub

    Private Sub txtTyLe_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtTyLe.Text, val) AndAlso val > 0 Then _grid.TyLeBanVe = val
    End Sub

    Private Sub txtBeTongLot_Changed(sender As Object, e As TextChangedEventArgs)
        If Not _isLoaded Then Return
        Dim val As Double
        If Double.TryParse(txtBeTongLot.Text, val) AndAlso val >= 0 Then _grid.ChieuDayBeTongLot = val
    End Sub

    ''' <summary>
    ''' The last axis coordinates are used as the plan sizes, which equal the overall extents when
    ''' the first axis sits at 0. For the default grid this gives 4.00 m × 3.00 m × 3.00 m.
    ''' </summary>
    Private Sub UpdateSizeInfo()
        If _grid.AxesX.Count < 2 OrElse _grid.AxesY.Count < 2 Then
            lblSizeInfo.Text = "Cần ít nhất 2 trục X và 2 trục Y" : Return
        End If
        Dim W = _grid.AxesX.Last().Coordinate
        Dim L = _grid.AxesY.Last().Coordinate
        lblSizeInfo.Text = $"Kích thước bể: {W / 1000:F2} m × {L / 1000:F2} m × {_grid.TankHeight / 1000:F2} m" &
            $"{vbCrLf}Trục X: {_grid.AxesX.Count} trục | Trục Y: {_grid.AxesY.Count} trục" &
            $"{vbCrLf}Đáy: {_grid.DefaultBaseThickness:N0} mm" &
            If(_grid.HasLid, $" | Nắp: {_grid.DefaultLidThickness:N0} mm", " | Bể hở (không nắp)")
    End Sub

    ''' <summary>
    ''' Failures are ignored, so a status update never breaks the calling handler.
    ''' </summary>
    Private Sub SetStatus(msg As String)
        Try : lblStatus.Text = msg : Catch : End Try
    End Sub

    ''' <summary>
    ''' Strips the PNG data-URL prefix when present and decodes the rest. Bad base64 or a write
    ''' error is reported in the status bar instead of a dialog.
    ''' </summary>
    Private Sub SaveImageFromBase64(b64 As String, imgPath As String)
        Try
            Dim raw As String = b64.Replace("data:image/png;base64,", "")
            File.WriteAllBytes(imgPath, Convert.FromBase64String(raw))
            SetStatus("Đã lưu ảnh: " & imgPath)
        Catch ex As Exception
            SetStatus("Lỗi lưu ảnh: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An Async Sub event handler. The WebView2 profile lives in a temp subfolder. If
    ''' initialisation fails, the navigation block is skipped, but the code from HookEvents on still
    ''' runs, so the grids, AutoCAD hookups and model are set up without a viewer.
    ''' </summary>
    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetStatus("Đang khởi tạo WebView2...")
        Try
            Dim userDataPath As String = Path.Combine(Path.GetTempPath(), "vallaVan", "WebView2Data_Be")
            Directory.CreateDirectory(userDataPath)
            Dim env = Await CoreWebView2Environment.CreateAsync(Nothing, userDataPath, Nothing)
            Await webView3D.EnsureCoreWebView2Async(env)
        Catch ex As Exception
            SetStatus("Lỗi WebView2 init: " & ex.Message)
            GoTo HookEvents
        End Try

        Try
            AddHandler webView3D.CoreWebView2.WebMessageReceived, AddressOf OnWebMessage
            AddHandler webView3D.CoreWebView2.NavigationCompleted, AddressOf OnNavCompleted
            If Directory.Exists(_dataPath) Then
                Dim htmlPath As String = Path.Combine(_dataPath, "index_be3d.html")
                SetStatus("Load: " & htmlPath)
                webView3D.Source = New Uri(htmlPath)
            Else
                SetStatus("Thiếu WebAssets: " & _dataPath)
            End If
        Catch ex As Exception
            SetStatus("Lỗi WebView2 setup: " & ex.Message)
        End Try

HookEvents:
        ' The DataGrid edit handlers are attached here, in code, so they are connected once per
        ' load.
        AddHandler dgX.CellEditEnding, AddressOf dgX_CellEditEnding
        AddHandler dgY.CellEditEnding, AddressOf dgY_CellEditEnding

        ' ── Theo dõi AutoCAD thoát và đổi bản vẽ ──
        AddHandler Application.QuitWillStart, AddressOf OnAutoCADQuit
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf OnDocumentChanging
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentChanging

        InitDefaultGrid()
        _isLoaded = True
        ' _isLoaded is already True here, but SyncUIFromGrid clears it while it fills the text
        ' boxes and checkbox, so their Changed handlers do not parse the "N0" text back into
        ' _grid. A fractional value such as 250.4 keeps its precision.
        RefreshAllGrids()
        ' Restore runs after the default grid exists, so it replaces the default only when an
        ' autosave file is present and can be read.
        AutoRestoreState()
    End Sub

    ''' <summary>
    ''' After a successful navigation, waits two seconds for the page's "ready" message. If none has
    ''' arrived by then, the page is treated as ready and the model is sent anyway.
    ''' </summary>
    Private Async Sub OnNavCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs)
        If Not e.IsSuccess Then
            SetStatus("Nav lỗi: " & e.HttpStatusCode)
            Return
        End If
        SetStatus("Page loaded — chờ JS ready...")
        Await Task.Delay(2000)
        If Not _webReady Then
            _webReady = True
            Send3DModel()
        End If
    End Sub
End Class
