Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms

Public Class GameEngine
    Private _doc As Document
    Private _tm As TransientManager
    Dim _player As Player
    Dim _obstacles As List(Of Obstacle)
    Dim _isRunning As Boolean
    Dim _score As Integer
    Private _lastTime As Long
    Private _stopwatch As Stopwatch
    Private _rng As Random
    Private _integerIds As IntegerCollection
    Private _soundManager As SoundManager
    Private _weatherManager As WeatherManager
    Private _gameTime As Double = 0.0
    Private _oldUcsIcon As Integer
    Private _oldGridMode As Integer
    Dim _playerData As PlayerData
    Dim _scoreManager As ScoreManager
    Dim _state As GameState ' Quản lý trạng thái
    Dim _isNewRecord As Boolean = False
    Private _uiEntities As Dictionary(Of String, Entity)
    Private _uiIds As IntegerCollection
    Private _uiHashes As New IntegerCollection()
    Private _gameOverTime As Long = 0   ' Tránh spam phím khi chết
    ' ================= BIẾN CẤU HÌNH ĐỘ KHÓ =================
    Dim _gravity As Double = -400.0
    Dim _jumpForce As Double = 120.0
    Dim _scrollSpeed As Double
    Dim _obstacleSpacing As Double
    Dim _obstacleGap As Double
    Dim _currentLevel As Integer
    Dim _startLevel As Integer
    Dim _obstaclesPassedThisLevel As Integer = 0 ' Đếm số lượng đã vượt
    Dim _levelUpThreshold As Integer = 5         ' Cần vượt qua norlazo nhiêu cái để lên cấp?
    Dim _levelUpMessageTime As Long = 0
    Private _phrases As String() = New String() {"SỬA LẠI THEO KIẾN TRÚC MỚI EM NHÉ!", "ÁM ẢNH CÁI 'FATAL ERROR' @~@", "NOT RESPONDING LÀ GÌ VẬY TA :(",
        "THÔI XONG, VẼ CẢ BUỔI QUÊN SAVE ;)", "MỞ LẠI KHÔNG THẤY PHẦN ĐÃ VẼ ĐÂU ^_^", "SAO LẠI TREO ĐÚNG LÚC THẾ NÀY!",
        "MỞ CÁI FILE MÀ CHỜ ĐẾN TÀN PHAI NHAN SẮC", "DẠ LÚC BÓC EM THIẾU CHÚT THÉP THÔI Ạ :)",
        "CÁI NÀY LÀ FINAL CUỐI CHƯA TA :))", "SỢ NHẤT CÂU 'CÁI NÀY VẼ NHANH MÀ' CỦA SẾP",
        "ĐỪNG HỎI 'XONG CHƯA EM' NỮA", "MẤT ĐIỆN, SÁNG GIỜ EM CHƯA SAVE RỒI ;)", "KHÁCH GIỤC LÀM MÀ 'CHƯA CHUYỂN TẠM ỨNG'",
        "ĐÒI 'GIÁ RẺ MÀ PHẢI ĐẸP'", "SAO IN BẢN VẼ MỜ THẾ, DẠ EM SAI PLOT STYLE!", "SẾP: EM TỐI ƯU THÉP CÁI DA NÀY NHÉ!",
        "ANH THẤY 'PHƯƠNG ÁN CŨ' ĐẸP HƠN!", "SẾP MUA CHO ANH EM LISP VALLAVAN ĐI Ạ",
        "FILE LỖI. SẾP CỨU EM :(", "VALLAVAN CÓ SHOP THÉP ĐƯỢC KHÔNG SẾP",
        "ĐANG IN HỒ SƠ THẦU THÌ 'KẸT GIẤY' !", "MÁY TREO ĐÚNG LÚC THẬT",
        "FILE EM BỊ VI RÚT ĂN RỒI SẾP Ạ :(", "EM BỊ LỖI FONT, SẾP CHO EM XIN FONT CAD",
        "VẼ TAY LÂU QUÁ SẾP ƠI, MUA VALLAVAN ĐI", "NAY TĂNG CA NHÉ EM @_@",
        "SÁNG MAI NỘP EM NHÉ!", "VẼ MÓNG CỌC LỆNH GÌ VẬY SẾP",
        "LẠI HỌP, THỜI GIAN ĐÂU MÀ VẼ!", "TẾT NÀY CÓ LƯƠNG THÁNG 13 KHÔNG SẾP", "SẾP: CÁI NÀY VẼ NHANH MÀ EM!", "SẾP: SỬA LẠI NHÉ, VƯỚNG ME"}
    ' Constructor nhận thêm Level
    Public Sub New(doc As Document, level As Integer, data As PlayerData, mgr As ScoreManager)
        _doc = doc
        _tm = TransientManager.CurrentTransientManager
        _stopwatch = New Stopwatch()
        _rng = New Random()
        _integerIds = New IntegerCollection()
        _uiIds = New IntegerCollection()
        _uiEntities = New Dictionary(Of String, Entity)()
        _soundManager = New SoundManager()
        _weatherManager = New WeatherManager(_doc)
        _playerData = data
        _scoreManager = mgr
        _currentLevel = level
        _startLevel = level
        ' Cấu hình thông số theo Level được chọn
        ConfigureLevel(level)
    End Sub
    Private Sub ConfigureLevel(level As Integer)
        ' Mỗi level tăng tốc độ và giảm khe hở nhẹ
        Select Case level
            Case 1
                _scrollSpeed = 30.0 : _obstacleGap = 90.0 : _obstacleSpacing = 150.0
                _levelUpThreshold = 10 ' Level 1 vượt 10 dây là lên 2
            Case 2
                _scrollSpeed = 35.0 : _obstacleGap = 84.0 : _obstacleSpacing = 142.0
                _levelUpThreshold = 10 ' Level 2 vượt 10 dây là lên 3
            Case 3
                _scrollSpeed = 41.0 : _obstacleGap = 79.0 : _obstacleSpacing = 134.0
                _levelUpThreshold = 10 ' Level 3 vượt 10 dây là lên 4
            Case 4
                _scrollSpeed = 46.0 : _obstacleGap = 73.0 : _obstacleSpacing = 126.0
                _levelUpThreshold = 20 ' Level 4 vượt 20 dây là lên 5
            Case 5
                _scrollSpeed = 52.0 : _obstacleGap = 68.0 : _obstacleSpacing = 119.0
                _levelUpThreshold = 20 ' Level 5 vượt 20 dây là lên 6
            Case 6
                _scrollSpeed = 57.0 : _obstacleGap = 62.0 : _obstacleSpacing = 111.0
                _levelUpThreshold = 20 ' Level 6 vượt 20 dây là lên 7
            Case 7
                _scrollSpeed = 63.0 : _obstacleGap = 57.0 : _obstacleSpacing = 103.0
                _levelUpThreshold = 20 ' Level 7 vượt 20 dây là lên 8
            Case 8
                _scrollSpeed = 68.0 : _obstacleGap = 51.0 : _obstacleSpacing = 95.0
                _levelUpThreshold = 30 ' Level 8 vượt 30 dây là lên 9
            Case 9
                _scrollSpeed = 74.0 : _obstacleGap = 45.0 : _obstacleSpacing = 87.0
                _levelUpThreshold = 30 ' Level 9 vượt 30 dây là lên 10
            Case 10
                _scrollSpeed = 80.0 : _obstacleGap = 40.0 : _obstacleSpacing = 80.0
                _levelUpThreshold = 999 ' Level 10 rồi thì thôi
        End Select
        ' Reset bộ đếm mỗi khi bắt đầu level mới
        _obstaclesPassedThisLevel = 0

        _doc.Editor.WriteMessage(vbLf & $"--> Cấu hình Level {level}: Speed={_scrollSpeed}, Gap={_obstacleGap}")
    End Sub


    ' --- MAIN GAME LOOP ---
    Public Sub Run()
        ' The user's UCSICON and GRIDMODE are saved here and written back in Cleanup after the
        ' loop.
        _oldUcsIcon = CInt(Core.Application.GetSystemVariable("UCSICON"))
        _oldGridMode = CInt(Core.Application.GetSystemVariable("GRIDMODE"))
        Core.Application.SetSystemVariable("UCSICON", 0)
        Core.Application.SetSystemVariable("GRIDMODE", 0)
        _isRunning = True
        _state = GameState.Menu
        ResetGame()
        ZoomGameView()
        PrepareSounds()
        ' MỚI: Vẽ giao diện chờ ngay lập tức
        UpdateUI()
        _stopwatch.Restart()
        _lastTime = _stopwatch.ElapsedMilliseconds
        ' The loop also stops when no document is active, so closing or leaving every drawing ends
        ' the game.
        While _isRunning AndAlso Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing
            Dim now As Long = _stopwatch.ElapsedMilliseconds
            Dim dt As Double = (now - _lastTime) / 1000.0
            _lastTime = now
            ' A stall, such as a slow redraw or time spent in another window, would otherwise make
            ' one huge step that moves the player and obstacles through each other. Capping dt at
            ' 0.1 s means a 500 ms pause advances the game by only 100 ms.
            If dt > 0.1 Then dt = 0.1
            HandleInput()
            If _state = GameState.Playing Then
                _gameTime += dt
                Update(dt)
            End If
            Render()
            UpdateUI()
            _doc.Editor.UpdateScreen()
            System.Windows.Forms.Application.DoEvents()
            ' A frame that took under 16 ms yields 1 ms so the loop does not spin at full CPU.
            ' Slower frames skip the sleep.
            If _stopwatch.ElapsedMilliseconds - now < 16 Then Thread.Sleep(1)
        End While
        Cleanup()
    End Sub
