' Provides the code-behind for a WPF panel that lists floors as SanEtabsWPF rows in the Goals
' container. Rows come from an Excel or Access file or are added empty by hand. Ticked rows are
' gathered by GetChecked and passed to DrawColumnsFromEtabs or DrawBeamsFromEtabs to draw in the
' active AutoCAD document. Each drawing button first calls Kiem_Tra_Ban_Quyen99 and shows
' Active_main as a modal dialog when that returns False.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports System.Windows
Imports System.Windows.Controls

Imports vallavan.Mat_bang_dam.Defs
Imports vallavan.Mat_bang_dam.Curs
Imports vallavan.Mat_bang_dam.MCRApply

Imports vallavan.EtabsGetInforms
Imports vallavan.EtabsGetInforms.OpenEtabs

Imports sxcad.THEP
Imports sxcad.THEP.WelderNew

Namespace Mat_Bang_Dam
Partial Public Class THKLSanEtabsWPF
    ''' <summary>
    ''' Mirrors Goals.Children row for row: every path that adds or clears rows updates both, and
    ''' the tick-all handlers walk this list while GetChecked walks Goals.Children.
    ''' </summary>
    Public kls As New List(Of SanEtabsWPF)
    ''' <summary>
    ''' Holds the floors from the last successful file read; a failed or empty read does not replace
    ''' the rows already shown.
    ''' </summary>
    Dim FLS As New List(Of FloorSumary)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        Dim x1 As New SanEtabsWPF(New FloorSumary)
        kls.Add(x1)
        Goals.Children.Add(x1)
        ' The row number is its 1-based position after adding, so adding to two existing rows
        ' labels the new one "3".
        x1.STT.Content = Goals.Children.Count.ToString
    End Sub
    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        ' With no rows there is nothing to clear, so no prompt is shown.
        If kls.Any = False Then Exit Sub
        If System.Windows.MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", Defs.Caption, MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
            ' The list and the panel are both reset, and only when the user answers Yes; No or
            ' Cancel keeps everything.
            kls = New List(Of SanEtabsWPF)
            Goals.Children.Clear()
        End If
    End Sub
    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim ketoans As New List(Of SanEtabsWPF)
        Dim x0 As New List(Of SanEtabsWPF)
        ' Takes rows in display order straight from the panel rather than from kls.
        For Each x As SanEtabsWPF In Goals.Children
            ketoans.Add(x)
        Next
        Dim doGo As Boolean


        If x0.Any = True Then
            ' The prompt names each listed floor by its tbTenSan text, one per line.
            If System.Windows.MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf &
                                              " - Sàn: " & String.Join(vbLf & " - Sàn: ", From x In x0 Select x.tbTenSan.Text) & vbLf &
                                              "Bạn có muốn tiếp tục hay không?",
        Defs.Caption, MessageBoxButton.YesNoCancel) <> MessageBoxResult.Yes Then
                doGo = True
            Else
                doGo = False
            End If
        Else
            doGo = False
        End If

        If doGo = True Then

        End If
    End Sub

    ' Tick all
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' Sets the tick on every row in kls, which matches the panel as long as both were filled
        ' together.
        For Each x In kls
            x.ToBeDrawn.IsChecked = True
        Next
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each x In kls
            x.ToBeDrawn.IsChecked = False
        Next
    End Sub


    ' get all checked
    Public Function GetChecked() As List(Of SanEtabsWPF)
        Dim x1 As New List(Of SanEtabsWPF)
        For Each x As SanEtabsWPF In Goals.Children
            ' Comparing with True skips rows whose IsChecked is False or Nothing, so an
            ' undetermined checkbox counts as unticked.
            If x.ToBeDrawn.IsChecked = True Then
                x1.Add(x)
            End If
        Next
        Return x1
    End Function
    Private Sub bDrawMBCot_Click(sender As Object, e As RoutedEventArgs)
        Dim v1 As New Active_main
        Dim kiemtra As Boolean
        ' Drawing runs only when this call returns True; otherwise the Active_main dialog opens
        ' instead.
        kiemtra = v1.Kiem_Tra_Ban_Quyen99()
        If kiemtra = True Then
            Dim x1 As List(Of SanEtabsWPF) = GetChecked()
            ' With no ticked rows nothing is drawn and no message appears.
            If x1.Any Then
                DrawColumnsFromEtabs.DrawColumns(x1)
            End If
        Else
            Dim x0 As New Active_main()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(x0)
        End If
    End Sub


    Private Sub bExport_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub bImport_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub bDrawMBDamAll_Click(sender As Object, e As RoutedEventArgs)
        Dim v1 As New Active_main
        Dim kiemtra As Boolean
        kiemtra = v1.Kiem_Tra_Ban_Quyen99()
        If kiemtra = True Then
            Try
                ' This local list hides the kls field, so the field is not changed here.
                Dim kls As List(Of SanEtabsWPF) = GetChecked()
                If kls.Any Then

                    ' Beams are drawn first; the returned boundaries then drive a split-and-apply
                    ' pass for each one.
                    Dim beamboundaries = DrawBeamsFromEtabs.DrawBeams(kls)
                    ' A single document lock covers the whole loop, which AutoCAD requires when a
                    ' modeless window changes the drawing.
                    Using Curs.Document.LockDocument()
                        For Each bounds In beamboundaries
                            Dim ok1 = DrawBeamsFromEtabs.SplitBeams(bounds)
                            ' Each split result is passed to MCR_apply with False, one boundary at
                            ' a time.
                            MCR_apply(ok1, False)

                        Next

                    End Using
                End If
            Catch ex As Exception
                ' Any failure while drawing or splitting is shown to the user instead of being
                ' raised into AutoCAD.
                System.Windows.MessageBox.Show(ex.Message, "Chương trình Mặt bằng dầm")
            End Try
        Else
            Dim x0 As New Active_main()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(x0)
        End If
    End Sub

    Private Sub bDrawMBDam_Click(sender As Object, e As RoutedEventArgs)
        Dim v1 As New Active_main
        Dim kiemtra As Boolean
        kiemtra = v1.Kiem_Tra_Ban_Quyen99()
        If kiemtra = True Then
            Try
                Dim kls As List(Of SanEtabsWPF) = GetChecked()
                If kls.Any Then
                    ' Draws beams only, with no boundary splitting and no MCR_apply pass.
                    DrawBeamsFromEtabs.DrawBeams(kls)
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Chương trình Mặt bằng dầm")
            End Try
        Else
            Dim x0 As New Active_main()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(x0)
        End If
    End Sub

    Private Sub bDrawBoundsMBD_Click(sender As Object, e As RoutedEventArgs)
        ' Runs without the Kiem_Tra_Ban_Quyen99 check that the other drawing buttons use.
        DrawBeamsFromEtabs.Fill_Beams_boundaries()

    End Sub

    Private Sub bReadExcel_Click(sender As Object, e As RoutedEventArgs)

        ' ================================
        '  Mở tệp tin dữ liệu Excel
        Dim path1 = vallavan.EtabsGetInforms.OpenEtabs.GetPath(Me.GetType.Namespace, _
                                                            "ExcelPath", _
                                                            False, _
                                                            "", _
                                                            "D:\", _
                                                            "Etabs's Data files(*.xls; *.xlsx; *.accdb)| *.xls; *.xlsx; *.accdb")
        ' An empty result means no file was chosen, so nothing changes.
        If path1.Count = 0 Then Exit Sub

        ' ================================
        ' Đọc tệp tin dữ liệu Excel
        FLS = ReadExcelDatas.GetBeamColumns(path1(0))
        If FLS.Count = 0 Then Exit Sub

        ' ================================
        ' Tạo mới danh sách sàn
        kls = New List(Of SanEtabsWPF)
        ' A successful read replaces all existing rows, including ones added by hand.
        Goals.Children.Clear()
        ' ================================
        ' Hiển thị thông tin
        For Each x In FLS
            Dim w = New SanEtabsWPF(x)
            kls.Add(w)
            Goals.Children.Add(w)
            w.STT.Content = Goals.Children.Count.ToString()
        Next

        ' Eight pieces are joined into one message; the numeric counts are turned into text when
        ' they are assigned.
        Dim kq As String() = New String(7) {}
        kq(0) = "Tìm thấy thông tin trong tệp tin Etabs:" & vbLf
        kq(1) = path1(0)
        kq(2) = vbLf & "Tổng số sàn: "
        kq(3) = FLS.Count
        kq(4) = vbLf & "Tổng số Cột: "
        ' Adds up the column counts of all floors, so floors with 10 and 12 columns give 22.
        kq(5) = Aggregate x In FLS Into Sum(x.Columns.Count)
        kq(6) = vbLf & "Tổng số Dầm: "
        kq(7) = Aggregate x In FLS Into Sum(x.Beams.Count)

        System.Windows.MessageBox.Show(String.Concat(kq), "Chương trình Mặt bằng dầm")
    End Sub
End Class
End Namespace
