Imports System.Windows
Imports System.Windows.Controls

Namespace Mat_Bang_Dam
''' <summary>
''' Tab 0 of the VGM_VALLAVAN palette: draws tie beams (GiangMong) on the picked lines. The
''' heights H1/H2 are the edit tab's (EditGMWPF), as the 3D drawing reads them there.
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
        For Each tb In New List(Of TextBox) From {tbTienTo, tbChieuCao, tbRongGiang, BHx, BHy}
            tb.Text = GetSetting("SXCAD.MBD", "TaoGMWPF", tb.Name, tb.Text)
            AddHandler tb.TextChanged, Sub() SaveSetting("SXCAD.MBD", "TaoGMWPF", tb.Name, tb.Text)
        Next
    End Sub
    ''' <summary>
    ''' The tie beam typed in the boxes; BHx/BHy are the widths of the wall under the beams
    ''' running along X and along Y.
    ''' </summary>
    Function ReadGiangMong() As GiangMong
        Dim gm As New GiangMong With {.Name = tbTienTo.Text, .B = Maths.CDouble(tbRongGiang.Text, 0),
            .BHx = BHx.Text, .BHy = BHy.Text, .LoaiMong = CStr(cbLoaiMong.SelectedItem) & ""}
        If MyCommands._EditGMWPF IsNot Nothing Then
            gm.H1 = Maths.CDouble(MyCommands._EditGMWPF.tbH1.Text, 0)
            gm.H2 = Maths.CDouble(MyCommands._EditGMWPF.tbH2.Text, 0)
            gm.Hd = gm.H1 + gm.H2
        End If
        Return gm
    End Function
    Private Sub bApplyBeam_Click(sender As Object, e As RoutedEventArgs)
        DrawMBGMOffsets.VeMatbangDam(ReadGiangMong())
    End Sub
End Class
End Namespace
