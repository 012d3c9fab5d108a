' A panel that holds a list of KLSanWPF floor entries and exports their quantities. It restores
' and saves a Yes/No "UsingFloorConcrete" choice through the registry settings. Floors are added
' with auto-incremented names and can be cleared all at once. Export runs only after
' Kiem_Tra_Ban_Quyen99 succeeds. kls and Goals.Children are kept in step by the add and clear
' handlers, but export reads Goals.Children.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports System.Windows

Namespace Mat_Bang_Dam
Public Class THKLCDSWPF
    Property CurrentSteel As BeamInfor
    Public SelectedSet As New List(Of ObjectId)

    Public kls As New List(Of KLSanWPF)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentSteel = New BeamInfor()

        UsingFloorConcrete.ItemsSource = New List(Of String) From {"Yes", "No"}

        ' A stored "Yes", or no stored value, selects index 0. Anything else selects "No".
        UsingFloorConcrete.SelectedIndex = If(GetSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", "Yes").IsTrue(), 0, 1)
        ' Each change writes the chosen string straight back. The lambda's return value is
        ' ignored.
        AddHandler UsingFloorConcrete.SelectionChanged, Function(s1, e1)
                                                            SaveSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", TryCast(UsingFloorConcrete.SelectedItem, String))
                                                            Return True
                                                        End Function

        ' One floor is added on load, so the panel starts with "S1".
        bAddFloor_Click(Nothing, Nothing)
    End Sub

    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        Dim k As KLSanWPF
        Dim nTen As String = "S1"
        ' The new name comes from Maths.Increase applied to the last KLSanWPF child's name. With
        ' no floors, it stays "S1".
        If Goals.Children.Count > 0 Then
            For Each item In Goals.Children
                k = TryCast(item, KLSanWPF)
                If k IsNot Nothing Then
                    nTen = Maths.Increase(k.tbTenSan.Text, 1)
                End If
            Next
        End If
        k = New KLSanWPF
        k.tbTenSan.Text = nTen
        kls.Add(k)
        Goals.Children.Add(k)
    End Sub

    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        ' Only a Yes answer clears. Both the list and the visual children are emptied together.
        If kls.Any AndAlso MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
            kls = New List(Of KLSanWPF)
            Goals.Children.Clear()
        End If
    End Sub

    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim aa As New Active_main
        Dim ab As Boolean = aa.Kiem_Tra_Ban_Quyen99()
        If ab = True Then

            Try

                ' The orientation flag is passed to the exporter as False.
                Dim flagNgang As Boolean = False
                Dim lkls As New List(Of KLSanWPF)
                Dim lkl_error As New List(Of KLSanWPF)

                ' The typed loop casts every child. A child that is not a KLSanWPF raises an
                ' exception, which the Catch below reports.
                For Each k As KLSanWPF In Goals.Children
                    If Not k.FullValue() Then
                        lkl_error.Add(k)
                    End If
                    ' Incomplete floors are still exported if the user agrees to continue.
                    lkls.Add(k)
                Next

                ' Answering No or Cancel aborts the whole export.
                If lkl_error.Any AndAlso
                    MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf & " - Sàn: " & String.Join(vbLf & " - Sàn: ", lkl_error.Select(Function(x) x.tbTenSan.Text)) & vbLf & "Bạn có muốn tiếp tục hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) <> MessageBoxResult.Yes Then
                    Exit Sub
                End If

                ExportKLSanWPF.Export(lkls, flagNgang)
            Catch ex As System.Exception
                ' Failures are reported in the editor rather than raised to AutoCAD.
                EDs.WriteLine(ex.ToString & ex.Message, "")
            End Try

        Else
            ' When the check fails, the Active_main dialog is shown modally instead of exporting.
            Dim apã As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(apã)

        End If
    End Sub
End Class
End Namespace
