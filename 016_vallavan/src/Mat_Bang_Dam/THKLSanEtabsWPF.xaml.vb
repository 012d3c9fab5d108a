' Code-behind for a WPF control that lists floors read from an Etabs data file and draws column or
' beam plans for the ticked floors in AutoCAD. Each floor is a SanEtabsWPF row, held both in kls
' and in the Goals panel, and every add or clear path updates both. The master checkbox works
' through kls, while GetChecked reads the panel. Each draw handler except the boundary fill runs
' the licence check before it draws.
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports vallavan.EtabsGetInforms

Namespace Mat_Bang_Dam
Public Class THKLSanEtabsWPF
    ''' <summary>
    ''' Kept in step with Goals.Children, so the master checkbox reaches the same rows that
    ''' GetChecked later reads from the panel.
    ''' </summary>
    Public kls As New List(Of SanEtabsWPF)
    ''' <summary>
    ''' Floor summaries from the last Excel read; bReadExcel_Click replaces the whole list.
    ''' </summary>
    Dim FLS As New List(Of FloorSumary)

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs)

    End Sub

    Private Sub bAddFloor_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' A manually added floor starts from an empty FloorSumary.
        Dim san As New SanEtabsWPF(New FloorSumary())
        kls.Add(san)
        Goals.Children.Add(san)

        ' STT shows the row's 1-based position: with two rows already present, the new one is
        ' labelled "3". Labels are set only when a row is inserted.
        san.STT.Content = Goals.Children.Count.ToString

    End Sub

    Private Sub bRemoveFloor_Click(sender As Object, e As Windows.RoutedEventArgs)
        If kls.Any = 0 Then Return
        ' Only Yes clears; No and Cancel leave both the list and the panel untouched.
        Dim re = Windows.MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", Defs.Caption, Windows.MessageBoxButton.YesNoCancel)
        If re = Windows.MessageBoxResult.Yes Then
            kls = New List(Of SanEtabsWPF)
            Goals.Children.Clear()
        End If
    End Sub


    Private Sub bExportCountingCDS_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim klOks As New List(Of SanEtabsWPF)
        Dim klBads As New List(Of SanEtabsWPF)

        ' The typed loop variable casts each panel child to SanEtabsWPF.
        For Each kl As SanEtabsWPF In Goals.Children
            klOks.Add(kl)
        Next

        ' Lists each floor name from tbTenSan and goes on only if the user answers Yes.
        If klBads.Any Then
            Dim re = Windows.MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf &
                                     " - Sàn: " & String.Join(vbLf & " - Sàn: ", klBads.Select(Function(x) x.tbTenSan.Text)) & vbLf &
                                     "Bạn có muốn tiếp tục hay không?",
                                         Defs.Caption, Windows.MessageBoxButton.YesNoCancel)
            If re <> Windows.MessageBoxResult.Yes Then Return
        End If

    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As Windows.RoutedEventArgs)
        For Each Kl As SanEtabsWPF In kls
            Kl.ToBeDrawn.IsChecked = True
        Next
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        For Each Kl As SanEtabsWPF In kls
            Kl.ToBeDrawn.IsChecked = False
        Next
    End Sub

    ''' <summary>
    ''' Returns rows in panel order. IsChecked is a nullable Boolean, so an indeterminate (Nothing)
    ''' box makes the comparison Nothing, and that row is skipped.
    ''' </summary>
    Public Function GetChecked() As List(Of SanEtabsWPF)
        Dim dd As New List(Of SanEtabsWPF)
        For Each kl As SanEtabsWPF In Goals.Children
            If kl.ToBeDrawn.IsChecked = True Then
                dd.Add(kl)
            End If
        Next
        Return dd
    End Function

    Private Sub bDrawMBCot_Click(sender As Object, e As Windows.RoutedEventArgs)
        'Kiểm tra bản quyền
        Dim insKT As New Active_main
        ' On a failed licence check, shows the Active_main dialog modally in AutoCAD and draws
        ' nothing.
        If Not insKT.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(insKT)
            Exit Sub
        End If
        Dim dd = GetChecked()
        If dd.Any = 0 Then Exit Sub
        DrawColumnsFromEtabs.DrawColumns(dd)
    End Sub

    Private Sub bExport_Click(sender As Object, e As Windows.RoutedEventArgs)

    End Sub

    Private Sub bImport_Click(sender As Object, e As Windows.RoutedEventArgs)

    End Sub

    Private Sub bDrawMBDamAll_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim insKT As New Active_main
        If Not insKT.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(insKT)
            Exit Sub
        End If
        Try
            Dim dd = GetChecked()
            If dd.Any = 0 Then Exit Sub
            ' Each result from DrawBeams is split and then passed to MCR_apply. All of this runs
            ' under a document lock, which AutoCAD requires when a modeless window edits the
            ' drawing.
            Dim arr = DrawBeamsFromEtabs.DrawBeams(dd)
            Using Curs.Document.LockDocument()
                For Each ud In arr
                    Dim udd = DrawBeamsFromEtabs.SplitBeams(ud)
                    MCRApply.MCR_apply(udd, False)
                Next
            End Using

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "Chương trình Mặt bằng dầm")
        End Try
    End Sub


    Private Sub bDrawMBDam_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim insKT As New Active_main
        If Not insKT.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(insKT)
            Exit Sub
        End If

        Try
            Dim dd = GetChecked()
            If dd.Any = 0 Then Exit Sub
            ' Unlike the "All" handler, this one only draws and skips the splitting and MCR_apply
            ' step.
            Dim arr = DrawBeamsFromEtabs.DrawBeams(dd)
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "Chương trình Mặt bằng dầm")
        End Try
    End Sub

    Private Sub bDrawBoundsMBD_Click(sender As Object, e As Windows.RoutedEventArgs)
        DrawBeamsFromEtabs.Fill_Beams_boundaries()
    End Sub

    Private Sub bReadExcel_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Offers xls, xlsx and accdb files; only the first returned path is used.
        Dim duongdan = OpenEtabs.GetPath(Me.GetType.Namespace, "ExcelPath", False, "", "D:\", "Etabs's Data files(*.xls; *.xlsx; *.accdb)| *.xls; *.xlsx; *.accdb")
        If duongdan.Count = 0 Then Exit Sub

        FLS = ReadExcelDatas.GetBeamColumns(duongdan(0))
        ' If the file yields no floors, the rows already shown stay as they are.
        If FLS.Count = 0 Then Exit Sub

        ' Clears the old rows before one row is built per floor, numbered the same way as in
        ' bAddFloor_Click.
        kls = New List(Of SanEtabsWPF)
        Goals.Children.Clear()
        For Each fl As FloorSumary In FLS
            Dim kl As New SanEtabsWPF(fl)
            kls.Add(kl)
            Goals.Children.Add(kl)
            kl.STT.Content = Goals.Children.Count.ToString
        Next


        ' Totals are summed over floors: two floors with 5 and 7 columns report 12 columns.
        Windows.MessageBox.Show("Tìm thấy thông tin trong tệp tin Etabs:" & vbLf &
                        duongdan(0) &
                        vbLf & "Tổng số sàn: " & FLS.Count &
                        vbLf & "Tổng số Cột: " & FLS.Sum(Function(x) x.Columns.Count) &
                        vbLf & "Tổng số Dầm: " & FLS.Sum(Function(x) x.Beams.Count),
                        "Chương trình Mặt bằng dầm")

    End Sub


End Class
End Namespace
