' WPF code-behind for an AutoCAD palette that collects dimensions and bar settings for a DamThuHoi
' object and sends it to VeDamThuHoi.bwq for drawing. On load it fills the combo boxes with preset
' lists and default picks, then hands every input control to AssignSaveAndGetSettings.
' DinhVi_OnClick takes Hth, L1 and L2 from three picked points, while VeThongKe_OnClick reads them
' from the text boxes. ThongKeThep_OnClick only queues a command string on the active document.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Controls.Primitives
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Media.Effects
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports vallavan.Mat_Bang_Dam.PaletteUtils
Imports vallavan.Mat_Bang_Dam.Maths

Public Class DamThuHoiWPF
    ''' <summary>
    ''' SLTheps is shared as ItemsSource by SL1 and SL2, and DKTheps by DK1, DK2 and DK3, so editing
    ''' a list changes the choices in each of those boxes.
    ''' </summary>
    Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public SLTheps As New List(Of String) From {"2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
    Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        SoLuongCK.ItemsSource = SLCKs
        SoLuongCK.SelectedIndex = 0

        SL1.ItemsSource = SLTheps
        ' SelectedIndex counts into the list, so SL1 starts at "3", DK1 at "18", SL2 at "2", DK2
        ' at "16", a3 at "200" and DK3 at "6".
        SL1.SelectedIndex = 1
        DK1.ItemsSource = DKTheps
        DK1.SelectedIndex = 6

        SL2.ItemsSource = SLTheps
        SL2.SelectedIndex = 0
        DK2.ItemsSource = DKTheps
        DK2.SelectedIndex = 5

        a3.ItemsSource = ATheps
        a3.SelectedIndex = 2

        DK3.ItemsSource = DKTheps
        DK3.SelectedIndex = 0

        Dim uiElements = New List(Of UIElement) From {
            TenCK, SoLuongCK, Hth, L1, L2, Hd, Bd, Bc, NorlazoVeThep, SL1, DK1, SL2, DK2, DK3, a3, Lneo, Lnoi, cdmai
        }

        ' Called last, once every combo box has its items and default index.
        AssignSaveAndGetSettings(uiElements, "VALLAVAN.MBD", Me.GetType().Name)
    End Sub

    Private Sub DinhVi_OnClick(sender As Object, e As RoutedEventArgs)
        Dim listPoints = mdl_ve.Get3Points()
        ' With Nothing or fewer than three points, only an error message is shown and nothing is
        ' drawn.
        If listPoints IsNot Nothing AndAlso listPoints.Count >= 3 Then
            Dim pt0 = listPoints(0)
            Dim pt1 = listPoints(1)
            Dim pt2 = listPoints(2)

            ' Hth is the vertical gap between the first two points, L1 their horizontal gap, and
            ' L2 the horizontal gap from the second to the third. Values are rounded to whole
            ' units and made absolute, so pick direction doesn't matter. For example, (0,0),
            ' (3500.4,2000) and (6000,2000) give 2000, 3500 and 2500.
            Hth.Text = Math.Abs(Math.Round((pt1.Y - pt0.Y), 0)).ToString()
            L1.Text = Math.Abs(Math.Round((pt1.X - pt0.X), 0)).ToString()
            L2.Text = Math.Abs(Math.Round((pt2.X - pt1.X), 0)).ToString()

            ' Tạo đối tượng dầm thu hồi
            Dim dam As New DamThuHoi()
            dam.TenCK = TenCK.Text
            ' The two-argument CDouble gets a second value for each field, and VeThongKe_OnClick
            ' passes the same ones.
            dam.SoLuongCK = CDouble(SoLuongCK.Text, 1)
            ' These are recomputed from the points, not read back from the text boxes just filled,
            ' so they match the displayed values.
            dam.Hth = CDbl(Math.Abs(Math.Round((pt1.Y - pt0.Y), 0)).ToString())
            dam.L1 = CDbl(Math.Abs(Math.Round((pt1.X - pt0.X), 0)).ToString())
            dam.L2 = CDbl(Math.Abs(Math.Round((pt2.X - pt1.X), 0)).ToString())
            dam.Hd = CDouble(Hd.Text, 300)
            dam.Bd = CDouble(Bd.Text, 220)
            dam.Bc = CDouble(Bc.Text, 250)
            dam.NorlazoVeThep = CDouble(NorlazoVeThep.Text, 25)
            dam.SL1 = CDouble(SL1.Text, 3)
            dam.DK1 = CDouble(DK1.Text, 18)
            dam.SL2 = CDouble(SL2.Text, 3)
            dam.DK2 = CDouble(DK2.Text, 18)
            dam.DK3 = CDouble(DK3.Text, 6)
            dam.a3 = CDouble(a3.Text, 200)
            dam.Lneo = CDouble(Lneo.Text, 40)
            dam.Lnoi = CDouble(Lnoi.Text, 30)
            dam.cdmai = CDouble(cdmai.Text, 7800)

            ' Vẽ đối tượng
            VeDamThuHoi.bwq(dam)
        Else
            mdl_ve.NorlazoLoi("Chưa chọn đủ 3 điểm!")
        End If
    End Sub

    Private Sub VeThongKe_OnClick(sender As Object, e As RoutedEventArgs)
        ' Tạo đối tượng dầm thu hồi
        Dim dam As New DamThuHoi()
        dam.TenCK = TenCK.Text
        dam.SoLuongCK = CDouble(SoLuongCK.Text, 1)
        ' Here Hth, L1 and L2 come from the text boxes, with 2000, 3500 and 2500 as the second
        ' argument.
        dam.Hth = CDouble(Hth.Text, 2000)
        dam.L1 = CDouble(L1.Text, 3500)
        dam.L2 = CDouble(L2.Text, 2500)
        dam.Hd = CDouble(Hd.Text, 300)
        dam.Bd = CDouble(Bd.Text, 220)
        dam.Bc = CDouble(Bc.Text, 250)
        dam.NorlazoVeThep = CDouble(NorlazoVeThep.Text, 25)
        dam.SL1 = CDouble(SL1.Text, 3)
        dam.DK1 = CDouble(DK1.Text, 18)
        dam.SL2 = CDouble(SL2.Text, 3)
        dam.DK2 = CDouble(DK2.Text, 18)
        dam.DK3 = CDouble(DK3.Text, 6)
        dam.a3 = CDouble(a3.Text, 200)
        dam.Lneo = CDouble(Lneo.Text, 40)
        dam.Lnoi = CDouble(Lnoi.Text, 30)
        dam.cdmai = CDouble(cdmai.Text, 7800)

        ' Vẽ đối tượng
        VeDamThuHoi.bwq(dam)
    End Sub

    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Without an active document the command is not sent.
        If acDoc Is Nothing Then Exit Sub
        ' The trailing space ends the command on AutoCAD's command line. The flags activate the
        ' document and don't echo the command.
        acDoc.SendStringToExecute("XTK_SXCAD ", True, False, False)
    End Sub
End Class
