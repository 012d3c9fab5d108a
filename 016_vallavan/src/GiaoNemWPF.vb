' Serves as an AutoCAD palette panel: on load it fills its dropdowns with fixed choices and passes
' a chosen set of its inputs to PaletteUtils.AssignSaveAndGetSettings under the "VALLAVAN.MBD" key
' and this class's name. Each button then queues one AutoCAD command string on the active drawing
' through SendStringToExecute. The VWS, VGD and VCC2 buttons send straight away. Every other
' button first calls Kiem_Tra_Ban_Quyen99 on a fresh Active_main; when that returns False it shows
' that object as a modal dialog and sends nothing. Without an active document no command is sent.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports vallavan.Mat_Bang_Dam

Partial Public Class GiaoNemWPF
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' The item lists are assigned before the helper call, so every dropdown already holds its
    ''' choices when the helper receives it.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' The entries are plain fixed strings, so a selection is always exactly one of them, such
        ' as "1200x900x600"; anything matching on the selected value must use these spellings.
        Dim comboboxList_LoaiThep As New List(Of String) From {"1200x900x600", "1200x900", "1200x600", "900x600"}
        cbBuocGiao.ItemsSource = comboboxList_LoaiThep

        Dim comboboxList_GiaoDam_LoaiThep As New List(Of String) From {"1200x1200", "900x1200", "600x1200", "600x900", "600x600", "900x900"}
        cbBuocGiaoDam.ItemsSource = comboboxList_GiaoDam_LoaiThep

        Dim comboboxList_LoaiThep_san As New List(Of String) From {"Xà gồ đơn", "Xà gồ đôi"}
        cbXaGoLoaiChinhSan.ItemsSource = comboboxList_LoaiThep_san

        ' Holds the same two entries as the list for cbXaGoLoaiChinhSan, but it is a separate List
        ' instance, so each dropdown gets its own source.
        Dim comboboxList_LoaiThep_dam As New List(Of String) From {"Xà gồ đơn", "Xà gồ đôi"}
        cbXaGoDam.ItemsSource = comboboxList_LoaiThep_dam

        Dim comboboxList_CatSanTheo As New List(Of String) From {"Cạnh Dài", "Cạnh Ngắn"}
        cbCatSanTheo.ItemsSource = comboboxList_CatSanTheo

        ' Only the controls named in this list are handed to the helper under the
        ' "VALLAVAN.MBD" key and this class's name; a control left out gets nothing from that
        ' call.
        Dim comboboxControls As New List(Of UIElement) From {
            cbBuocGiao, cbBuocGiaoDam, tbXaGoKhoSan, cbXaGoLoaiChinhSan,
            tbKCXGPhuSan, tbDaiXGChinhDam, cbXaGoDam, tbRongDam,
            tbKCXGPhuDam, cbCatSanTheo
        }
        ' Gọi hàm setup
        PaletteUtils.AssignSaveAndGetSettings(comboboxControls, "VALLAVAN.MBD", Me.GetType().Name)

    End Sub
    Private Sub btnVWS_Click(sender As Object, e As RoutedEventArgs) Handles btnVWS.Click
        ' With no drawing open there is no document to queue the command on, so the click is
        ' ignored without any message.
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' The trailing space ends the command as Enter would. The flags activate the document,
            ' leave no inactive document to wrap up, and suppress echo. The command runs after
            ' this handler returns, not inside it.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VWS_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnVGD_Click(sender As Object, e As RoutedEventArgs) Handles btnVGD.Click
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VGD_SXCAD ", True, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Gated button: the check below must pass before the command is sent.
    ''' </summary>
    Private Sub btnVWD_Click(sender As Object, e As RoutedEventArgs) Handles btnVWD.Click
        ' A new Active_main is made on every click. The check runs before the document test, so
        ' the dialog can appear even when no drawing is open.
        Dim act = New vallavan.Active_main
        ' The handler returns after the dialog closes, whatever happened in it. The command is
        ' therefore only sent on a later click whose check passes.
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VWD_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnVCC2_Click(sender As Object, e As RoutedEventArgs) Handles btnVCC2.Click
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VCC2_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Follows the same gate-then-send order as btnVWD_Click, sending THXG_SXCAD; only the command
    ''' string differs.
    ''' </summary>
    Private Sub btnXG1_Click(sender As Object, e As RoutedEventArgs) Handles btnXG1.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXG_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Same gated pattern, sending THXG2_SXCAD.
    ''' </summary>
    Private Sub btnXG2_Click(sender As Object, e As RoutedEventArgs) Handles btnXG2.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXG2_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Same gated pattern, sending THXGDAM_SXCAD.
    ''' </summary>
    Private Sub btnXGDam_Click(sender As Object, e As RoutedEventArgs) Handles btnXGDam.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXGDAM_SXCAD ", True, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Same gated pattern, sending MCSAN_SXCAD.
    ''' </summary>
    Private Sub btnMCSan_Click(sender As Object, e As RoutedEventArgs) Handles btnMCSan.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("MCSAN_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Same gated pattern, sending MCDAM_SXCAD.
    ''' </summary>
    Private Sub btnMCDam_Click(sender As Object, e As RoutedEventArgs) Handles btnMCDam.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("MCDAM_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Same gated pattern, but this command name ends in _VALLAVAN instead of _SXCAD, so the exact
    ''' string RVS_VALLAVAN must be kept.
    ''' </summary>
    Private Sub btnRVSan_Click(sender As Object, e As RoutedEventArgs) Handles btnRVSan.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("RVS_VALLAVAN ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Same gated pattern as btnRVSan_Click, sending RVD_VALLAVAN.
    ''' </summary>
    Private Sub btnRVDam_Click(sender As Object, e As RoutedEventArgs) Handles btnRVDam.Click
        Dim act = New vallavan.Active_main
        If (Not act.Kiem_Tra_Ban_Quyen99()) Then
            ' Hiển thị form kích hoạt
            Application.ShowModalDialog(act)
            Return ' Dừng thực hiện nếu chưa kích hoạt
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("RVD_VALLAVAN ", True, False, False)
        End If
    End Sub
End Class
