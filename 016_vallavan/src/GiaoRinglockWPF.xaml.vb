' Fills the combo boxes of an AutoCAD palette control with fixed choice lists when it loads, hands
' a set of its inputs to Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings, and turns each button
' click into a command string queued on the active drawing. Clicks do no drawing work here: they
' only send command names such as THXG1_SXCAD to AutoCAD's command line, where AutoCAD runs
' whatever command is defined under that name. Most button handlers first build an Active_main and
' check Kiem_Tra_Ban_Quyen99, showing that object as a modal dialog and stopping when it returns
' False. The btnVRS, btnVRD, btnVTG and btnMCDam handlers send their command directly.
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class GiaoRinglockWPF

    ''' <summary>
    ''' The lists are built anew on every load, so each time the control is loaded its combo boxes
    ''' get fresh ItemsSource collections holding these exact strings.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim lstBuocGiao As New List(Of String) From {"1200x900x600", "1200x900", "1200x600", "900x600"}
        cbBuocGiao.ItemsSource = lstBuocGiao
        Dim lstBuocGiaoDam As New List(Of String) From {"1200x1200", "900x1200", "600x1200", "600x900", "600x600", "900x900"}
        cbBuocGiaoDam.ItemsSource = lstBuocGiaoDam
        Dim lstPA As New List(Of String) From {"Full", "Pattern", "Cross", "Concentric"}
        cbPA.ItemsSource = lstPA
        Dim lst_Xa_Go_Loai_Chinh_San As New List(Of String) From {"Xà gồ đơn", "Xà gồ đôi"}
        cbXaGoLoaiChinhSan.ItemsSource = lst_Xa_Go_Loai_Chinh_San
        ' This is a separate list instance with the same two entries as the one above, so the two
        ' combo boxes do not share one collection.
        Dim lst_Xa_Go_Loai_Chinh_Dam As New List(Of String) From {"Xà gồ đơn", "Xà gồ đôi"}
        cbXaGoDam.ItemsSource = lst_Xa_Go_Loai_Chinh_Dam
        Dim lstCatSanTheo As New List(Of String) From {"Cạnh Dài", "Cạnh Ngắn"}
        cbCatSanTheo.ItemsSource = lstCatSanTheo
        ' This runs only after every ItemsSource is set, so each combo box already holds its
        ' choices when it is passed on, together with the key "SXCAD.MBD" and the runtime type
        ' name, which is GiaoRinglockWPF for this class itself.
        Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(New List(Of System.Windows.UIElement) From {cbBuocGiao, cbBuocGiaoDam, cbPA, tbXaGoKhoSan, cbXaGoLoaiChinhSan, tbKCXGPhuSan, tbDaiXGChinhDam, cbXaGoDam, tbRongDam, tbKCXGPhuDam},
                                       "SXCAD.MBD", MyBase.GetType().Name)
    End Sub

    Private Sub btnVRS_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnVRS.Click
        ' Nothing is sent when no drawing is open.
        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing) Then
            ' The trailing space acts as Enter so that AutoCAD runs the command. The True, False,
            ' False arguments make SendStringToExecute activate the document, not wrap up an
            ' inactive document, and not echo the command.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VRS1_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnVRD_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnVRD.Click
        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing) Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VRD1_VALLAVAN ", True, False, False)
        End If
    End Sub
    Private Sub btnVTG_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnVTG.Click
        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing) Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("VTG1_VALLAVAN ", True, False, False)
        End If
    End Sub
    Private Sub btnXG1_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnXG1.Click
        ' A new Active_main is created on every click. When Kiem_Tra_Ban_Quyen99 is False, that
        ' same instance is shown and the command is not sent even after the dialog closes, so the
        ' user must click the button again.
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            ' ShowModalDialog blocks until the dialog is closed, and then the handler exits.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXG1_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnXG2_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnXG2.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXG21_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnXGDam_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnXGDam.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("THXGDAM1_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnMCSan_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnMCSan.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("MCSAN1_SXCAD ", True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' This handler sends MCDAM1_SXCAD without the Active_main check that btnMCSan performs.
    ''' </summary>
    Private Sub btnMCDam_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnMCDam.Click
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("MCDAM1_SXCAD ", True, False, False)
        End If
    End Sub
    Private Sub btnRVSan_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnRVSan.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' The command name must match a defined AutoCAD command exactly, including the
            ' _VALLAVAN suffix used here in place of _SXCAD.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("RVS_VALLAVAN ", True, False, False)
        End If
    End Sub
    Private Sub btnRVDam_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnRVDam.Click
        Dim act As New Active_main
        If act.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("RVD_VALLAVAN ", True, False, False)
        End If
    End Sub
End Class
