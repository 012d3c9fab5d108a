' Code-behind for a WPF panel that keeps a stack of KLSanWPF floor entries in Goals and lets the
' user add, clear and export them. Loading fills the Yes/No UsingFloorConcrete choice from saved
' settings, saves each later change and adds a first entry. The add and clear handlers keep kls
' and Goals.Children in step, while export reads Goals.Children directly.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Mat_Bang_Dam
Partial Public Class THKLCDSWPF
    Public Property CurrentSteel As BeamInfor
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public SelectedSet As New List(Of ObjectId)
    Public kls As New List(Of KLSanWPF)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentSteel = New BeamInfor
        Me.UsingFloorConcrete.ItemsSource = New List(Of String) From {"Yes", "No"}
        ' The stored setting defaults to "Yes": index 0 is chosen when IsTrue holds, otherwise 1.
        ' The handler is attached afterwards, so this initial selection is not saved back.
        Me.UsingFloorConcrete.SelectedIndex = If(GetSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", "Yes").IsTrue, 0, 1)
        AddHandler UsingFloorConcrete.SelectionChanged, Sub(s1, e1) SaveSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", TryCast(UsingFloorConcrete.SelectedItem, String))
        ' Called with Nothing arguments so the panel opens with one entry, named S1 because Goals
        ' is still empty.
        bAddFloor_Click(Nothing, Nothing)
    End Sub
    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        Dim lSan = "S1"
        ' Each KLSanWPF child overwrites lSan, so the new name comes from Maths.Increase applied
        ' to the last entry's name. With no entries the name stays S1.
        If Goals.Children.Count > 0 Then
            For Each gl In Goals.Children
                Dim kl = TryCast(gl, KLSanWPF)
                If Not IsNothing(kl) Then
                    lSan = Maths.Increase(kl.tbTenSan.Text, 1)
                End If
            Next
        End If
        Dim item As New KLSanWPF
        item.tbTenSan.Text = lSan
        kls.Add(item)
        Goals.Children.Add(item)
    End Sub

    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        If kls.Any AndAlso MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
            ' The list is replaced rather than cleared, and only on Yes; No and Cancel keep both
            ' collections.
            kls = New List(Of KLSanWPF)
            Goals.Children.Clear()
        End If
    End Sub

    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim act As New Active_main
        ' Export runs only when the Active_main check passes; otherwise that dialog is shown
        ' modally and nothing is exported.
        If Not act.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
            Exit Sub
        End If
        Try
            Dim IsUsingFloorConcrete As Boolean = False
            Dim item As New List(Of KLSanWPF)
            Dim ler As New List(Of KLSanWPF)
            ' Every child is cast to KLSanWPF. Entries that are not FullValue are still exported
            ' if the user answers Yes to the prompt listing their names.
            For Each itm As KLSanWPF In Goals.Children
                If Not itm.FullValue Then
                    ler.Add(itm)
                End If
                item.Add(itm)
            Next
            If ler.Any Then
                If MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf & " - Sàn: " & String.Join(vbLf & " - Sàn: ", ler.Select(Function(x) x.tbTenSan.Text)) & vbLf & "Bạn có muốn tiếp tục hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) <> MessageBoxResult.Yes Then
                    Return
                End If
            End If
            ExportKLSanWPF.Export(item, IsUsingFloorConcrete)
        Catch ex As Exception
            ' Exceptions are written through EDs instead of propagating out of the click handler.
            EDs.WriteLine(ex.ToString & ex.Message, "")
        End Try
    End Sub

    Private Sub bCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim f As New vallavan.Main_khoi_luong_cot_dam_san
        ' The form's click handler runs before the form is shown modally.
        Call f.btn_IP_Khoi_luong_Click(Nothing, Nothing)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
    End Sub

End Class
End Namespace
