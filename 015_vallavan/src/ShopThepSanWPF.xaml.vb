' Drives a WPF palette for slab reinforcement shop drawings in AutoCAD. On load it fills the combo
' boxes and passes its input controls to PaletteUtils for settings handling. Each button either
' calls a module routine directly or queues a named AutoCAD command on the document with
' SendStringToExecute. The cutting buttons first copy the overlap, maximum bar length, support
' limit and cut style into static fields of CutSteelJig, taken from this panel and from the shared
' settings form. Those fields are set before the queued command runs, which happens only after the
' handler returns.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk
Imports Autodesk.AutoCAD
Imports system.windows.input
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports SharedDataCAD
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.mdl_MatBangLuoi


Partial Public Class ShopThepSanWPF

    ''' <summary>
    ''' Choices offered by both cut-zone boxes; one list instance backs both, so they show the same
    ''' six entries, "3" to "8".
    ''' </summary>
    Public KhoangBoTris As New List(Of String)() From {
        "3", "4", "5", "6", "7", "8"
        }

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        '1. DOC_DATA_PALETTE
        VungCatTren.ItemsSource = KhoangBoTris
        ' Index 0 preselects "3" so neither box starts empty.
        VungCatTren.SelectedIndex = 0
        VungCatDuoi.ItemsSource = KhoangBoTris
        VungCatDuoi.SelectedIndex = 0

        ' Quantity choices "1" to "10", with "1" preselected.
        SoLuongCK.ItemsSource = (New List(Of String)() From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        SoLuongCK.SelectedIndex = 0


        '2. ASSIGN AND READ DATA.
        Dim items As New List(Of UIElement)
        ' Only the controls in this list are passed to PaletteUtils, together with the
        ' "VALLAVAN.MBD" key and this class's name.
        items.Add(NorlazoVeThep)
        items.Add(VungCatTren)
        items.Add(VungCatDuoi)
        items.Add(KhoangNoiChong)
        items.Add(KhoangNeoTren)
        items.Add(KhoangNeoduoi)
        items.Add(KhoangCach2Thep)
        items.Add(TenCK)
        items.Add(SoLuongCK)
        items.Add(cb_tinh_lai_neo)
        items.Add(cb_neo_thiet_ke)


        '3. LOAD DATA TO UI
        PaletteUtils.AssignSaveAndGetSettings(items, "VALLAVAN.MBD", Me.GetType.Name)
    End Sub

    Private Sub DocMBDamSan_OnClick(sender As Object, e As RoutedEventArgs)
    End Sub


    Private Sub ChonDamX_OnClick(sender As Object, e As RoutedEventArgs)

        ' Queues the same command as ChonDamY with the Fence keyword appended. The trailing space
        ' in each string acts as Enter so AutoCAD submits it.
        DOC().SendStringToExecute("DrawBearing_VALLAVAN _Fence ", False, True, False)
    End Sub

    Private Sub ChonDamY_OnClick(sender As Object, e As RoutedEventArgs)
        DOC().SendStringToExecute("DrawBearing_VALLAVAN ", False, True, False)
    End Sub

    Private Sub CutThepSan_OnClick(sender As Object, e As RoutedEventArgs)

        ' Overlap is clamped to at least 0.
        vallavan.Shop_Thep_Dam.CutSteelJig.OverLapSteel = Math.Max(0, ToDouble(KhoangNoiChong.Text, 0))
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = Math.Max(1, ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text, 0))
        ' The support limit never falls below 100.
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxGoi = Math.Max(100, ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        ' Bar lengths under 1000 are scaled by 1000, so 11.7 becomes 11700; an entry converting to
        ' 0 is first lifted to 1 by Math.Max, then becomes 1000.
        If vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel < 1000 Then
            vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel * 1000
        End If
        ' Cut style is at least 1.
        vallavan.Shop_Thep_Dam.CutSteelJig.CutStyle = Math.Max(1, vallavan.Mat_Bang_Dam.Maths.ToInt(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbCutStyle.Text, 0))

        Dim F = New Active_main
        ' Only this automatic cut calls Kiem_Tra_Ban_Quyen99. When it returns False, the
        ' Active_main form is shown modally and no command is queued.
        If F.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(F)
            Exit Sub
        End If
        DOC.SendStringToExecute("CutFSteelAuto_vallaVan ", False, True, False)
    End Sub

    Private Sub DanhSoThep_OnClick(sender As Object, e As RoutedEventArgs)
        DOC.SendStringToExecute("DatLaiSoHieuThep_vallaVan ", False, True, False)
    End Sub

    Private Sub VeThepSan_OnClick(sender As Object, e As RoutedEventArgs)
        ' CONFIG_Load runs synchronously, so it finishes before VTS_vallaVan is queued.
        mdlVeSan.CONFIG_Load()
        DOC().SendStringToExecute("VTS_vallaVan ", False, True, False)
    End Sub

    Private Sub CatThepDienHoa_OnClick(sender As Object, e As RoutedEventArgs)
        Dim yNoiThep As Boolean = True
        DOC().SendStringToExecute("CatThep_VALLAVAN ", False, True, False)
    End Sub

    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        ' Reads MdiActiveDocument directly and returns when no drawing is open, rather than
        ' calling DOC().
        Dim acDocMgr As DocumentCollection = Core.Application.DocumentManager
        Dim acDoc As Document = acDocMgr.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub

        ' The "_." prefix requests the command by its global, unlocalized name.
        acDoc.SendStringToExecute("_._XTK_SXCAD ", False, False, False)

    End Sub

    Private Sub HienGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles HienGhiChuThep.Click
        ' Runs CatThepSanMdl's layer routine directly, with no command queued.
        Shop_Thep_Dam.CatThepSanMdl.TurnLayerOn()
    End Sub



    Private Sub AnGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles AnGhiChuThep.Click
        Shop_Thep_Dam.CatThepSanMdl.TurnLayerOff()
    End Sub

    Private Sub CutThuCong_OnClick(sender As Object, e As RoutedEventArgs)
        ' Here the overlap floor is 1 instead of 0, so an entry converting to 0 becomes 1.
        vallavan.Shop_Thep_Dam.CutSteelJig.OverLapSteel = Math.Max(1, ToDouble(KhoangNoiChong.Text, 0))
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = Math.Max(1, ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text, 0))
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxGoi = Math.Max(100, ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        If vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel < 1000 Then
            vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel * 1000
        End If
        vallavan.Shop_Thep_Dam.CutSteelJig.CutStyle = Math.Max(1, vallavan.Mat_Bang_Dam.Maths.ToInt(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbCutStyle.Text, 0))

        ' The manual cut queues its command without the check used by the automatic cut.
        DOC.SendStringToExecute("CutSteelManual_vallaVan ", False, True, False)
    End Sub

    Private Sub BNhanThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim acDocMgr As DocumentCollection = Core.Application.DocumentManager
        Dim acDoc As Document = acDocMgr.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub

        acDoc.SendStringToExecute("_.BeThep_vallaVan ", False, False, False)

    End Sub

    Private Sub CatNoiThepSanLienTuc_OnClick(sender As Object, e As RoutedEventArgs)
        ' Same limits as the automatic cut, but CutStyle is not assigned here, so the queued
        ' command sees whatever value that field already holds.
        vallavan.Shop_Thep_Dam.CutSteelJig.OverLapSteel = Math.Max(0, ToDouble(KhoangNoiChong.Text, 0))
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text, 0))
        vallavan.Shop_Thep_Dam.CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(vallavan.Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text, 0))
        If vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel < 1000 Then
            vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel = vallavan.Shop_Thep_Dam.CutSteelJig.MaxSteel * 1000
        End If

        DOC.SendStringToExecute("CutFSteelLienTuc_VALLAVAN ", False, True, False)
    End Sub
End Class
