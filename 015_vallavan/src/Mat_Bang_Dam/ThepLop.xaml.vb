' Code-behind for a WPF panel inside AutoCAD whose buttons call shared drawing routines:
' point-based insertion, automatic placement from a picked interior point, a counted table, plan
' copying, show/hide toggles and a cross-section command. On load, the values of selected input
' controls are saved and restored. The cross-section button places the section name and height in
' static fields of CmdTaoMatCatDams and then queues the MCS_VALLAVAN command, so those fields are
' set before that command runs.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Com
Imports vallavan.bribeNia.My_Account
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Public Class ThepLop
    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs)
        ' Each control listed here has its value saved and restored under "VALLAVAN.MBD" and this
        ' control's type name, so a control added to the list becomes persistent.
        Dim list = New List(Of UIElement) From {tbChieuCao, tbChieuCaoMC, txtMC, DLD, tbMLD, DLT, tbMLT}
        AssignSaveAndGetSettings(list, "VALLAVAN.MBD", Me.GetType.Name)
    End Sub

    Private Sub bThepDoc_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' True selects one mode of GetInsertPoint; the neighbouring button passes False for the
        ' other.
        Call InsertAtPoints.GetInsertPoint(True)
    End Sub

    Private Sub bThepNgang_Click(sender As Object, e As Windows.RoutedEventArgs)
        Call InsertAtPoints.GetInsertPoint(False)
    End Sub

    Private Sub bThongKeThep_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim reult1 = MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?",
                                     "Thống kê thép sàn",
                                     MessageBoxButton.YesNo,
                                     MessageBoxImage.Question)
        ' Only a Yes answer sets the override flag; No passes False to the count.
        Dim overrideNumThepLop = reult1 = MessageBoxResult.Yes
        Dim cauKiens = clsThepCoKhoangRai.ThongKeThepSanNew(MyCommands.taodamwpf.TenCK.Text,
                                                            MyCommands.taodamwpf.SoluongCK.Text,
                                                            overrideNumThepLop)
        ' The table is drawn only when the count returned at least one item.
        If cauKiens.Any Then TongHopBlockSteels.DrawTable(cauKiens)
    End Sub

    Private Sub bCopyPlanL_Click(sender As Object, e As Windows.RoutedEventArgs)
        CopyMatBangTheps.Copy()
    End Sub

    Private Sub bSteelAutoLD_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtOpts = New PromptPointOptions(vbLf + "Specify internal point: ")
        Dim doc = Curs.Editor
        Dim pPtRes = doc.GetPoint(pPtOpts)

        If pPtRes.Status = PromptStatus.OK Then
            ' The picked point is converted to world coordinates before it is used.
            Dim pt = pPtRes.Value.ToWCS
            InsertSteelsAuto.AutoInsertDrawSteels(pt, "XMBLD", True)
        End If
    End Sub

    Private Sub bSteelAutoLT_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtOpts = New PromptPointOptions(vbLf + "Specify internal point: ")
        Dim doc = Curs.Editor
        Dim pPtRes = doc.GetPoint(pPtOpts)

        If pPtRes.Status = PromptStatus.OK Then
            Dim pt = pPtRes.Value.ToWCS
            InsertSteelsAuto.AutoInsertDrawSteels(pt, "XMBLT", True)
        End If
    End Sub

    Private Sub bThepSanCu1_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' The trailing space submits the command as if Enter were pressed.
        EDs.DOC.SendStringToExecute("VTS_vallaVan ", False, True, False)
    End Sub

    Private Sub BFloorCrossSection_OnClick(sender As Object, e As RoutedEventArgs)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        CmdTaoMatCatDams.SectionName = txtMC.Text
        ' Math.Max keeps the height at least 0.01, so a parsed 0 or -5 becomes 0.01.
        CmdTaoMatCatDams.height = Math.Max(0.01, tbChieuCaoMC.Text.ToDouble(0))
        ' SendStringToExecute runs the command after this handler returns.
        doc.SendStringToExecute("_.MCS_VALLAVAN ", False, False, False)
    End Sub

    ''' <summary>
    ''' Registering the method as a command lets the handler above start it by name.
    ''' </summary>
    <CommandMethod("MCS_VALLAVAN")>
    Public Sub Tao_Mat_cat_san()
        CmdTaoMatCatDams.CreateMCDSection(True)
    End Sub

    Private Sub bOnKhoangRai_Click(sender As Object, e As Windows.RoutedEventArgs)
        clsThepCoKhoangRai.AnHienTatCaKhoangRai("ON")
    End Sub

    Private Sub bOffKhoangRai_Click(sender As Object, e As Windows.RoutedEventArgs)
        clsThepCoKhoangRai.AnHienTatCaKhoangRai("OFF")
    End Sub

End Class
End Namespace
