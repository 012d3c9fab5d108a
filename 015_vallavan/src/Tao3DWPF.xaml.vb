' Drives a WPF panel inside AutoCAD that creates and deletes 3D models of each building part, sets
' their display colors, switches iso and top views, keeps a list of floor levels and hands data to
' export routines. The colors live in public Color fields. They are loaded from VB registry
' settings when the panel loads, written back on every change, and shown as border and button
' brushes. The floor list is an ObservableCollection bound to Liv_Z, and every edit recomputes the
' cumulative elevations and saves the list through TangZManager. The floors are also written as
' XData on a placed story block, and other code reads them through LayDanhSachTang on the shared
' Instance.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Controls
Imports System.Windows
Imports lhMSG.MSG
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.Tbls
Imports vallavan.Mat_Bang_Dam.Tbl
Imports sxcad.EDs
Imports sxCAD2015_2024
Imports vallavan.Mat_Bang_Tuong.myForm
Imports vallavan.Mat_Bang_Tuong
Imports sxcad.MongDonNew
Imports sxcad.hoixinh
Imports vallavan.Tao_Thep
Imports vallavan.Mat_Bang_Dam.cmd3dThangBo
Imports vallavan.vallavan.Tao3D
Imports System.Collections.ObjectModel
Imports System.Windows.Input

