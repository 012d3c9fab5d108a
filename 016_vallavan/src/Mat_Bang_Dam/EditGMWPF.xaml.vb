Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
''' <summary>
''' Tab 1 of the VGM_VALLAVAN palette: MBGMPaletteSet fills it from the tie-beam dimensions picked
''' in the drawing (ReadSteel, SelectedSet); "Cập nhật" writes the boxes back through GMSyncs. Its
''' heights and reinforcement (written as GiangMong.SaveTo stores them, e.g. "3f16", "8A200") are
''' also those of the beams TaoGMWPF draws.
''' </summary>
Partial Public Class EditGMWPF
    Public SelectedSet As New List(Of ObjectId)
    Public CurrentSteel As New GiangMong
    Public Sub New()
        InitializeComponent()
        cbLoaiMongKhac.ItemsSource = TaoGMWPF.CacLoaiMong
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {tbH1, tbH2, tbThanhSo1, tbThanhSo2, tbThanhFa, tbThanhDai, tbThanhSo3, tbThanhSo4, tbThanhSo5, tbCaoDo}, "SXCAD.MBD", "EditGMWPF")
    End Sub
    Sub ReadSteel(gm As GiangMong)
        tbTienToKhac.Text = gm.Name
        tbKTKhac.Text = gm.B.ToString
        tbDxKhac.Text = gm.Dx.ToString
        tbWKhac.Text = gm.W.ToString
        tbDWxKhac.Text = gm.DWx.ToString
        cbLoaiMongKhac.SelectedItem = gm.LoaiMong
        tbH1.Text = gm.H1.ToString
        tbH2.Text = gm.H2.ToString
        tbThanhSo1.Text = gm.ThanhSo1SL & "f" & gm.ThanhSo1D
        tbThanhSo2.Text = gm.ThanhSo2D & "A" & gm.ThanhSo2A
        tbThanhFa.Text = gm.ThanhFaSL & "f" & gm.ThanhFaD
        tbThanhDai.Text = gm.ThanhDaiD & "A" & gm.ThanhDaiA
        tbThanhSo3.Text = gm.ThanhSo3SL & "f" & gm.ThanhSo3D
        tbThanhSo4.Text = gm.ThanhSo4SL & "f" & gm.ThanhSo4D
        tbThanhSo5.Text = gm.ThanhSo5SL & "f" & gm.ThanhSo5D
        cbThepTangCuong.IsChecked = gm.ThepTangCuong
        tbCaoDo.Text = gm.CaoDo.ToString
        CurrentSteel = gm
    End Sub
    ''' <summary>
    ''' Puts the heights and the reinforcement of the boxes on gm.
    ''' </summary>
    Sub ReadCauTao(gm As GiangMong)
        gm.H1 = Maths.CDouble(tbH1.Text, 0)
        gm.H2 = Maths.CDouble(tbH2.Text, 0)
        gm.Hd = gm.H1 + gm.H2
        Dim ss = Pair(tbThanhSo1.Text) : gm.ThanhSo1SL = ss(0) : gm.ThanhSo1D = ss(1)
        ss = Pair(tbThanhSo2.Text) : gm.ThanhSo2D = ss(0) : gm.ThanhSo2A = ss(1)
        ss = Pair(tbThanhFa.Text) : gm.ThanhFaSL = ss(0) : gm.ThanhFaD = ss(1)
        ss = Pair(tbThanhDai.Text) : gm.ThanhDaiD = ss(0) : gm.ThanhDaiA = ss(1)
        ss = Pair(tbThanhSo3.Text) : gm.ThanhSo3SL = ss(0) : gm.ThanhSo3D = ss(1)
        ss = Pair(tbThanhSo4.Text) : gm.ThanhSo4SL = ss(0) : gm.ThanhSo4D = ss(1)
        ss = Pair(tbThanhSo5.Text) : gm.ThanhSo5SL = ss(0) : gm.ThanhSo5D = ss(1)
        gm.ThepTangCuong = cbThepTangCuong.IsChecked = True
        gm.CaoDo = Maths.CDouble(tbCaoDo.Text, 0)
    End Sub
    ''' <summary>
    ''' "4f16" gives {4, 16}, split as GiangMong.ReadFrom splits it; a missing number reads 0.
    ''' </summary>
    Private Shared Function Pair(text As String) As List(Of Double)
        Dim ss = text.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
        Do While ss.Count < 2 : ss.Add(0) : Loop
        Return ss
    End Function
    ''' <summary>
    ''' The beam read last with its sizes, heights and reinforcement replaced by the boxes; GMSyncs
    ''' copies them to every selected beam.
    ''' </summary>
    Function ReadGiangMong() As GiangMong
        Dim gm As New GiangMong
        TongHopGiangMongs.CopyGiangMong(gm, CurrentSteel)
        gm.Name = tbTienToKhac.Text
        gm.B = Maths.CDouble(tbKTKhac.Text, 0)
        gm.Dx = Maths.CDouble(tbDxKhac.Text, 0)
        gm.W = Maths.CDouble(tbWKhac.Text, 0)
        gm.DWx = Maths.CDouble(tbDWxKhac.Text, 0)
        gm.LoaiMong = If(CStr(cbLoaiMongKhac.SelectedItem), CurrentSteel.LoaiMong) & ""
        ReadCauTao(gm)
        Return gm
    End Function
    Private Sub bSyncBeam_Click(sender As Object, e As RoutedEventArgs)
        GMSyncs.MCRSync(ReadGiangMong())
    End Sub
End Class
End Namespace
