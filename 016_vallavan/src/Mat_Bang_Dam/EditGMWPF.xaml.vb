Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
''' <summary>
''' Tab 1 of the VGM_VALLAVAN palette: MBGMPaletteSet fills it from the tie-beam dimensions picked
''' in the drawing (ReadSteel, SelectedSet); "Cập nhật" writes the boxes back through GMSyncs.
''' </summary>
Partial Public Class EditGMWPF
    Public SelectedSet As New List(Of ObjectId)
    Public CurrentSteel As New GiangMong
    Public Sub New()
        InitializeComponent()
        cbLoaiMongKhac.ItemsSource = TaoGMWPF.CacLoaiMong
        For Each tb In New List(Of TextBox) From {tbH1, tbH2}
            tb.Text = GetSetting("SXCAD.MBD", "EditGMWPF", tb.Name, tb.Text)
            AddHandler tb.TextChanged, Sub() SaveSetting("SXCAD.MBD", "EditGMWPF", tb.Name, tb.Text)
        Next
    End Sub
    Sub ReadSteel(gm As GiangMong)
        tbTienToKhac.Text = gm.Name
        tbKTKhac.Text = gm.B.ToString
        tbDxKhac.Text = gm.Dx.ToString
        tbWKhac.Text = gm.W.ToString
        tbDWxKhac.Text = gm.DWx.ToString
        cbLoaiMongKhac.SelectedItem = gm.LoaiMong
        CurrentSteel = gm
    End Sub
    ''' <summary>
    ''' The beam read last with its sizes replaced by the boxes; its reinforcement is kept, since
    ''' GMSyncs copies it to every selected beam.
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
        gm.H1 = Maths.CDouble(tbH1.Text, 0)
        gm.H2 = Maths.CDouble(tbH2.Text, 0)
        Return gm
    End Function
    Private Sub bSyncBeam_Click(sender As Object, e As RoutedEventArgs)
        GMSyncs.MCRSync(ReadGiangMong())
    End Sub
End Class
End Namespace