#Region "Setup"
    Private Sub ResetGame()
        ' On the first Run, _player and _obstacles are still Nothing, and CleanupGameObjects
        ' allows for that.
        CleanupGameObjects() ' Dọn dẹp Player/Obstacles/Integers cũ
        _player = New Player()
        _obstacles = New List(Of Obstacle)()
        _score = 0
        _gameTime = 0
        _isNewRecord = False ' Reset trạng thái kỷ lục
        _currentLevel = _startLevel
        ' A restart always returns to the level chosen at construction, not the highest level
        ' reached.
        ConfigureLevel(_currentLevel)
        ClearUI()
    End Sub
    Private Sub CleanupGameObjects()
        If _player IsNot Nothing Then _player.Cleanup(_tm)
        If _obstacles IsNot Nothing Then
            For Each obs In _obstacles
                obs.Cleanup(_tm)
            Next
            _obstacles.Clear()
        End If
        ' Clear danh sách ID vật cản
        _integerIds.Clear()
        ' [NEW] Reset Manager
        If _weatherManager IsNot Nothing Then _weatherManager.Cleanup(_tm)
    End Sub
    Private Sub PrepareSounds()
        Try
            ' If the sound files cannot be created, the game still runs.
            _soundManager.EnsureAssetsExist()
        Catch ex As Exception
            ' Bỏ qua lỗi nếu không tạo được file, hàm Play đã có check file tồn tại
        End Try
    End Sub
