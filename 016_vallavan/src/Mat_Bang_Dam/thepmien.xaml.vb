' Code-behind for a WPF palette panel inside AutoCAD. Its click handlers either prompt in the
' drawing editor for points and pass the results to the steel-insertion helpers, or hand off
' directly to other modules, or queue command strings for AutoCAD to run. Some handlers read input
' values from the shared MyCommands.thepmien and MyCommands.taodamwpf instances instead of this
' panel's own fields. The cross-section handler first stores its inputs in static fields on
' CmdTaoMatCatDams and only then queues its command.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Class ThepMien

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs)

        ' These are the controls passed to PaletteUtils, under the key "SXCAD.MBD" and this
        ' class's runtime name, when the panel loads.
        Dim controls As New List(Of Windows.UIElement) From {
            tbChieuCao, tbChieuCaoMC, txtMC,
            DMD, tbMMD,
            DMT, tbMMT,
            DTCT, tbMMCT,
            KCMD, cLcanhNgan
        }

        PaletteUtils.AssignSaveAndGetSettings(controls, "SXCAD.MBD", Me.GetType().Name)
    End Sub

    Private Sub bThongKeThep_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim block As New Active_main
        ' When this check returns False, the Active_main dialog is shown modally and no statistics
        ' are produced.
        If Not block.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(block)
            Exit Sub
        End If
        Dim x = Windows.MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?", "Thống kê thép sàn", Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.Question)
        Dim reloadTen As Boolean = False
        ' Only a Yes answer sets reloadTen; No leaves it False.
        If x = Windows.MessageBoxResult.Yes Then
            reloadTen = True
        End If

        Dim allItems As List(Of CauKienInfor) = clsThepCoKhoangRai.ThongKeThepSanNew(MyCommands.taodamwpf.TenCK.Text, MyCommands.taodamwpf.SoluongCK.Text, reloadTen)

        ' The table is drawn only when at least one item comes back, so an empty result draws
        ' nothing.
        If allItems.Any Then TongHopBlockSteels.DrawTable(allItems)
    End Sub

    Private Sub bMT1Thanh_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtRes1 As PromptPointResult
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions("")
        pPtOpts.Message = vbLf & "Specify first point: "
        Dim ed As Editor = Curs.Editor
        pPtRes1 = ed.GetPoint(pPtOpts)
        If pPtRes1.Status <> PromptStatus.OK Then Return
        Dim pt1 = pPtRes1.Value.ToWCS()
        pPtOpts.Message = vbLf & "Specify second point: "
        ' Using the first point as the base point makes the editor draw a rubber-band line from it
        ' while the user picks the second point.
        pPtOpts.BasePoint = pPtRes1.Value
        pPtOpts.UseBasePoint = True
        pPtRes1 = ed.GetPoint(pPtOpts)
        If pPtRes1.Status <> PromptStatus.OK Then Return
        Dim pt2 = pPtRes1.Value.ToWCS()

        ' Writing to the database from a palette requires the document lock; any exception is
        ' reported on the command line instead of escaping the handler.
        Using Curs.Document.LockDocument()
            Try
                Dim line1 As New Autodesk.AutoCAD.DatabaseServices.Line(pt1, pt2)
                ' Both length arguments are half the picked distance, so picking (0,0) and
                ' (4000,0) passes 2000 and 2000.
                InsertSteelBlocks.InsertSteel(line1, "XMBMT", MyCommands.thepmien.DMT.Text, MyCommands.thepmien.tbMMT.Text, 0.5 * pt1.Dist2d(pt2), 0.5 * pt1.Dist2d(pt2), "THEP-LOAI 4", True, -0.25)
            Catch ex As Exception
                ed.WriteMessage(vbLf & ex.Message)
            End Try
        End Using
    End Sub

    Private Sub bMTCauTao_Click(sender As Object, e As Windows.RoutedEventArgs)
    End Sub

    Private Sub bCopyPlanL_Click(sender As Object, e As Windows.RoutedEventArgs)
        CopyMatBangTheps.Copy()
    End Sub

    Private Sub bSteelAutoM_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtRes As PromptPointResult
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions("")
        pPtOpts.Message = vbLf & "Specify internal point: "
        Dim ed As Editor = Curs.Editor
        pPtRes = ed.GetPoint(pPtOpts)
        If pPtRes.Status <> PromptStatus.OK Then Return
        Dim pt = pPtRes.Value.ToWCS
        ' The three auto handlers share the same point prompt and differ only in the string and
        ' Boolean they pass here.
        InsertSteelsAuto.AutoInsertDrawSteels(pt, "XMBMD", True)
    End Sub

    Private Sub bVeThepMienX_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtRes As PromptPointResult
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions("")
        pPtOpts.Message = vbLf & "Specify internal point: "
        Dim ed As Editor = Curs.Editor
        pPtRes = ed.GetPoint(pPtOpts)
        If pPtRes.Status <> PromptStatus.OK Then Return
        Dim pt = pPtRes.Value.ToWCS
        InsertSteelsAuto.AutoInsertDrawSteels(pt, "XMBMT", True)
    End Sub

    Private Sub bVeThepMienY_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim pPtRes As PromptPointResult
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions("")
        pPtOpts.Message = vbLf & "Specify internal point: "
        Dim ed As Editor = Curs.Editor
        pPtRes = ed.GetPoint(pPtOpts)
        If pPtRes.Status <> PromptStatus.OK Then Return
        Dim pt = pPtRes.Value.ToWCS
        InsertSteelsAuto.AutoInsertDrawSteels(pt, "XMBMT", False)
    End Sub

    Private Sub bDimAutoM_Click(sender As Object, e As Windows.RoutedEventArgs)
        DimKhoangCachVoids.DimTuDong()
    End Sub

    Private Sub bThepSanCu2_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' The trailing space acts as Enter and submits the command.
        EDs.DOC().SendStringToExecute("VTS_VALLAVAN ", False, True, False)
    End Sub

    Private Sub BFloorCrossSection_OnClick(sender As Object, e As Windows.RoutedEventArgs)
        Dim DocumentManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = DocumentManager.MdiActiveDocument
        If mdiActiveDocument Is Nothing Then Return

        CmdTaoMatCatDams.SectionName = txtMC.Text
        ' The value is clamped to at least 0.01: a result of 0 or any negative number becomes
        ' 0.01, while "300" gives 300.
        CmdTaoMatCatDams.height = Math.Max(0.01, Maths.ToDouble(tbChieuCaoMC.Text, 0))

        ' SendStringToExecute runs the command after this handler returns, so the static fields
        ' must already be set at this point.
        mdiActiveDocument.SendStringToExecute("_.MCS_SXCAD ", False, False, False)
    End Sub

    Private Sub bOnKhoangRai_Click(sender As Object, e As Windows.RoutedEventArgs)
        clsThepCoKhoangRai.AnHienTatCaKhoangRai("ON")
    End Sub

    Private Sub bOffKhoangRai_Click(sender As Object, e As Windows.RoutedEventArgs)
        clsThepCoKhoangRai.AnHienTatCaKhoangRai("OFF")
    End Sub
End Class
End Namespace