Public Class Tao3DWPF

    ''' <summary>
    ''' Holds the most recently constructed panel, so code outside this class can reach its color
    ''' fields and floor list.
    ''' </summary>
    Public Shared Instance As Tao3DWPF = Nothing
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' Rotation counter for ISOVIEWChange_Click. It indexes viewIsos, runs 0 to 3, and
    ''' ISOVIEW_Click resets it to 0. The For loops below declare their own local i, which hides
    ''' this field, so they never disturb it.
    ''' </summary>
    Private Shared i As Int32 = 0
    ''' <summary>
    ''' Each string is sent as command input. The trailing space acts as Enter, so the -VIEW command
    ''' completes without further input.
    ''' </summary>
    Private Shared viewIsos As List(Of String) = New List(Of String) From {
        "_-view _SEiso ",
        "_-view _SWiso ",
        "_-view _NEiso ",
        "_-view _NWiso "}

    ''' <summary>
    ''' Floor rows shown in Liv_Z. For every row after the first, CaoDo equals the previous row's
    ''' CaoDo plus this row's HTang, and STT is the 1-based position. UpdateRowIndexZ restores this
    ''' rule after an edit.
    ''' </summary>
    Private DanhSachTang As New ObservableCollection(Of TangItem)

    ' Màu 3D Mặt Đất
    Public Mau3D_MD As Color = Color.FromColorIndex(ColorMethod.ByAci, 93)
    ' Màu 3D Mặt Bằng (gốc byLay(2))
    Public Mau3D_MB As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Cọc
    Public Mau3D_MC As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Đài Móng
    Public Mau3D_GM As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Cột
    Public Mau3D_COT As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Đầm Sàn (gốc byLay(2))
    Public Mau3D_DAMSAN As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Tường
    Public Mau3D_TUONG As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    ' Màu 3D Thang bộ
    Public Mau3D_THANGBO As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)

    Public Sub New()
        ' Nạp giao diện vào cửa sổ
        InitializeComponent()
        ' Publishing the instance after InitializeComponent means outside callers only see a panel
        ' whose named controls already exist.
        Instance = Me
    End Sub

    ''' <summary>
    ''' Public way to re-read the stored floors from TangZManager, for example after other code has
    ''' changed them. It repeats the floor part of UserControl_Loaded.
    ''' </summary>
    Public Sub ReloadData()
        Dim list = TangZManager.LoadTangZ()
        DanhSachTang.Clear()
        For Each tang In list
            DanhSachTang.Add(tang)
        Next
        RefreshLivZ()
    End Sub

    Private Sub SaveColor(key As String, color As Color)
        ' Only the ACI index is stored, under the application name SXCAD.MBD and a section named
        ' after this class, so each color key round-trips as a number string.
        SaveSetting("SXCAD.MBD", Me.GetType().Name, key, color.ColorIndex.ToString())
    End Sub
    ''' <summary>
    ''' Reads a stored ACI index and falls back to defaultColor when the key is missing. CByte
    ''' throws on text that is not a number or is outside 0 to 255, and the Catch then also returns
    ''' defaultColor.
    ''' </summary>
    Private Function LoadColor(key As String, defaultColor As Color) As Color
        Dim str = GetSetting("SXCAD.MBD", Me.GetType().Name, key, defaultColor.ColorIndex.ToString())
        Try
            Return Color.FromColorIndex(ColorMethod.ByAci, CByte(str))
        Catch
            Return defaultColor
        End Try
    End Function

    ' Khi màn hình load xong
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Each field's current value doubles as the default, so a fresh install keeps the values
        ' written in the field initializers.
        Mau3D_MD = LoadColor("Mau3D_MD", Mau3D_MD)
        Mau3D_MB = LoadColor("Mau3D_MB", Mau3D_MB)
        Mau3D_MC = LoadColor("Mau3D_MC", Mau3D_MC)
        Mau3D_GM = LoadColor("Mau3D_GM", Mau3D_GM)
        Mau3D_COT = LoadColor("Mau3D_COT", Mau3D_COT)
        Mau3D_DAMSAN = LoadColor("Mau3D_DAMSAN", Mau3D_DAMSAN)
        Mau3D_TUONG = LoadColor("Mau3D_TUONG", Mau3D_TUONG)
        Mau3D_THANGBO = LoadColor("Mau3D_THANGBO", Mau3D_THANGBO)

        ' Set UI theo màu
        ApplyColorToUI(Mau3D_MD, brdMau3D_MD, bTao3D_MD)
        ApplyColorToUI(Mau3D_MB, brdMau3D_MB, bTao3D_MB)
        ApplyColorToUI(Mau3D_MC, brdMau3D_MC, bTao3D_MC)
        ApplyColorToUI(Mau3D_GM, brdMau3D_GM, bTao3D_GM)
        ApplyColorToUI(Mau3D_COT, brdMau3D_COT, bTao3D_COT)
        ApplyColorToUI(Mau3D_DAMSAN, brdMau3D_DAMSAN, bTao3D_DAMSAN)
        ApplyColorToUI(Mau3D_TUONG, brdMau3D_TUONG, bTao3D_TUONG)
        ApplyColorToUI(Mau3D_THANGBO, brdMau3D_THANGBO, bTao3D_THANGBO)

        ' The floor list is reloaded after the colors so that Liv_Z is bound to the stored rows on
        ' every load.
        Dim list = TangZManager.LoadTangZ()
        DanhSachTang.Clear()
        For Each tang In list
            DanhSachTang.Add(tang)
        Next
        RefreshLivZ()
    End Sub
    Private Sub ApplyColorToUI(color As Color, border As Border, button As Button)
        ' ColorValue gives the RGB equivalent of the AutoCAD color. It is rebuilt as a WPF Media
        ' color because Border and Button brushes need WPF types.
        Dim c = color.ColorValue
        Dim brush As New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B)) ' Media.Color là tên của namespace Media nên phải cho vế sau ở dạng Full name
        border.Background = brush
        button.Foreground = brush
    End Sub


    ''' <summary>
    ''' The eight bMau3D_*_Click handlers follow one pattern. The AutoCAD ColorDialog opens with the
    ''' current color preselected, and only an OK result updates the field, recolors that part's
    ''' border and create button, and persists the choice.
    ''' </summary>
    Private Sub bMau3D_MD_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_MD
        ' ShowDialog returns the WinForms DialogResult, so a cancelled dialog leaves both the
        ' field and the registry unchanged.
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_MD = dlg.Color
            ' Đổi màu Border và chữ của button
            Dim c = dlg.Color.ColorValue
            brdMau3D_MD.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_MD.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_MD", Mau3D_MD)
        End If
    End Sub

    Private Sub bMau3D_MB_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_MB
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_MB = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_MB.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_MB.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_MB", Mau3D_MB)
        End If
    End Sub

    Private Sub bMau3D_MC_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_MC
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_MC = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_MC.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_MC.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_MC", Mau3D_MC)
        End If
    End Sub

    Private Sub bMau3D_GM_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_GM
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_GM = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_GM.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_GM.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_GM", Mau3D_GM)
        End If
    End Sub

    Private Sub bMau3D_COT_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_COT
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_COT = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_COT.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_COT.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_COT", Mau3D_COT)
        End If
    End Sub

    Private Sub bMau3D_DAMSAN_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_DAMSAN
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_DAMSAN = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_DAMSAN.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_DAMSAN.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_DAMSAN", Mau3D_DAMSAN)
        End If
    End Sub

    Private Sub bMau3D_TUONG_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_TUONG
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_TUONG = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_TUONG.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_TUONG.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_TUONG", Mau3D_TUONG)
        End If
    End Sub

    Private Sub bMau3D_THANGBO_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New ColorDialog()
        dlg.Color = Mau3D_THANGBO
        If dlg.ShowDialog() = Forms.DialogResult.OK Then
            Mau3D_THANGBO = dlg.Color
            Dim c = dlg.Color.ColorValue
            brdMau3D_THANGBO.Background = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            bTao3D_THANGBO.Foreground = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(c.R, c.G, c.B))
            SaveColor("Mau3D_THANGBO", Mau3D_THANGBO)
        End If
    End Sub


    'Mặt đất
    Private Sub bTao3D_MD_Click(sender As Object, e As RoutedEventArgs)
        ' Passes a command string to RunCmdAsync with no owner, unlike the view buttons, which
        ' pass Me.
        RunCmdAsync(Nothing, "_VekMove ")
    End Sub
    Private Sub bXoa3D_MD_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.Del3d_Mong_don_Solid()
    End Sub

    'Móng băng
    Private Sub bTao3D_MB_Click(sender As Object, e As RoutedEventArgs)
        ' Each Tao3D/Xoa3D pair delegates creation and deletion of one building part's solids to
        ' its command module. This panel only supplies the buttons and keeps the colors.
        Mat_Bang_Dam.MyCommands.PRCMake3d()
    End Sub
    Private Sub bXoa3D_MB_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.Del3d_MBMB_Solid()
    End Sub
    'Móng cọc
    Private Sub bTao3D_MC_Click(sender As Object, e As RoutedEventArgs)
        Ve3DMongCocExts.PRCMake3d_don_thang()
    End Sub
    Private Sub bXoa3D_MC_Click(sender As Object, e As RoutedEventArgs)
        Ve3DMongCocExts.Del3d_Mong_coc_Solid()
    End Sub
    'Đài móng
    Private Sub bTao3D_GM_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.PRCMakeMBGM3d()
    End Sub
    Private Sub bXoa3D_GM_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.Del3d_MBGM_Solid()
    End Sub
    'Mặt bằng cột
    Private Sub bTao3D_COT_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.MBC_PRCMake3d()
    End Sub
    Private Sub bXoa3D_COT_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.MBCDel3dSolid()
    End Sub
    'Mặt bằng dầm sàn
    Private Sub bTao3D_DAMSAN_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.MBD_PRCMake3d()
    End Sub
    Private Sub bXoa3D_DAMSAN_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.MBDDel3dSolid()
    End Sub
    'Mặt bằng Tường
    Private Sub bTao3D_TUONG_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.PRCMakeMBW3d()
    End Sub

    Private Sub bXoa3D_TƯƠNG_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.Del3d_MBW_Solid()
    End Sub
    'Mặt bằng Thang bộ
    Private Sub bTao3D_THANGBO_Click(sender As Object, e As RoutedEventArgs)

        cmd3dThangBo.PRCMake3d_thang_bo_thang()

    End Sub
    Private Sub bXoa3D_THANGBO_Click(sender As Object, e As RoutedEventArgs)

        Mat_Bang_Dam.MyCommands.Del3d_thang_bo_Solid()

    End Sub
    '--- 2 dong lệnh mới
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        ' Uses the current pickfirst selection when there is one. Otherwise it preselects every
        ' 3DSOLID or *LINE entity carrying XData under either of the two listed application names.
        ' In the filter, 0 is the entity type code, -3 marks the XData section, and 1001 is the
        ' registered application name.
        Dim ed = Curs.Editor
        Dim pso = ed.SelectImplied
        Dim ids As New List(Of ObjectId)
        Dim Imp As New List(Of ObjectId)
        If pso.Status = PromptStatus.OK Then
            ids = pso.Value.GetObjectIds.ToList
        Else
            Imp = Mat_Bang_Dam.EDs.SelectAll(ed, New Object() {0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE"})
            ' SetImpiled runs only when something matched, so an empty drawing does not clear or
            ' replace the selection before the view command runs.
            If Imp.Any Then
                Imp.SetImpiled
            End If
        End If
        ' Switches to the SW iso view, sets the current visual style and then zooms. Sending
        ' everything as one command string keeps the steps in order.
        RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Restarting the counter makes the next rotation click begin again at the first entry of
        ' viewIsos.
        i = 0
    End Sub
    'Xoay
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        ' The counter reaches 4 after the NWiso entry is used, and it wraps back to 0 here before
        ' it can index past the list.
        If i > 3 Then
            i = 0
        End If
        ' Interlocked.Increment runs first, so i - 1 is evaluated with the new value and the Min
        ' picks the old index. For example, with i = 2 the call returns 3 and i - 1 gives 2, so
        ' viewIsos(2), the NEiso view, runs and i is left at 3.
        RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub
    'TOPVIEW
    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        ' Returns to the plan view with the 2D visual style, the opposite of ISOVIEW_Click.
        RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub
    'RESET
    Private Sub RESET_Click(sender As Object, e As RoutedEventArgs)
        ' Resets all eight colors to fixed ACI values, repaints the UI and overwrites the stored
        ' settings, so the reset survives a reload.
        Mau3D_MD = Color.FromColorIndex(ColorMethod.ByAci, 93)
        Mau3D_MB = Color.FromColorIndex(ColorMethod.ByAci, 47)
        Mau3D_MC = Color.FromColorIndex(ColorMethod.ByAci, 51)
        Mau3D_GM = Color.FromColorIndex(ColorMethod.ByAci, 41)
        Mau3D_COT = Color.FromColorIndex(ColorMethod.ByAci, 30)
        Mau3D_DAMSAN = Color.FromColorIndex(ColorMethod.ByAci, 9)
        Mau3D_TUONG = Color.FromColorIndex(ColorMethod.ByAci, 145)
        Mau3D_THANGBO = Color.FromColorIndex(ColorMethod.ByAci, 11)

        ' Set UI theo màu
        ApplyColorToUI(Mau3D_MD, brdMau3D_MD, bTao3D_MD)
        ApplyColorToUI(Mau3D_MB, brdMau3D_MB, bTao3D_MB)
        ApplyColorToUI(Mau3D_MC, brdMau3D_MC, bTao3D_MC)
        ApplyColorToUI(Mau3D_GM, brdMau3D_GM, bTao3D_GM)
        ApplyColorToUI(Mau3D_COT, brdMau3D_COT, bTao3D_COT)
        ApplyColorToUI(Mau3D_DAMSAN, brdMau3D_DAMSAN, bTao3D_DAMSAN)
        ApplyColorToUI(Mau3D_TUONG, brdMau3D_TUONG, bTao3D_TUONG)
        ApplyColorToUI(Mau3D_THANGBO, brdMau3D_THANGBO, bTao3D_THANGBO)

        SaveColor("Mau3D_MD", Mau3D_MD)
        SaveColor("Mau3D_MB", Mau3D_MB)
        SaveColor("Mau3D_MC", Mau3D_MC)
        SaveColor("Mau3D_GM", Mau3D_GM)
        SaveColor("Mau3D_COT", Mau3D_COT)
        SaveColor("Mau3D_DAMSAN", Mau3D_DAMSAN)
        SaveColor("Mau3D_TUONG", Mau3D_TUONG)
        SaveColor("Mau3D_THANGBO", Mau3D_THANGBO)

    End Sub

    'PHAN TANG

    Private Sub RefreshLivZ()
        ' Clearing ItemsSource before setting it again forces Liv_Z to rebuild its rows, so
        ' changes made directly to TangItem properties in place appear on screen.
        Liv_Z.ItemsSource = Nothing
        Liv_Z.ItemsSource = DanhSachTang
    End Sub
    'Them
    Private Sub btnThemZ_Click(sender As Object, e As RoutedEventArgs)

        ' An empty list is first seeded with a ground row (STT 1, HTang 0, CaoDo 0). The text box
        ' is ignored on that click, so the first typed height is added on the next click.
        If DanhSachTang.Count = 0 Then
            DanhSachTang.Add(New TangItem() With {.STT = "1", .HTang = "0", .CaoDo = "0"})
        Else
            ' Kiểm tra tính hợp lệ: Phải chắc chắn txt_kcZ.Text là một số hợp lệ
            If IsNumeric(txt_kcZ.Text) Then
                Dim hTang = Double.Parse(txt_kcZ.Text)
                Dim caoDo = 0.0
                If DanhSachTang.Count > 0 Then
                    caoDo = Double.Parse(DanhSachTang(DanhSachTang.Count - 1).CaoDo)
                    caoDo += hTang
                End If
                ' STT is the new row's 1-based position, because Count is read before Add.
                DanhSachTang.Add(New TangItem() With {.STT = (DanhSachTang.Count + 1).ToString, .HTang = hTang.ToString, .CaoDo = caoDo.ToString})
            End If
        End If
        RefreshLivZ()
        TangZManager.SaveTangZ(DanhSachTang)
    End Sub
    'Sua
    Private Sub btnSuaZ_Click(sender As Object, e As RoutedEventArgs)
        ' Kiểm tra danh sách có dữ liệu
        Try
            If DanhSachTang.Count = 0 Then
                MessageBox.Show("Danh sách chưa có thông tin.", "Thông báo")
                Return
            End If

            ' Kiểm tra đã chọn dòng nào chưa
            Dim selectedIndex As Integer = Liv_Z.SelectedIndex
            If selectedIndex < 0 Then
                MessageBox.Show("Chọn tầng cần sửa.", "Thông báo")
                Return
            End If

            ' Kiểm tra tính hợp lệ: Phải chắc chắn txt_kcZ.Text là một số hợp lệ
            Dim newHTang = txt_kcZ.Text.Trim
            If Not IsNumeric(newHTang) Then
                Return
            End If

            ' Only HTang is replaced. CaoDo of this row and of every later row is recomputed from
            ' it. For example, heights 0, 3300, 3600 with the second row edited to 3000 give
            ' elevations 0, 3000, 6600.
            DanhSachTang(selectedIndex).HTang = newHTang
            UpdateRowIndexZ(selectedIndex)

            RefreshLivZ()
            TangZManager.SaveTangZ(DanhSachTang)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected floor and then renumbers and re-accumulates the rows that followed it,
    ''' so the later elevations drop by the removed height.
    ''' </summary>
    Private Sub btnXoaZ_Click(sender As Object, e As RoutedEventArgs)
        ' Kiểm tra danh sách có dữ liệu
        If DanhSachTang.Count = 0 Then
            MessageBox.Show("Danh sách chưa có thông tin.", "Thông báo")
            Return
        End If

        ' Kiểm tra đã chọn dòng nào chưa
        Dim selectedIndex As Integer = Liv_Z.SelectedIndex
        If selectedIndex < 0 Then
            MessageBox.Show("Chọn tầng cần xóa.", "Thông báo")
            Return
        End If

        Try
            ' Xóa hàng được chọn
            DanhSachTang.RemoveAt(selectedIndex)
            ' Cập nhật chỉ số của các hàng còn lại
            UpdateRowIndexZ(Math.Min(selectedIndex, DanhSachTang.Count - 1))
            RefreshLivZ()
            TangZManager.SaveTangZ(DanhSachTang)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears every floor and saves the empty list, so the next load also starts empty.
    ''' </summary>
    Private Sub btn_del_all_z_Click(sender As Object, e As RoutedEventArgs)
        DanhSachTang.Clear()
        RefreshLivZ()
        TangZManager.SaveTangZ(DanhSachTang)
    End Sub
    'Get_Data
    Private Sub btn_Get_data_z_Click(sender As Object, e As RoutedEventArgs)
        ' Seeding a ground row at 0 means the first picked height is added on top of elevation 0.
        If DanhSachTang.Count = 0 Then
            DanhSachTang.Add(New TangItem() With {.STT = "1", .HTang = "0", .CaoDo = "0"})
        End If
        Dim dsDiem As New ArrayList
        ' The flag is cleared before picking, so a true value afterwards can only come from this
        ' pick, which is then abandoned without changing the list.
        SYS_GET_OUT = False
        dsDiem = Get_Point_Array("Chọn các điểm là các trục Z: ")
        If SYS_GET_OUT Then
            RefreshLivZ()
            Return
        End If
        If dsDiem.Count < 2 Then
            MessageBox.Show("Số lượng điểm chọn tối thiểu là 2!", "Thông báo")
            RefreshLivZ()
            Return
        End If
        Using acDocLock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Dim dsCaoDo As New List(Of Double)
            For i As Integer = 0 To (dsDiem.Count - 1)
                Dim diem As Point3d = dsDiem(i)
                ' Only the Y coordinate counts. It is rounded to a whole unit, with .NET's default
                ' to-even rounding, and duplicates are dropped, so clicks on the same level
                ' collapse.
                Dim caoDo = Math.Round(diem.Y)
                If Not dsCaoDo.Contains(caoDo) Then
                    dsCaoDo.Add(caoDo)
                End If
            Next
            ' Sorting turns the distinct levels into consecutive story heights. For example, picks
            ' at Y 0.2, 3300.4, 6899.6 and 3300 give levels 0, 3300 and 6900, and heights 3300 and
            ' 3600 are appended above the current last CaoDo.
            dsCaoDo.Sort()
            For i As Integer = 1 To (dsCaoDo.Count - 1)
                Dim hTang = dsCaoDo(i) - dsCaoDo(i - 1)
                Dim caoDo = 0.0
                If DanhSachTang.Count > 0 Then
                    caoDo = Double.Parse(DanhSachTang(DanhSachTang.Count - 1).CaoDo)
                    caoDo += hTang
                End If
                DanhSachTang.Add(New TangItem() With {.STT = (DanhSachTang.Count + 1).ToString, .HTang = hTang.ToString, .CaoDo = caoDo.ToString})
            Next
        End Using
        RefreshLivZ()
        TangZManager.SaveTangZ(DanhSachTang)
    End Sub

    'Sự kiện chọn tầng muốn sửa
    Private Sub Liv_Z_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Copies the selected row's height into txt_kcZ, so btnSuaZ_Click starts from the current
        ' value.
        Try
            If Liv_Z.SelectedIndex < 0 Then
                Return
            End If
            Dim selectItem As TangItem = Liv_Z.SelectedItem
            txt_kcZ.Text = selectItem.HTang
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recomputes rows from startIndex to the end. It assumes the row before startIndex already
    ''' holds a correct CaoDo. A value that fails to parse ends the loop silently and leaves the
    ''' remaining rows as they were.
    ''' </summary>
    Private Sub UpdateRowIndexZ(startIndex As Integer)
        Try
            For i As Integer = Math.Max(0, startIndex) To DanhSachTang.Count - 1
                Dim hTang = Double.Parse(DanhSachTang(i).HTang)
                Dim caoDoTruoc = 0.0
                If i > 0 Then
                    caoDoTruoc = Double.Parse(DanhSachTang(i - 1).CaoDo)
                End If
                ' STT is rewritten along with CaoDo, so deleting a row also renumbers the rows
                ' after it.
                DanhSachTang(i).STT = (i + 1).ToString
                DanhSachTang(i).CaoDo = (hTang + caoDoTruoc).ToString
            Next
        Catch ex As Exception

        End Try
    End Sub

    'Định vị tầng
    Private Sub btn_DinhVi3Ds_Click(sender As Object, e As RoutedEventArgs)

        ' Places a story block that carries the whole floor table. The document is locked because
        ' the handler runs from a modeless panel rather than from a command.
        Using acDocLock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Dim IdBlockRef = StoryManages.CreateNewStoryBlockTableRecord(Curs.Database, 1.0)
            If Not IdBlockRef.IsNull Then
                EDs.WriteLine("Chương trình Chèn Block tầng T3/2026", "")
                ' This check runs after the block definition is created, so it only stops the
                ' insertion when no floor rows exist.
                If Liv_Z.Items.Count = 0 Then
                    MsgBox("Chưa có lưới tầng nào được tạo. Vui lòng tạo lưới trước khi Định vị .")
                    Return
                End If

                Dim IdBlockRef1 = New BlockReference(Point3d.Origin, IdBlockRef)
                Dim objcolE As New DBObjectCollection()
                Dim base As Point3d = Point3d.Origin
                Dim newbase As String = ""
                ' The jig drags an empty collection and returns the picked point in base.
                ' Cancelling skips the transaction, so nothing is inserted.
                If Jigs.JigTranslationWithoutBasePoint(objcolE, base, "", newbase, "Xác định vị trí") = PromptStatus.OK Then
                    objcolE.TransformBy(Matrix3d.Displacement(base.GetAsVector()))
                    Using acTrans As Transaction = Curs.Start(Nothing)
                        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite)
                        ' Makes sure the story layer exists, with color 3 and a continuous
                        ' linetype, before the reference is placed on it.
                        AddLayer(Curs.Database, StoryManages.StoryBlock, False, 3, "CONTINUOUS", False)
                        If IdBlockRef1 Is Nothing Then
                            MsgBox("Không tìm thấy block sxBRT.StoryBlock trong thư viện. Vui lòng kiểm tra lại.")
                            Return
                        Else

                            IdBlockRef1.Position = base
                            SetLayer(IdBlockRef1, StoryManages.StoryBlock)

                            IdBlockRef1.ToDatabase(acTrans, acBlkTblRec)

                            'XData
                            Dim rb = Xdatas.InitXdata(StoryManages.XName3D)
                            For i As Integer = 0 To (Liv_Z.Items.Count - 1)
                                Dim tang = CType(Liv_Z.Items(i), TangItem)
                                Xdatas.Append(rb, New Object() {tang.STT, tang.HTang, tang.CaoDo})
                            Next
                            IdBlockRef1.XData = rb
                        End If
                        ' End of block
                        acTrans.Commit()
                    End Using
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Returns the floors other commands should work on. Either flag returns every row. Otherwise
    ''' it returns the rows selected in Liv_Z. When nothing is selected, a prompt offers all floors,
    ''' and depending on the reply either all rows or an empty list is returned. Callers treat an
    ''' empty list as stop.
    ''' </summary>
    Public Function LayDanhSachTang(Optional vetang1 As Boolean = False, Optional laytatca As Boolean = False) As List(Of TangItem)
        Dim list = New List(Of TangItem)()
        ' An unbound or empty list shows a message and returns an empty list rather than Nothing,
        ' so callers only need to check Count.
        If Liv_Z.ItemsSource Is Nothing OrElse Liv_Z.ItemsSource.OfType(Of TangItem).Count = 0 Then
            MsgBox("Chưa có lưới tầng nào được tạo. Vui lòng tạo lưới trước khi chạy lệnh này.")
            Return list
        End If
        If laytatca OrElse vetang1 Then
            Return Liv_Z.ItemsSource.OfType(Of TangItem).ToList()
        End If

        list = Liv_Z.SelectedItems.OfType(Of TangItem).ToList()
        If list.Count = 0 Then
            Dim msg As String = lhMSG.MSG.Show("Chưa chọn tầng nào để tạo 3D. Bạn có muốn chọn TẤT CẢ các tầng Không?", "Chương trình Mặt bằng dầm", "Tất cả Tầng", "Cancel", "")
            If Not Mat_Bang_Dam.Maths.Eq(msg, "") Then Return list
            list = Liv_Z.ItemsSource.OfType(Of TangItem).ToList()
        End If
        Return list

    End Function

    Private Sub btnExportIFC_Click(sender As Object, e As RoutedEventArgs)
        vallavan.Tao3D.IfcExportManager.ExportSelectedToIFC()
    End Sub

    Private Sub btnExportSketchup_Click(sender As Object, e As RoutedEventArgs)
        vallavan.Tao3D.SketchupExportManager.ExportSelectedToDWG()
    End Sub
    Private Sub btnExportRevit_Click(sender As Object, e As RoutedEventArgs)
        vallavan.Tao3D.RevitExportManager.ExportSelectedToJson()
    End Sub

    Private Sub btnExport2DRevit_Click(sender As Object, e As RoutedEventArgs)
        Dim list = LayDanhSachTang(False, False)
        If list.Count = 0 Then Return
        ' The combo index is passed unchanged, so its item order must match the options
        ' DirectRevitManager expects.
        Dim vt As Integer = cmb_2D_Revit.SelectedIndex

        vallavan.Tao3D.DirectRevitManager.Export2D_ToJSON(vt, list.Cast(Of Object).ToList())

    End Sub

    Private Sub btnExport2DRevit_Reset_Click(sender As Object, e As RoutedEventArgs)
        vallavan.Tao3D.DirectRevitManager.ResetData()
    End Sub

    Private Sub btnExport2DRevit_Save_Click(sender As Object, e As RoutedEventArgs)
        Dim f As New Active_main
        ' When f.Kiem_Tra_Ban_Quyen99 is false, the Active_main dialog is shown modally and
        ' nothing is saved on that click.
        If Not f.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
            Return
        End If
        vallavan.Tao3D.DirectRevitManager.SaveDataToJSON()
    End Sub

    Private Sub btn_BIM4D_SXCAD_Click(sender As Object, e As RoutedEventArgs)

        RunCmdAsync(Me, "BIM4D_SXCAD ")

    End Sub
End Class
