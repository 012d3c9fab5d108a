' Code-behind for a WPF panel in AutoCAD that gathers beam dimensions and reinforcement choices.
' Loading fills the drop-downs, picks their default entries, and passes the inputs to PaletteUtils
' under the key "SXCAD.MBD" with this class's name. One button runs the XTK_SXCAD command in the
' active drawing. The other copies every input into a DamCong and passes it to
' VeDamCong.ChonVeDamCong.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.Maths

Public Class DamCongWPF
    ''' <summary>
    ''' These option lists serve as ItemsSource. SL1 and SL2 share SLTheps, and DK1, DK2 and DKdai
    ''' share DKTheps.
    ''' </summary>
    Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public SLTheps As New List(Of String) From {"2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
    Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}


    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        SoLuongCK.ItemsSource = SLCKs
        SoLuongCK.SelectedIndex = 0
        ' Indexes are zero-based: SL index 1 shows "3", DK index 6 shows "18", DKdai index 0 shows
        ' "6" and adai index 2 shows "200". These match the second numbers given to CDouble in
        ' VeDamCong_OnClick.
        SL1.ItemsSource = SLTheps : SL1.SelectedIndex = 1
        DK1.ItemsSource = DKTheps : DK1.SelectedIndex = 6
        SL2.ItemsSource = SLTheps : SL2.SelectedIndex = 1
        DK2.ItemsSource = DKTheps : DK2.SelectedIndex = 6
        DKdai.ItemsSource = DKTheps : DKdai.SelectedIndex = 0
        adai.ItemsSource = ATheps : adai.SelectedIndex = 2
        Dim listUIE = New List(Of UIElement)
        listUIE.Add(TenCK)
        listUIE.Add(SoLuongCK)
        listUIE.Add(H)
        listUIE.Add(B)
        listUIE.Add(Hs)
        listUIE.Add(H1)
        listUIE.Add(H2)
        listUIE.Add(Bc)
        listUIE.Add(NorlazoVeThep)
        listUIE.Add(SL1)
        listUIE.Add(DK1)
        listUIE.Add(SL2)
        listUIE.Add(DK2)
        listUIE.Add(DKdai)
        listUIE.Add(adai)
        listUIE.Add(Lneo)
        listUIE.Add(Lnoi)
        listUIE.Add(CVeChieuDuong)
        ' This runs after ItemsSource and SelectedIndex are set, so the controls already hold
        ' their defaults when they are registered.
        PaletteUtils.AssignSaveAndGetSettings(listUIE, "SXCAD.MBD", Me.GetType.Name)

        ptSelected.Source = Extras.ToImageSource(My.Resources.Pic1)

    End Sub

    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim ThisDrawing As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' With no open drawing there is nothing to send the command to.
        If ThisDrawing Is Nothing Then Exit Sub

        ' The trailing space ends the command like Enter. The drawing is activated and the command
        ' is not echoed.
        ThisDrawing.SendStringToExecute("XTK_SXCAD ", True, False, False)
    End Sub

    Private Sub VeDamCong_OnClick(sender As Object, e As RoutedEventArgs)
        ' A new DamCong is filled on each click from each control's current text, so edits made
        ' since loading are used.
        Dim ThamSo As New DamCong
        ThamSo.TenCK = TenCK.Text
        ThamSo.SoLuongCK = CDouble(SoLuongCK.Text, 1)
        ThamSo.H = CDouble(H.Text, 350)
        ThamSo.B = CDouble(B.Text, 220)
        ThamSo.Hs = CDouble(Hs.Text, 100)
        ThamSo.H1 = CDouble(H1.Text, 0)
        ThamSo.H2 = CDouble(H2.Text, 0)
        ThamSo.Bc = CDouble(Bc.Text, 250)
        ThamSo.NorlazoVeThep = CDouble(NorlazoVeThep.Text, 25)
        ThamSo.SL1 = CDouble(SL1.Text, 3)
        ThamSo.DK1 = CDouble(DK1.Text, 18)
        ThamSo.SL2 = CDouble(SL2.Text, 3)
        ThamSo.DK2 = CDouble(DK2.Text, 18)
        ThamSo.DKdai = CDouble(DKdai.Text, 6)
        ThamSo.adai = CDouble(adai.Text, 200)
        ThamSo.Lneo = CDouble(Lneo.Text, 40)
        ThamSo.Lnoi = CDouble(Lnoi.Text, 30)
        ThamSo.CVeChieuDuong = CVeChieuDuong.IsChecked.Value
        VeDamCong.ChonVeDamCong(ThamSo)
    End Sub

    Private Sub CVeChieuDuong_Checked(sender As Object, e As RoutedEventArgs)

    End Sub

End Class
