' A WPF panel that holds the scaffold settings for one ZoneData and sends commands to AutoCAD. The
' constructor binds a new ZoneData as the DataContext. On Loaded, the combo box is filled with the
' two scaffold kinds and the listed controls are handed to PaletteUtils. UpdateLoaiGiaoUI then
' copies the combo's choice into Zone and locks or unlocks tbN1. The buttons show help or send
' commands to the active drawing, and the QTO button first calls Active_main's
' Kiem_Tra_Ban_Quyen99.
Imports System.Windows
Imports System.Windows.Controls
Imports CutSteelquameLin

Partial Public Class CaiDatGiaoWPF
    Inherits UserControl

    Public Property Zone As ZoneData

    Public Sub New()
        InitializeComponent()
        ' Zone must exist before DataContext is set so the XAML bindings target this instance;
        ' assigning Zone later does not rebind DataContext.
        Zone = New ZoneData()
        DataContext = Zone
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' 1. Cập nhật ComboBox
        Dim loaiGiao As New List(Of String) From {"GIÁO RINGLOCK", "GIÁO NÊM"}
        ' Order matters: index 0 is the Ringlock entry that UpdateLoaiGiaoUI tests by
        ' SelectedIndex.
        cbLoaiGiao.ItemsSource = loaiGiao

        ' 2. Load settings
        Dim controlsToSync As New List(Of UIElement) From {
            cbLoaiGiao, tbCaoTang, tbHSanDam, tbDayVan, tbCaoXGPhu,
            tbCaoXGChinh, tbDauKichTop, tbN1, tbN2, tbN3, tbN4, tbN5,
            tylebanve, cCHoChonLoThung, cSanBienDangBatKy
        }
        ' UpdateLoaiGiaoUI runs after this call, so the scaffold type follows whatever combo
        ' selection exists once these controls have been handed over.
        Global.vallavan.Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(controlsToSync, "VALLAVAN.MBD", Me.GetType().Name)
        UpdateLoaiGiaoUI()
    End Sub

    Private Sub UpdateLoaiGiaoUI()
        ' Returns quietly if a selection event arrives before the constructor has set Zone or
        ' before the combo exists.
        If Zone Is Nothing OrElse cbLoaiGiao Is Nothing Then Return
        ' Ringlock is chosen by index 0 or by the text containing RINGLOCK; for example, picking
        ' GIÁO NÊM (index 1, no RINGLOCK in the text) yields Neml.
        Dim isRinglock As Boolean = cbLoaiGiao.SelectedIndex = 0 OrElse cbLoaiGiao.Text.Contains("RINGLOCK")
        Zone.CurrentScaffoldType = If(isRinglock, ScaffoldType.Ringlock, ScaffoldType.Neml)
        ' N1 can only be typed in for Neml scaffolds.
        tbN1.IsReadOnly = isRinglock
        ' The self-assignment runs ZoneData's N1 setter again under the newly set scaffold type.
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
        System.Windows.MessageBox.Show(msg, "Hướng Dẫn Thuật Toán vallaVan", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Sub btnQTO_Click(sender As Object, e As RoutedEventArgs) Handles btnQTO.Click
        Dim activeMain As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 returns False, the Active_main dialog is shown modally and no
        ' command is sent.
        If Not activeMain.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeMain)
        Else
            ' Does nothing when no drawing is open; the trailing space in the command string
            ' submits it like Enter.
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_VALLAVAN ", True, False, False)
            End If
        End If
    End Sub

    Private Sub btnBatDen_Click(sender As Object, e As RoutedEventArgs) Handles btnBatDen.Click
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' Same pattern as the QTO button, without the Kiem_Tra_Ban_Quyen99 check.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("BOM_BATDEN ", True, False, False)
        End If
    End Sub

    Private Sub btnTatDen_Click(sender As Object, e As RoutedEventArgs) Handles btnTatDen.Click
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("BOM_TATDEN ", True, False, False)
        End If
    End Sub
End Class