#End Region
#Region "View and Settings"
    Private Sub ZoomGameView()
        Dim v As ViewTableRecord = _doc.Editor.GetCurrentView()
        ' The view is centered at (100, 0), so it shows x from -50 to 250 and y from -100 to 100.
        ' The UI text is centered on x = 100.
        v.CenterPoint = New Point2d(100, 0)
        v.Height = 200
        v.Width = 300
        _doc.Editor.SetCurrentView(v)
    End Sub
#End Region
#Region "Game Logic"
    'Game Logic
    Private Sub HandleInput()
        ' Nhận diện hành động
        Dim jumpPressed As Boolean = InputHelper.IsKeyDown(Keys.Space) OrElse InputHelper.IsMouseButtonDown()
        Dim confirmPressed As Boolean = InputHelper.IsKeyDown(Keys.Enter)
        Select Case _state
            Case GameState.Menu
                ' Chỉ khi Menu mới cần Enter/Space để bắt đầu
                If jumpPressed OrElse confirmPressed Then
                    _state = GameState.Playing
                    If _playerData.IsSoundOn Then _soundManager.PlayJump()
                    UpdateUI()
                End If
            Case GameState.Playing
                ' --- XỬ LÝ TẠM DỪNG ---
                ' Bấm P (80) hoặc ESC (27) để Pause
                If InputHelper.IsKeyDown(Keys.P) OrElse InputHelper.IsKeyDown(Keys.Escape) Then
                    _state = GameState.Paused
                    UpdateUI()
                    ' The key is usually still down on the next frame. Without the wait, the same
                    ' press would toggle pause straight back.
                    Thread.Sleep(200) ' Chống nảy phím
                    Return
                End If

                ' --- XỬ LÝ NHẢY / BAY (Chỉ khi đang Playing) ---
                If jumpPressed AndAlso _player.CanJump() Then
                    _player.Jump()
                    If _playerData.IsSoundOn Then _soundManager.PlayJump()
                End If

            Case GameState.Paused
                ' Bấm P hoặc ESC để tiếp tục
                If InputHelper.IsKeyDown(Keys.P) OrElse InputHelper.IsKeyDown(Keys.Escape) Then
                    _state = GameState.Playing

                    ' Reset thời gian để tránh nhảy xa do thời gian trôi trong lúc pause
                    _lastTime = _stopwatch.ElapsedMilliseconds

                    UpdateUI()
                    Thread.Sleep(200) ' Chống nảy phím
                    Return
                End If

            Case GameState.GameOver
                ' Yêu cầu phải chờ thêm ít giây mới được restart để tránh bấm nhầm lúc đang chết
                Dim timeSinceDeath As Long = _stopwatch.ElapsedMilliseconds - _gameOverTime
                ' Restart is accepted only after 1 s, so a jump pressed at the moment of the crash
                ' does not restart straight away.
                If timeSinceDeath > 1000 Then ' Chờ 1 giây
                    If jumpPressed OrElse confirmPressed Then
                        ResetGame()
                        _state = GameState.Menu
                        UpdateUI()
                    End If
                End If
        End Select
        ' The Playing case returns before this line, so Escape there pauses instead of ending the
        ' loop. In Menu and GameOver, Escape ends the loop, and Run then calls Cleanup.
        If InputHelper.IsKeyDown(Keys.Escape) Then _isRunning = False
    End Sub
    Private Sub Update(dt As Double)
        ' --- 1. Weather Logic ---
        _weatherManager.Update(dt, -50, -100, 300, 200)
        ' Player
        _player.Update(dt, _gravity)

        ' Obstacles
        If _obstacles.Count = 0 OrElse _obstacles.Last().PositionX < 300 - _obstacleSpacing Then
            SpawnObstacle()
        End If
        ' The loop walks backwards because RemoveAt below would otherwise shift the next item into
        ' the index just visited.
        For i As Integer = _obstacles.Count - 1 To 0 Step -1
            Dim obs = _obstacles(i)
            obs.Update(dt, _scrollSpeed)
            ' --- Collision & Logic (METHOD 2: No Intersection Object) ---
            If _gameTime > 2 Then  ' 2s đầu game test
                ' Hỏi đối tượng player: "Có dính tôi không?"
                If obs.CheckCollision(_player.Bounds) Then
                    _doc.Editor.WriteMessage(vbLf & "--> Crashed into Obstacle!")
                    GameOver()
                    UpdateUI()
                End If
            End If

            ' --- NEW: Scoring Logic ---
            ' Kiểm tra nếu chưa tính điểm, và vật cản đã hoàn toàn vượt qua Player (X của obs < X của Player)
            If Not obs.Passed AndAlso obs.PositionX < _player.PositionX Then
                obs.Passed = True
                _score += 1
                ' 2. LOGIC LÊN LEVEL
                _obstaclesPassedThisLevel += 1
                ' The game stops at level 10, whose threshold of 999 never triggers anyway.
                If _obstaclesPassedThisLevel >= _levelUpThreshold AndAlso _currentLevel < 10 Then
                    _currentLevel += 1        ' Tăng level
                    _obstaclesPassedThisLevel = 0 ' Reset bộ đếm
                    ' ConfigureLevel also clears the per-level counter. The new speed applies to
                    ' every obstacle from the next Update, but obstacles already spawned keep the
                    ' gap they were built with.
                    ConfigureLevel(_currentLevel) ' Cập nhật thông số mới (Speed, Gap...)
                    ' Hiệu ứng thông báo lên level (Tạm thời in ra console nháy sáng)
                    _levelUpMessageTime = _stopwatch.ElapsedMilliseconds
                    Dim msgLvUp As String = $"*** LEVEL UP! -> {_currentLevel} ***"
                    _doc.Editor.WriteMessage(vbLf & msgLvUp)
                End If
                ' -----------------------------------

                If _playerData.IsSoundOn Then _soundManager.PlayScore()
                _doc.Editor.WriteMessage(vbLf & "Score: " & _score)
            End If
            ' Obstacles are removed only well past the left edge of the view at -50, so none
            ' vanishes while still visible.
            If obs.PositionX < -200 Then
                obs.Cleanup(_tm)
                _obstacles.RemoveAt(i)
            End If
        Next
        ' Floor/Ceiling - Thêm _gameTime > 1 để cho phép nhấp nhả lúc đầu
        If _gameTime > 1 Then
            ' The view spans y from -100 to 100. The ±90 limits end the run just before the player
            ' leaves the screen.
            If _player.PositionY < -90 OrElse _player.PositionY > 90 Then
                _doc.Editor.WriteMessage(vbLf & $"--> Ground/Ceiling Hit! Y={_player.PositionY}")
                GameOver()
                UpdateUI()
            End If
        End If

    End Sub
    Private Sub SpawnObstacle()
        ' The view spans x from -50 to 250, so 300 starts the first obstacle out of sight on the
        ' right.
        Dim x As Double = 300 ' Default to off-screen
        ' Find position based on previous obstacle
        If _obstacles.Count > 0 Then
            x = _obstacles.Last().PositionX + _obstacleSpacing
        End If
        ' Random.Next excludes the upper bound, so the height ranges from -40 to 39.
        Dim y As Double = _rng.Next(-40, 40) ' Random height
        ' Create Obstacle
        Dim randColor As Integer = _rng.Next(1, 37)
        ' The index ranges from 0 to Length - 1, so every phrase can be chosen.
        Dim texts As String = _phrases(_rng.Next(_phrases.Length))
        _obstacles.Add(New Obstacle(x, y, _obstacleGap, randColor, texts))
    End Sub
    Private Sub Render()
        _player.Draw(_tm, _integerIds)
        For Each obs In _obstacles
            obs.Draw(_tm)
        Next
        _weatherManager.Draw(_tm)
    End Sub
