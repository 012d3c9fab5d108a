Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing
Imports System.Windows.Forms

Public Class VallavanBirdPlugin
    ' Bi?n qu?n lý d? li?u toàn c?c (Singleton nh?)
    Private Shared _scoreManager As ScoreManager
    ''' <summary>
    ''' Shared for the whole session. Filled only on the first BIRD_VALLAVAN run.
    ''' </summary>
    Private Shared _data As PlayerData

    ' Bi?n qu?n lý c?a s?
    Private Shared _ps As PaletteSet = Nothing
    Private Shared _control As UserInfoControl = Nothing

    <CommandMethod("BIRD_VALLAVAN")> ' ?àng l?nh BIRD_VALLAVAN c?ng do
    Public Sub StartGame()
        ' 1. Kh?i t?o PaletteSet (N?u ch?a có)
        If _ps Is Nothing Then
            ' Everything in this block runs once. Later commands reuse the palette and data,
            ' so the file is read only on first open.
            _ps = New PaletteSet("vallaVan Bird Pro")
            _ps.Size = New Size(350, 600) ' Chi?u cao d? hi?n th? đ?y đ? thông tin
            _ps.MinimumSize = New Size(300, 600)
            _ps.DockEnabled = DockSides.Left Or DockSides.Right ' Cho phép hút sang bên c?nh AutoCAD

            ' Kh?i t?o Control Giao di?n (UserInfoControl)
            _control = New UserInfoControl()
            _ps.Add("User Info", _control)

            ' Đ?ng k? Event Handler
            AddHandler _control.StartGameRequested, AddressOf OnStartGameRequested

            ' --- Kh?i t?o Service d? li?u ---
            _scoreManager = New ScoreManager()
            _data = _scoreManager.LoadData()

            ' --- Bind d? li?u vào UI ---
            _control.PlayerName = _data.Name
            _control.PlayerEmail = _data.Email
            _control.PlayerPhone = _data.Phone
            _control.IsSoundOn = _data.IsSoundOn
            _control.HighScore = _data.HighScore
            _control.Rank = GetRank(_data.HighScore)
        End If


        ' Colours are set again on every command, not only when the palette is created.
        If _control IsNot Nothing Then
            'BackGround
            _control.BackColor = Color.FromArgb(59, 68, 83)
            'Foregrount
            _control.ForeColor = Color.White

        End If

        _ps.Visible = True
    End Sub


    ''' <summary>
    ''' Hàm x? lý khi ng??i choi b?m Start Game
    ''' </summary>
    Private Sub OnStartGameRequested(sender As Object, e As EventArgs)
        ' 1. C?p nh?t l?i d? li?u t? UI (n?u có ch?nh s?a)
        _data.Name = _control.PlayerName
        _data.Email = _control.PlayerEmail
        _data.Phone = _control.PlayerPhone
        _data.IsSoundOn = _control.IsSoundOn

        ' 2. Lýu xu?ng File
        _scoreManager.SaveData(_data)

        ' 3. ??ng b? lên Google Sheet
        GoogleSheetSync.SyncData(_data)

        ' 4. n d? ch?n game ngay l?p t?c (Theo ý b?n)
        _ps.Visible = False

        ' 5. B?t ??u Game
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' With no active document the game does not start, and the palette hidden above stays
        ' hidden until the command runs again.
        If doc IsNot Nothing Then
            ' The game starts from a palette event, outside a command, so the document has to
            ' be locked while it uses the drawing.
            Using doc.LockDocument()
                ' G?i Engine ch?y game
                RunGameLoop(doc)
            End Using
        End If
    End Sub

    Public Sub RunGameLoop(doc As Document)
        ' L?y c?p ?? ?ã ch?n t? UI
        Dim level As Integer = _control.SelectedLevel

        ' Kh?i ch?y Engine (Truy?n PlayerData vào ?? hi?n th? Rank)
        Dim engine As New GameEngine(doc, level, _data, _scoreManager)
        ' The high score is read back from _data, the same object handed to the engine.
        engine.Run()

        ' Game xong -> C?p nh?t l?i ?i?m ky l?c m?i v?o UI
        _control.HighScore = _data.HighScore
        _control.Rank = GetRank(_data.HighScore)

        ' Hi?n l?i Palette ?? xem ?i?m
        _ps.Visible = True
    End Sub

    ''' <summary>
    ''' Bands: under 100, 100–299, 300–499, 500–999, and 1000 or more.
    ''' </summary>
    Private Function GetRank(s As Integer) As String
        If s < 100 Then Return "Thợ phụ"
        If s < 300 Then Return "Kỹ sư tập sự"
        If s < 500 Then Return "Kỹ sư thiết kế"
        If s < 1000 Then Return "Chủ trì (Leader)"
        Return "CHUYÊN GIA (Expert)"
    End Function
End Class
