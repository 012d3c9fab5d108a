' A WPF settings panel for scaffold layout in AutoCAD, backed by one ZoneData object that serves
' as its DataContext. On load it fills the scaffold-type combo, hands the input controls to
' PaletteUtils for saving and restoring their settings, and then pushes the selected scaffold type
' into Zone. The buttons show a help message or send named commands to the active drawing; the QTO
' command runs only after a license check.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.Mat_Bang_Dam

Public Class CaiDatGiaoWPF
    ''' <summary>
    ''' Created in the constructor and set as DataContext, so the bindings resolve against this
    ''' instance; UpdateLoaiGiaoUI writes the scaffold type into it.
    ''' </summary>
    Public Property Zone As ZoneData

    Public Sub New()
        InitializeComponent()
        Zone = New ZoneData()
        Me.DataContext = Zone
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Khởi tạo dữ liệu cho Combobox Loại Giáo
        Dim loaiGiaoList As New List(Of String) From {"GIÁO RINGLOCK", "GIÁO NÊM"}
        ' Order matters: index 0 is the Ringlock entry, which UpdateLoaiGiaoUI maps to
        ' ScaffoldType.RingLock.
        cbLoaiGiao.ItemsSource = loaiGiaoList

        ' Lưu và đọc lại cài đặt của các ô nhập
        Dim inputControls As New List(Of UIElement) From {
            cbLoaiGiao, tbCaoTang, tbHSanDam, tbDayVan, tbCaoXGPhu, tbCaoXGChinh, tbDauKichTop,
            tbN1, tbN2, tbN3, tbN4, tbN5, tylebanve,
            cCHoChonLoThung, cSanBienDangBatKy
        }
        ' Runs after the combo has its items and before UpdateLoaiGiaoUI, so the scaffold type is
        ' derived from the restored values.
        Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(inputControls, "VALLAVAN.MBD", Me.GetType().Name)

        ' Cập nhật giao diện theo loại giáo
        UpdateLoaiGiaoUI()
    End Sub

    Private Sub UpdateLoaiGiaoUI()
        ' Guards against calls that arrive before the constructor has assigned Zone or before the
        ' combo exists.
        If Zone Is Nothing OrElse cbLoaiGiao Is Nothing Then Return

        ' SelectedIndex 0 gives RingLock and index 1 ("GIÁO NÊM") gives Wedge. With no selection
        ' (-1), the choice falls back to the text, so empty text gives Wedge.
        Dim isRingLoc As Boolean = (cbLoaiGiao.SelectedIndex = 0 OrElse cbLoaiGiao.Text.Contains("RINGLOCK"))

        ' Push data to engine
        Zone.CurrentScaffoldType = If(isRingLoc, ScaffoldType.RingLock, ScaffoldType.Wedge)

        ' N1 can be typed in only for the wedge type.
        tbN1.IsReadOnly = isRingLoc
        ' Reassigning N1 to itself runs its setter again after the scaffold type has changed.
        Zone.N1 = Zone.N1
    End Sub

    Private Sub cbLoaiGiao_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cbLoaiGiao.SelectionChanged
        UpdateLoaiGiaoUI()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As RoutedEventArgs) Handles btnHelp.Click
        Dim msg As String = "HƯỚNG DẪN THUẬT TOÁN BỐ TRÍ GIÁO vallaVan" & vbCrLf & vbCrLf &
            "1. LỆNH VẼ MẶT CẮT (MCSAN / MCDAM)" & vbCrLf &
            "Thuật toán Vẽ Mặt cắt sử dụng cơ chế tịnh tiến không gian tự động 100%. Code sẽ lấy thông thủy (H_req) chặt ra các modul lồng ghép đệ quy ưu hóa khoảng hở Kích chữ U (gap < 700). Nó bỏ qua thông số bạn gõ ở bảng N1..N5." & vbCrLf & vbCrLf &
            "2. BẢN CHẤT CỦA BẢNG TỔ HỢP GIÁO ĐỨNG (N1..N5)" & vbCrLf &
            "Bảng (N1..N5) phục vụ duy nhất 2 mục đích cốt lõi cho kỹ sư:" & vbCrLf &
            "a) TÍNH TOÁN SƠ BỘ (LIVE PREVIEW)" & vbCrLf &
            "- Chân kích (L2) = H_req - L1 - [Tổng N1..N5]. Nếu L2 vọt quá mức an toàn, bạn buộc phải tự bổ sung hoặc hoán đổi cây giáo lớn hơn." & vbCrLf &
            "b) THỐNG KÊ (BOM MẶT BẰNG)" & vbCrLf &
            "- Khi chạy BOM, code tự quét đếm số chân giáo trên Model 2D. Sau đó nhân với [Số lượng N1..N5 bạn đã chốt] để xuất Excel. Giải thuật này giúp bạn CHỦ ĐỘNG ÁP ĐỊNH MỨC THEO KHO BÃI thay vì bị khóa chết vào máy tính." & vbCrLf & vbCrLf &
            "3. MẸO QUÉT BOM GIẰNG (GN/GC) CHUẨN XÁC" & vbCrLf &
            "Phần mềm sẽ quét các đường giằng MẶT BẰNG BẠN ĐÃ VẼ (RINGGN, RINGGC, NEMGN) rồi nhân với Hệ số tầng (GN, GC) để tính ra định mức chuẩn mà không bị nhân trùng tại mắt kết nối."

        MessageBox.Show(msg, "Hướng Dẫn Thuật Toán vallaVan", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Sub btnQTO_Click(sender As Object, e As RoutedEventArgs) Handles btnQTO.Click
        Dim activeForm As New Active_main()
        ' If the license check fails, the activation dialog is shown modally and no command is
        ' sent.
        If Not activeForm.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeForm)
            Exit Sub
        Else
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                ' The trailing space ends the command like Enter. The command is queued and runs
                ' after this handler returns, and it is not echoed.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_VALLAVAN ", True, False, False)
            End If
        End If
    End Sub

    Private Sub btnBatDen_Click(sender As Object, e As RoutedEventArgs) Handles btnBatDen.Click
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' Does nothing when no drawing is open.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("BOM_BATDEN ", True, False, False)
        End If
    End Sub

    Private Sub btnTatDen_Click(sender As Object, e As RoutedEventArgs) Handles btnTatDen.Click
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' Same pattern as btnBatDen_Click, with the BOM_TATDEN command.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("BOM_TATDEN ", True, False, False)
        End If
    End Sub
End Class
