Imports System.Windows
Imports System.Windows.Controls

Namespace Mat_Bang_Dam
''' <summary>
''' Tab 0 of the VGM_VALLAVAN palette: draws tie beams (GiangMong) on the picked lines, lists them
''' and draws their sections. Heights and reinforcement are the edit tab's (EditGMWPF), where the 3D
''' drawing reads them too.
''' </summary>
Partial Public Class TaoGMWPF
    ''' <summary>
    ''' The kinds of wall under a tie beam. The first two carry a masonry part of height H2
    ''' (createGM3D, GMApply1); TKL_Giang_Mong counts them as type 1, 2 and 3.
    ''' </summary>
    Public Shared CacLoaiMong As New List(Of String) From {"Xây gạch", "Xây đá", "Không xây"}
    Public Sub New()
        InitializeComponent()
        cbLoaiMong.ItemsSource = CacLoaiMong
        cbLoaiMong.SelectedIndex = 0
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {tbTienTo, tbChieuCao, tbRongGiang, BHx, BHy}, "SXCAD.MBD", "TaoGMWPF")
    End Sub
    ''' <summary>
    ''' The tie beam typed in the boxes; BHx/BHy are the widths of the wall under the beams
    ''' running along X and along Y.
    ''' </summary>
    Function ReadGiangMong() As GiangMong
        Dim gm As New GiangMong With {.Name = tbTienTo.Text, .B = Maths.CDouble(tbRongGiang.Text, 0),
            .BHx = BHx.Text, .BHy = BHy.Text, .LoaiMong = CStr(cbLoaiMong.SelectedItem) & ""}
        If MyCommands._EditGMWPF IsNot Nothing Then MyCommands._EditGMWPF.ReadCauTao(gm)
        Return gm
    End Function
    Private Sub bApplyBeam_Click(sender As Object, e As RoutedEventArgs)
        DrawMBGMOffsets.VeMatbangDam(ReadGiangMong())
    End Sub
    ''' <summary>
    ''' The schedule of the picked tie beams, as a table placed in the drawing.
    ''' </summary>
    Private Sub bThongKe_Click(sender As Object, e As RoutedEventArgs)
        Dim Dlg As New Active_main
        If Not Dlg.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        Else
            TongHopGiangMongs.TongHopMong(True)
        End If
    End Sub
    ''' <summary>
    ''' The section and steel table of each of the picked tie beams.
    ''' </summary>
    Private Sub bVeChiTiet_Click(sender As Object, e As RoutedEventArgs)
        Dim Dlg As New Active_main
        If Not Dlg.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
            Return
        End If
        Dim gms = TongHopGiangMongs.TongHopMong(False)
        If Not gms.Any Then Return
        VeGiangMong.Extent_Giang_mong(gms)
        VeGiangMong.Draw_Giang_mong(gms)
    End Sub
End Class
End Namespace