#End Region
#Region "UI RENDERING"
    Private Sub ClearUI()
        ' TransientManager đôi khi khó xóa hết nên ta dùng Regen bên ngoài
    End Sub
    ''' <summary>
    ''' This is called every frame for each visible label. It reuses one MText per key and calls
    ''' UpdateTransient only when a property actually changed, so unchanged text is not redrawn.
    ''' </summary>
    Private Function GetOrCreateText(key As String, text As String, y As Double, h As Double, color As Integer) As MText
        Dim mt As MText = Nothing

        ' 1. Kiểm tra xem Text đã tồn tại chưa
        If _uiEntities.ContainsKey(key) Then
            mt = TryCast(_uiEntities(key), MText)
        End If

        Dim isNew As Boolean = False
        If mt Is Nothing Then
            mt = New MText()
            isNew = True
            _uiEntities(key) = mt
        End If

        ' 2. Cập nhật thuộc tính và kiểm tra dirty (có thay đổi không)
        Dim dirty As Boolean = False

        If mt.Contents <> text Then
            mt.Contents = text
            dirty = True
        End If

        If Math.Abs(mt.TextHeight - h) > 0.001 Then
            mt.TextHeight = h
            dirty = True
        End If

        If mt.ColorIndex <> color Then
            mt.ColorIndex = color
            dirty = True
        End If

        Dim pos As New Point3d(100, y, 0)
        If mt.Location <> pos Then
            mt.Location = pos
            dirty = True
        End If

        If mt.Attachment <> AttachmentPoint.MiddleCenter Then
            mt.Attachment = AttachmentPoint.MiddleCenter
            dirty = True
        End If

        ' 3. Hiển thị lên màn hình
        If isNew Then
            _tm.AddTransient(mt, TransientDrawingMode.DirectShortTerm, 128, _uiIds)
            ' The hash code is recorded so HideEntity can tell whether an entity is still
            ' registered as a transient.
            _uiHashes.Add(mt.GetHashCode())
        ElseIf dirty Then
            _tm.UpdateTransient(mt, _uiIds)
        End If

        Return mt
    End Function

    ''' <summary>
    ''' An MText is hidden by emptying its contents and stays in the dictionary for reuse. Any other
    ''' entity is erased, disposed and removed, so the next GetOrCreate call builds a fresh one.
    ''' </summary>
    Private Sub HideEntity(key As String)
        If _uiEntities.ContainsKey(key) Then
            Dim ent = _uiEntities(key)

            ' Cách 1: Nếu là Text -> Xóa nội dung (Hide)
            If TypeOf ent Is MText Then
                Dim mt = CType(ent, MText)
                ' Checking for empty first avoids an UpdateTransient call on every frame for text
                ' that is already hidden.
                If mt.Contents <> "" Then
                    mt.Contents = ""
                    _tm.UpdateTransient(mt, _uiIds)
                End If
            Else
                ' Cách 2: Nếu là Shape (Vẽ thủ công, khó giữ key) thì Erase hẳn
                ' (Trường hợp này dành cho Game Over Panel, xóa một lần là đủ)
                If _uiHashes.Contains(ent.GetHashCode()) Then
                    _tm.EraseTransient(ent, _uiIds)
                    _uiHashes.Remove(ent.GetHashCode())
                    ent.Dispose()
                    _uiEntities.Remove(key)
                End If
            End If
        End If
    End Sub

    Private Function GetOrCreateCircle(key As String, center As Point3d, radius As Double, color As Integer) As Circle
        Dim c As Circle = Nothing
        If _uiEntities.ContainsKey(key) Then
            c = TryCast(_uiEntities(key), Circle)
        End If

        Dim isNew As Boolean = False
        If c Is Nothing Then
            c = New Circle()
            isNew = True
            _uiEntities(key) = c
        End If

        Dim dirty As Boolean = False
        If c.Center <> center Then
            c.Center = center
            dirty = True
        End If
        If Math.Abs(c.Radius - radius) > 0.001 Then
            c.Radius = radius
            dirty = True
        End If
        If c.ColorIndex <> color Then
            c.ColorIndex = color
            dirty = True
        End If

        If isNew Then
            _tm.AddTransient(c, TransientDrawingMode.DirectShortTerm, 128, _uiIds)
            _uiHashes.Add(c.GetHashCode())
        ElseIf dirty Then
            _tm.UpdateTransient(c, _uiIds)
        End If
        Return c
    End Function
