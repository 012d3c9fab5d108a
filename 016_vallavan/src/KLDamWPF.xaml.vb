' A WPF palette control for AutoCAD that builds a list of beam spans and passes them on for
' quantity output. Spans come from two routes: reading a beam from the drawing, or typing or
' picking dimensions into the text boxes. Both routes append to Danhsachnhip, which DSDam
' displays. The export button groups that list by TenDam into DamBT objects and hands them to
' frmKLDamShop, optionally together with a steel table read from the drawing.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports CadExtensions
Imports EDs
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam

Public Class KLDamWPF

    Public SelectedSet As New List(Of ObjectId)
    Public YesNo As New List(Of String) From {"Yes", "No"}
    Private key0 As List(Of String) = Shop_Thep_Dam.Defs.LayerProfiles.Keys.ToList
    Public LayerProfiles As New Dictionary(Of String, List(Of String))

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The count box offers the choices 1 to 10, with the first one selected.
        SoluongCK.ItemsSource = New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
        SoluongCK.SelectedIndex = 0
        Dim elems As List(Of UIElement) = New List(Of UIElement) From {L, B, H, HSan, SoluongCK, TenCK}
        ' Passes the six input controls to PaletteUtils.AssignSaveAndGetSettings, along with a
        ' settings name and this control's type name.
        PaletteUtils.AssignSaveAndGetSettings(elems, "VALLAVAN.STD", MyBase.GetType().Name)
    End Sub

    Private Sub BPickL1_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ln As Line = Voids.GetLine(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        ' A cancelled pick or a line shorter than 1 drawing unit leaves the box unchanged.
        ' Otherwise the length is rounded to a whole number, so 2499.6 becomes "2500".
        If (ln Is Nothing) OrElse (ln.Length < 1) Then Return
        L.Text = ln.Length.ToString("0")
    End Sub

    Public Property lns1 As New List(Of Curve)
    Public Property lns2 As New List(Of Curve)
    Private Sub BPickB_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ln As Line = Voids.GetLine(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        If (ln Is Nothing) OrElse (ln.Length < 1) Then Return
        B.Text = ln.Length.ToString("0")
    End Sub

    Private Sub BPickH_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ln As Line = Voids.GetLine(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        If (ln Is Nothing) OrElse (ln.Length < 1) Then Return
        H.Text = ln.Length.ToString("0")
    End Sub
    ''' <summary>
    ''' This list holds every span shown in DSDam and is the only input to the export.
    ''' </summary>
    Public Property Danhsachnhip As New List(Of NhipInfor)
    Private Sub bAddThongTinDam_OnClick(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim dam = DocThongTinDamExts.GetDamBT(False)
        If dam Is Nothing OrElse dam.Danhsachnhip Is Nothing OrElse dam.Danhsachnhip.Count = 0 Then Return
        For Each n In dam.Danhsachnhip
            ' Each span is copied from the beam that was read. SL, B, HS and TenDam are then
            ' overwritten with the form values, while L and H are not set here.
            Dim nhip As New NhipInfor(n)
            nhip.SL = Maths.CInt(Me.SoluongCK.Text, 1)
            nhip.B = Maths.CDouble(Me.B.Text, 1)
            nhip.HS = Maths.CDouble(Me.HSan.Text, 1)
            nhip.TenDam = Me.TenCK.Text
            Danhsachnhip.Add(nhip)
        Next
        ' This rebinds to a new sorted list and renumbers each name group from N1. For example,
        ' two spans named "D1" and one named "D2" become D1 N1, D1 N2 and D2 N1.
        Danhsachnhip = Danhsachnhip.OrderBy(Function(x) x.TenDam).ToList
        For Each g In Danhsachnhip.GroupBy(Function(x) x.TenDam)
            Dim idx As Integer = 1
            For Each item In g
                item.TenNhip = "N" & idx
                idx += 1
            Next
        Next
        DSDam.ItemsSource = Danhsachnhip
    End Sub

    Private Sub BRemoveDam_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If (Me.DSDam.SelectedItems Is Nothing) Then
            Return
        End If
        For Each item As NhipInfor In Me.DSDam.SelectedItems
            Me.Danhsachnhip.Remove(item)
        Next
        ' A plain List raises no change notifications, so clearing ItemsSource and setting it
        ' again is what makes the grid show the removals.
        Me.DSDam.ItemsSource = Nothing
        Me.DSDam.ItemsSource = Me.Danhsachnhip
    End Sub

    Private Sub BAddNhip_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim nhipDam = New NhipInfor()
        nhipDam.SL = Maths.CInt(Me.SoluongCK.Text, 1)
        nhipDam.L = Maths.CDouble(Me.L.Text, 1)
        nhipDam.B = Maths.CDouble(Me.B.Text, 1)
        nhipDam.H = Maths.CDouble(Me.H.Text, 1)
        nhipDam.HS = Maths.CDouble(Me.HSan.Text, 1)
        nhipDam.TenDam = Me.TenCK.Text
        ' The number here counts the whole list, not only spans with this TenDam. With three spans
        ' already present, the new span is "N4" whatever its name.
        nhipDam.TenNhip = "N" & (Me.Danhsachnhip.Count + 1)
        Me.Danhsachnhip.Add(nhipDam)
        Me.DSDam.ItemsSource = Nothing
        Me.DSDam.ItemsSource = Me.Danhsachnhip
    End Sub

    Private Sub BXuatKLDam_OnClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If (Me.Danhsachnhip Is Nothing) OrElse (Me.Danhsachnhip.Count = 0) Then
            Return
        End If

        Dim list = New List(Of DamBT)()
        ' Each distinct TenDam becomes one DamBT, which holds all of that name's spans.
        For Each g In Me.Danhsachnhip.GroupBy(Function(x) x.TenDam)
            Dim dam = New DamBT()
            dam.TenDam = g.Key
            dam.Nhips = g.ToList()
            list.Add(dam)
        Next

        Dim f0 As New Active_main
        ' If this check returns False, the Active_main form is shown modally and nothing is
        ' exported.
        If Not f0.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f0)
            Exit Sub
        End If

        ' The document stays locked while the steel table is read and while the modal form is
        ' open.
        Using EDs.DOC.LockDocument()
            Dim ListTHs = New List(Of CauKienInfor)
            ' ListTHs is filled by DocBangTHs only when the user answers Yes. Otherwise the form
            ' receives an empty list.
            If System.Windows.Forms.MessageBox.Show("Bạn có muốn đọc bảng thống kê thép hay không?", "Thông báo", System.Windows.Forms.MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                ListTHs = DocBangTongHopThep.DocBangTHs(Curs.Editor, "Bang tong hop Cot thep mong bang")
            End If

            Dim f = New frmKLDamShop()
            f.Lay_khoi_luong_MB(list, ListTHs)
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        End Using

    End Sub
End Class
