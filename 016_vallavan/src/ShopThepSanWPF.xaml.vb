' A WPF panel hosted in AutoCAD that fills its dropdowns when loaded, passes a set of its controls
' with a settings key to AssignSaveAndGetSettings, and turns each button click into an AutoCAD
' command string queued on the active document. Before queuing, the three cutting handlers copy
' overlap, maximum bar length and maximum support values from this panel and from
' _ShopThepSettingsWPF into shared CutSteelJig fields. The trailing space in each command string
' submits it like pressing Enter.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports vallavan.ShopClientSDK.ShopSQL
Imports vallavan.Shop_Thep_Dam
Imports vallavan.Shop_Thep_Dam.MyCommands
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.PaletteUtils

Public Class ShopThepSanWPF
    ''' <summary>
    ''' The same list instance feeds both VungCatTren and VungCatDuoi, so both offer the six choices
    ''' "3" to "8" and start on "3".
    ''' </summary>
    Public KhoangBoTris As New List(Of String) From {"3", "4", "5", "6", "7", "8"}

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        VungCatTren.ItemsSource = KhoangBoTris
        VungCatTren.SelectedIndex = 0


        VungCatDuoi.ItemsSource = KhoangBoTris
        VungCatDuoi.SelectedIndex = 0


        Dim list_so_luong As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
        SoLuongCK.ItemsSource = list_so_luong
        SoLuongCK.SelectedIndex = 0

        ' This runs after the item sources and default indexes are set, so those defaults are
        ' already in place when the controls are passed in.
        AssignSaveAndGetSettings(New List(Of UIElement) From {NorlazoVeThep, VungCatTren, VungCatDuoi,
        KhoangNoiChong, KhoangNeoTren, KhoangNeoduoi, KhoangCach2Thep, TenCK, SoLuongCK, cb_tinh_lai_neo, cb_neo_thiet_ke}, "VALLAVAN.MBD", Me.GetType.Name)
    End Sub

    Private Sub DocMBDamSan_OnClick(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Sub ChonDamX_OnClick(sender As Object, e As RoutedEventArgs)
        ' This differs from ChonDamY_OnClick only by the "_Fence" option appended to the same
        ' command.
        EDs.DOC().SendStringToExecute("DrawBearing_VALLAVAN _Fence ", False, True, False)
    End Sub

    Private Sub ChonDamY_OnClick(sender As Object, e As RoutedEventArgs)
        EDs.DOC().SendStringToExecute("DrawBearing_VALLAVAN ", False, True, False)
    End Sub

    Private Sub CutThepSan_OnClick(sender As Object, e As RoutedEventArgs)

        ' Overlap is floored at 0 here and in CatNoiThepSanLienTuc_OnClick, but at 1 in
        ' CutThuCong_OnClick.
        CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))
        CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbSteelMax.Text, 0))
        ' MaxGoi is never below 100.
        CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        ' Lengths under 1000 are scaled up by 1000. For example, 11.7 becomes 11700, and an empty
        ' or zero entry floored to 1 becomes 1000.
        If CutSteelJig.MaxSteel < 1000 Then
            CutSteelJig.MaxSteel *= 1000
        End If

        ' CutStyle is never below 1.
        CutSteelJig.CutStyle = Math.Max(1, Maths.ToInt(_ShopThepSettingsWPF.cbCutStyle.Text, 0))

        Dim sh = New Active_main()
        ' The automatic cut is queued only when Kiem_Tra_Ban_Quyen99 returns True. Otherwise the
        ' Active_main dialog is shown modally and no command is sent.
        If Not sh.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(sh)
        Else

            EDs.DOC().SendStringToExecute("CutFSteelAuto_vallaVan ", False, True, False)
        End If
    End Sub

    Private Sub DanhSoThep_OnClick(sender As Object, e As RoutedEventArgs)
        EDs.DOC().SendStringToExecute("DatLaiSoHieuThep_vallaVan ", False, True, False)
    End Sub
    Private Sub VeThepSan_OnClick(sender As Object, e As RoutedEventArgs)
        mdlVeSan.CONFIG_Load()
        EDs.DOC().SendStringToExecute("VTS_vallaVan ", False, True, False)
    End Sub
    Private Sub CatThepDienHoa_OnClick(sender As Object, e As RoutedEventArgs)
        EDs.DOC().SendStringToExecute("CatThep_VALLAVAN ", False, True, False)
    End Sub

    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        ' Unlike the EDs.DOC() handlers, this returns quietly when no drawing is active.
        Dim docMng = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

        Dim doc = docMng.MdiActiveDocument
        If doc Is Nothing Then Return
        doc.SendStringToExecute("_._XTK_VALLAVAN ", False, False, False)

    End Sub

    Private Sub HienGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles HienGhiChuThep.Click
        CatThepSanMdl.TurnLayerOn()
    End Sub

    Private Sub AnGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles AnGhiChuThep.Click
        CatThepSanMdl.TurnLayerOff()
    End Sub

    Private Sub CutThuCong_OnClick(sender As Object, e As RoutedEventArgs)
        ' Unlike the other cut handlers, this one sends the command without the
        ' Kiem_Tra_Ban_Quyen99 check.
        CutSteelJig.OverLapSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))
        CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbSteelMax.Text, 0))
        CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        If CutSteelJig.MaxSteel < 1000 Then
            CutSteelJig.MaxSteel *= 1000
        End If

        CutSteelJig.CutStyle = Math.Max(1, Maths.ToInt(_ShopThepSettingsWPF.cbCutStyle.Text, 0))
        EDs.DOC().SendStringToExecute("CutSteelManual_vallaVan ", False, True, False)

    End Sub


    Private Sub BNhanThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim docMng = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

        Dim doc = docMng.MdiActiveDocument
        If doc Is Nothing Then Return
        doc.SendStringToExecute("_.BeThep_vallaVan ", False, False, False)
    End Sub

    ''' <summary>
    ''' CutStyle is not set here, so CutSteelJig keeps whatever value an earlier cut handler left.
    ''' The command is queued without the Kiem_Tra_Ban_Quyen99 check.
    ''' </summary>
    Private Sub CatNoiThepSanLienTuc_OnClick(sender As Object, e As RoutedEventArgs)

        CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))
        CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbSteelMax.Text, 0))
        CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(_ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        If CutSteelJig.MaxSteel < 1000 Then
            CutSteelJig.MaxSteel *= 1000
        End If

        EDs.DOC().SendStringToExecute("CutFSteelLienTuc_VALLAVAN ", False, True, False)
    End Sub
End Class
