' Shows a WPF dialog for beam input: section sizes, two rebar layers, stirrups, anchorage and lap
' lengths. On load it fills the combo boxes with preset choices, selects defaults and then
' registers the controls with the saved-settings helper. The drawing and placement buttons read
' the same fields into a new DamNhieuToaDo object. They pass it to VeDamNhieuToaDo.bwp or
' VeDamNhieuToaDo.ChonDamNhieuToaDo. A third button sends a command string to the active AutoCAD
' document.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports vallavan.Mat_Bang_Dam

Public Class DamNhieuToaDoWPF
	''' <summary>
	''' These string lists serve as combo sources; SLTheps is shared by SL1 and SL2, and DKTheps by
	''' DK1, DK2 and DKdai.
	''' </summary>
	Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
	Public SLTheps As New List(Of String) From {"2", "3", "4", "5", "6", "7", "8", "9", "10"}
	Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
	Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}

	Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
		'Mặc định dữ liệu giá trị combobox
		'Số lượng cốt khung
		SoLuongCK.ItemsSource = SLCKs
		' Index 0 selects "1".
		SoLuongCK.SelectedIndex = 0

		'Số lượng thép, đường kính thép
		SL1.ItemsSource = SLTheps
		' Index 1 of SLTheps is "3", the same value paired with SL1 in the click handlers.
		SL1.SelectedIndex = 1
		DK1.ItemsSource = DKTheps
		' Index 6 of DKTheps is "18", matching the value paired with DK1 below.
		DK1.SelectedIndex = 6
		SL2.ItemsSource = SLTheps
		SL2.SelectedIndex = 1
		DK2.ItemsSource = DKTheps
		DK2.SelectedIndex = 6

		'Bố trí thép đai
		DKdai.ItemsSource = DKTheps
		' Index 0 selects a 6 mm stirrup diameter.
		DKdai.SelectedIndex = 0
		adai.ItemsSource = ATheps
		' Index 2 of ATheps selects a spacing of "200".
		adai.SelectedIndex = 2

		'------------------------------------------------------------------------------------
		'Lấy giá trị dialog khi mở ra
		PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {TenCK, SoLuongCK, H, B, Hs, H1, H2, Bc, NorlazoVeThep, SL1, DK1, SL2, DK2, DKdai, adai, Lneo, Lnoi, Dam1Nhip, Dam2Nhip, Dam3Nhip}, "VALLAVAN.MBD", Me.GetType().Name)
		'Hình ảnh UI
		ptSelected.Source = Extras.ToImageSource(My.Resources.Pic1)
	End Sub

	Private Sub VeThongKe_OnClick(sender As Object, e As RoutedEventArgs)
		Dim args As New DamNhieuToaDo()
		args.TenCK = TenCK.Text
		' The second argument of each Maths.CDouble call is the value paired with that field; for
		' the combos it repeats the preset selection made on load.
		args.SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1)
		args.H = Maths.CDouble(H.Text, 350)
		args.B = Maths.CDouble(B.Text, 220)
		args.Hs = Maths.CDouble(Hs.Text, 100)
		args.H1 = Maths.CDouble(H1.Text, 0)
		args.H2 = Maths.CDouble(H2.Text, 0)
		args.Bc = Maths.CDouble(Bc.Text, 250)
		args.NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25)
		args.SL1 = Maths.CDouble(SL1.Text, 3)
		args.DK1 = Maths.CDouble(DK1.Text, 18)
		args.SL2 = Maths.CDouble(SL2.Text, 3)
		args.DK2 = Maths.CDouble(DK2.Text, 18)
		args.DKdai = Maths.CDouble(DKdai.Text, 6)
		args.adai = Maths.CDouble(adai.Text, 200)
		args.Lneo = Maths.CDouble(Lneo.Text, 40)
		args.Lnoi = Maths.CDouble(Lnoi.Text, 30)
		' IsChecked is nullable, so unchecked or indeterminate boxes leave the flag unassigned.
		If Dam1Nhip.IsChecked = True Then args.Dam1Nhip = True
		If Dam2Nhip.IsChecked = True Then args.Dam2Nhip = True
		If Dam3Nhip.IsChecked = True Then args.Dam3Nhip = True
		VeDamNhieuToaDo.bwp(args)
	End Sub

	''' <summary>
	''' Builds the same argument set as the drawing handler; a field added to one handler must be
	''' added to the other.
	''' </summary>
	Private Sub DinhVi_OnClick(sender As Object, e As RoutedEventArgs)
		Dim args As New DamNhieuToaDo()
		args.TenCK = TenCK.Text
		args.SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1)
		args.H = Maths.CDouble(H.Text, 350)
		args.B = Maths.CDouble(B.Text, 220)
		args.Hs = Maths.CDouble(Hs.Text, 100)
		args.H1 = Maths.CDouble(H1.Text, 0)
		args.H2 = Maths.CDouble(H2.Text, 0)
		args.Bc = Maths.CDouble(Bc.Text, 250)
		args.NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25)
		args.SL1 = Maths.CDouble(SL1.Text, 3)
		args.DK1 = Maths.CDouble(DK1.Text, 18)
		args.SL2 = Maths.CDouble(SL2.Text, 3)
		args.DK2 = Maths.CDouble(DK2.Text, 18)
		args.DKdai = Maths.CDouble(DKdai.Text, 6)
		args.adai = Maths.CDouble(adai.Text, 200)
		args.Lneo = Maths.CDouble(Lneo.Text, 40)
		args.Lnoi = Maths.CDouble(Lnoi.Text, 30)
		If Dam1Nhip.IsChecked = True Then args.Dam1Nhip = True
		If Dam2Nhip.IsChecked = True Then args.Dam2Nhip = True
		If Dam3Nhip.IsChecked = True Then args.Dam3Nhip = True
		VeDamNhieuToaDo.ChonDamNhieuToaDo(args)
	End Sub

	Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
		Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		' With no open drawing the click does nothing.
		If acDoc Is Nothing Then Exit Sub
		' The trailing space submits the command like Enter; the command is not echoed.
		acDoc.SendStringToExecute("XTK_SXCAD ", True, False, False)
	End Sub

	Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

	End Sub
End Class