#End Region
#Region "Render UI"
    Private Sub RenderUI()
        If _state = GameState.Menu Then
            ' --- MAIN MENU ---
            ' Tiêu đề
            GetOrCreateText("Title", "vallaVan BIRD", 130, 10, 2)
            GetOrCreateText("StartMsg", "Nhấn SPACE để bắt đầu", 90, 4, 7)
            ' [MỚI] Chào tên & Kỷ lục
            GetOrCreateText("Welcome", $"Xin chào {_playerData.Name}!", 110, 3, 3)
            GetOrCreateText("Best", $"Best: {_playerData.HighScore}", 70, 3, 30)

            ' Shape Score (Đang chơi)
            HideEntity("GameScore")

            ' Ẩn giao diện Chơi & GameOver
            HideEntity("GoverMsg") : HideEntity("GoverScore") : HideEntity("GoverScoreVal")
            HideEntity("GoverBest") : HideEntity("GoverBestVal") : HideEntity("NewRecord")
            HideEntity("ReplayMsg")

        ElseIf _state = GameState.Playing Then
            ' --- IN GAME ---

            ' 3. Quản lý Text Menu (Ẩn)
            HideEntity("Title")
            HideEntity("StartMsg")
            ' [SỬA] Ẩn thông tin chào
            HideEntity("Welcome")
            HideEntity("Best")

            ' 4. Quản lý Shape Score (Đang chơi)
            GetOrCreateText("GameScore", $"{_score}", 180, 8, 7)

            ' --- LOGIC HIỆU ỨNG LÊN LEVEL ---
            ' Nếu thời gian tính từ lúc lên level < 2.5 giây thì hiện thông báo
            If _stopwatch.ElapsedMilliseconds - _levelUpMessageTime < 2500 Then
                Dim colorIndex As Integer = 1 ' Mặc định Đỏ (Error)

                ' Tạo hiệu ứng nhấp nháy (Blink) giữa Đỏ và Vàng
                ' Cứ 250ms đổi màu một lần
                If _stopwatch.ElapsedMilliseconds \ 250 Mod 2 = 0 Then
                    colorIndex = 2 ' Vàng (Yellow/Hazard)
                Else
                    colorIndex = 1 ' Đỏ (Red/Alert)
                End If
                GetOrCreateText("LevelUpMsg", $"LEVEL UP! {vbCrLf}   LV {_currentLevel}", 120, 10, colorIndex)
            Else
                HideEntity("LevelUpMsg") ' Hết giờ thì ẩn
            End If
            ' Texts End-game

            HideEntity("GoverMsg") : HideEntity("GoverScore") : HideEntity("GoverScoreVal")
            HideEntity("GoverBest") : HideEntity("GoverBestVal") : HideEntity("NewRecord")
            HideEntity("ReplayMsg")


        ElseIf _state = GameState.GameOver Then
            ' --- GAME OVER ---
            HideEntity("Title")
            HideEntity("StartMsg")
            ' [SỬA] Ẩn thông tin chào
            HideEntity("Welcome")
            HideEntity("Best")

            ' [SỬA LẠI] Ẩn điểm đang chơi
            HideEntity("GameScore")

            ' (Phần logic hiện Panel kết thúc giữ nguyên như cũ)
            GetOrCreateText("GoverMsg", "GAME OVER", 160, 6, 1)
            ' Panel Score (Layout 2 hàng)
            GetOrCreateText("GoverScore", "Score", 140, 3, 7)        ' Nhãn Điểm (Trắng)
            GetOrCreateText("GoverScoreVal", $"{_score}", 132, 6, 7) ' Giá trị Điểm to (Trắng)

            GetOrCreateText("GoverBest", "Best", 120, 3, 30)                 ' Nhãn Kỷ lục (Vàng)
            GetOrCreateText("GoverBestVal", $"{_playerData.HighScore}", 112, 6, 30) ' Giá trị Kỷ lục to (Vàng)
            If _isNewRecord Then
                Dim blinkColor As Integer = 2 ' Vàng
                ' Hiệu ứng nháy theo thời gian thực (tương tự logic Level UP cũ)
                If _stopwatch.ElapsedMilliseconds \ 300 Mod 2 = 0 Then
                    blinkColor = 1 ' Đỏ
                End If
                GetOrCreateText("NewRecord", "NEW RECORD!", 95, 7, blinkColor)
            Else
                HideEntity("NewRecord") ' Ẩn tương tự LevelUpMsg
            End If
            GetOrCreateText("ReplayMsg", "Nhấn SPACE để chơi lại", 30, 3, 7)

        Else
            ' PauseState
        End If
    End Sub
    Private Sub UpdateUI()
        RenderUI()
    End Sub
    ' Hàm vẽ hình chữ nhật bằng Polyline
    Private Sub DrawRect(min As Point2d, max As Point2d, color As Integer, fill As Boolean)
        ' 1. Vẽ viền (Outline)
        Dim p As New Autodesk.AutoCAD.DatabaseServices.Polyline()
        p.AddVertexAt(0, min, 0, 0, 0)
        p.AddVertexAt(1, New Point2d(max.X, min.Y), 0, 0, 0)
        p.AddVertexAt(2, max, 0, 0, 0)
        p.AddVertexAt(3, New Point2d(min.X, max.Y), 0, 0, 0)
        p.Closed = True
        p.ColorIndex = color
        If fill Then
            p.ConstantWidth = 1.0 ' Viền dày hơn chút cho đẹp
        End If
        _tm.AddTransient(p, TransientDrawingMode.DirectShortTerm, 128, _uiIds)
        _uiHashes.Add(p.GetHashCode())
        ' 2. Nếu Fill = True, vẽ các khung nhỏ lồng nhau để tạo khối đặc
        If fill Then
            ' Fill is drawn as up to six closed frames, each 1 unit further in. An 8-unit-wide
            ' rectangle gets frames 6, 4 and 2 wide, then stops when the width reaches 0.
            Dim step_size As Double = 1.0           ' Khoảng cách mỗi khung
            Dim currentMin = min
            Dim currentMax = max
            ' Vòng lặp để vẽ các khung lồng nhau từ ngoài vào trong
            For i As Integer = 0 To 5 ' Giới hạn 6 lớp cho đỡ lag
                ' Thu nhỏ kích thước dần dần
                currentMin = New Point2d(currentMin.X + step_size, currentMin.Y + step_size)
                currentMax = New Point2d(currentMax.X - step_size, currentMax.Y - step_size)
                ' Nếu khung quá nhỏ hoặc bị ngược thì dừng
                If currentMin.X >= currentMax.X Then Exit For
                Dim pSmall As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                pSmall.AddVertexAt(0, currentMin, 0, 0, 0)
                pSmall.AddVertexAt(1, New Point2d(currentMax.X, currentMin.Y), 0, 0, 0)
                pSmall.AddVertexAt(2, currentMax, 0, 0, 0)
                pSmall.AddVertexAt(3, New Point2d(currentMin.X, currentMax.Y), 0, 0, 0)
                pSmall.Closed = True
                pSmall.ColorIndex = color
                _tm.AddTransient(pSmall, TransientDrawingMode.DirectShortTerm, 128, _uiIds)
                _uiHashes.Add(pSmall.GetHashCode())
            Next
        End If
    End Sub
    ' Hàm vẽ Text Căn giữa tại vị trí Y
    Private Sub RenderTextCentered(text As String, y As Double, h As Double, color As Integer)
        Dim mt As New MText()
        mt.Contents = text
        mt.TextHeight = h
        mt.Attachment = AttachmentPoint.MiddleCenter ' Căn giữa chữ
        mt.Location = New Point3d(100, y, 0)
        mt.ColorIndex = color
        _tm.AddTransient(mt, TransientDrawingMode.DirectShortTerm, 128, _uiIds)
        _uiHashes.Add(mt.GetHashCode())
    End Sub
    Private Sub GameOver()
        If _playerData.IsSoundOn Then _soundManager.PlayCrash()
        ' Only a strictly higher score is a record. Equalling the best sends and saves nothing.
        If _score > _playerData.HighScore Then
            _playerData.HighScore = _score
            GoogleSheetSync.SyncData(_playerData)
            _scoreManager.SaveData(_playerData)
            _isNewRecord = True      ' Đánh dấu phá kỷ lục
        End If
        _state = GameState.GameOver
        ' This timestamp drives the 1 s restart guard in HandleInput.
        _gameOverTime = _stopwatch.ElapsedMilliseconds ' LƯU THỜI ĐIỂM CHẾT
    End Sub
#End Region
#Region "Clean Up Space"
    Private Sub Cleanup()
        CleanupGameObjects()
        ClearUI()
        Try
            Core.Application.SetSystemVariable("UCSICON", _oldUcsIcon)
            Core.Application.SetSystemVariable("GRIDMODE", _oldGridMode)
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
