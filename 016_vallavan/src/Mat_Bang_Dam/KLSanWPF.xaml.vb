' A WPF panel hosted in AutoCAD that collects a floor's data in separate steps: the outline with
' its named sub-floors and beams, the column plan, and three steel summary tables. Each button
' handler reads from the drawing through a helper module and stores the result in a shared field:
' FLS holds geometry, and ThepSan, ThepCot and ThepDam hold steel tables. The handler then writes
' a summary into its button's Content and ToolTip and calls FullValue. FullValue turns the Static
' element grey only when every step holds data, so the steps can run in any order.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
Public Class KLSanWPF
    Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' Shared by every handler. InitFLS re-creates it when Nothing and overwrites its Name and
    ''' Prefix before each read.
    ''' </summary>
    Friend FLS As New FloorSumary
    Friend ThepSan As New CauKienInfor
    Friend ThepCot As New CauKienInfor
    Friend ThepDam As New CauKienInfor

    ''' <summary>
    ''' Runs FullValue on load so the status colour matches whatever data the fields already hold.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs)
        FullValue()
    End Sub
    ''' <summary>
    ''' Name and Prefix both take the current text box value, so renaming the floor takes effect on
    ''' the next read or status check.
    ''' </summary>
    Private Sub InitFLS()
        If FLS Is Nothing Then FLS = New FloorSumary
        FLS.Name = tbTenSan.Text
        FLS.Prefix = tbTenSan.Text
    End Sub
    Private Sub bApplyFloor_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Existing data means a curve, or at least one beam or column. Only a Yes answer discards
        ' it; No and Cancel return with nothing changed.
        If (FLS IsNot Nothing AndAlso (FLS.Curve IsNot Nothing OrElse (FLS.Beams IsNot Nothing AndAlso FLS.Beams.Count > 0) OrElse (FLS.Columns IsNot Nothing AndAlso FLS.Columns.Count > 0))) Then
            If Windows.MessageBox.Show("Đã có dữ liệu Sàn, Bạn có muốn tạo mới hay không?", "Chương trình Mặt bằng dầm", Windows.MessageBoxButton.YesNoCancel) = Windows.MessageBoxResult.Yes Then
                ' A fresh FloorSumary also drops previously read columns, so the column plan has
                ' to be read again.
                FLS = New FloorSumary
            Else
                Exit Sub
            End If
        End If
        InitFLS()
        ' ReadNamedFloors fills this list with object ids; beams are built from it only when it is
        ' non-empty.
        Dim OutBsNO As New List(Of ObjectId)
        Try
            ApplyFloorNames.ReadNamedFloors(FLS, OutBsNO, True, True, False)
            ' The tooltip shows area and perimeter to two decimals and lists each sub-floor as
            ' name plus area, e.g. "S1 (12.50)". Nothing is updated when no sub-floor was found.
            If FLS IsNot Nothing AndAlso FLS.Floors IsNot Nothing AndAlso FLS.Floors.Any Then
                lbFloorInfor.ToolTip = "Tên sàn: " & FLS.Name & vbLf &
                           "Diện tích: " & FLS.S.ToString("0.00") &
                           " Chu vi: " & FLS.P.ToString("0.00") & vbLf &
                           "Danh sách sàn con: " & String.Join(", ", FLS.Floors.Select(Function(x) x.Name & " " & x.S.ToString("(0.00)")))
                EDs.WriteLine(vbLf & lbFloorInfor.ToolTip, "")
                If OutBsNO.Any Then
                    Dim OutTenDam As New List(Of String)
                    ' The beam names come back through OutTenDam for the tooltip. The count adds
                    ' Count over all groups, so groups of 3 and 2 show "Số lượng: 5".
                    FLS.Beams = DocMatBangDam.TongHopDam(OutBsNO, OutTenDam, FLS)
                    bReadMBD.Content = If(FLS.Beams Is Nothing OrElse FLS.Beams.Any = False, "Chọn...", "Số lượng: " & FLS.Beams.Sum(Function(x) x.Count))
                    bReadMBD.ToolTip = String.Join(vbLf, OutTenDam)
                    ' Lengths are computed only after Beams is assigned, since the calculation
                    ' works on FLS.
                    DocMatBangDam.CalculateLength(FLS, False)
                End If
            End If
            FullValue()
        Catch ex As Exception
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the label repeats its stored summary on the AutoCAD command line.
    ''' </summary>
    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        Dim c As Windows.Controls.Control = TryCast(sender, Windows.Controls.Control)
        If c IsNot Nothing AndAlso c.ToolTip IsNot Nothing Then EDs.WriteLine(vbLf & c.ToolTip, "")
    End Sub

    Private Sub bTKThepSan_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim tkThepSan As Editor = Curs.Editor
        ThepSan = DocBangTongHopThep.DocBangTH(tkThepSan, tbTenSan.Text)
        bTKThepSan.ToolTip = If(ThepSan Is Nothing OrElse Not ThepSan.Steels.Any, "nothing", "Thép sàn: " & tbTenSan.Text & " Tổng KL: " & ThepSan.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00") & vbLf & "Thép sàn d<=10: " & DocBangTongHopThep.D10(ThepSan.Steels).ToString("0.00") & vbLf & "Thép sàn d<=18: " & DocBangTongHopThep.D18(ThepSan.Steels).ToString("0.00") & vbLf & "Thép sàn d>18: " & DocBangTongHopThep.D18p(ThepSan.Steels).ToString("0.00"))
        bTKThepSan.Content = If(ThepSan Is Nothing OrElse Not ThepSan.Steels.Any, "Chọn...", "Tổng KL: " & ThepSan.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00"))
        FullValue()
    End Sub
    ''' <summary>
    ''' Before any read the tooltip text is "nothing".
    ''' </summary>
    Private Sub bTKThepSanInfor_Click(sender As Object, e As Windows.RoutedEventArgs)
        Windows.MessageBox.Show(bTKThepSan.ToolTip.ToString, "Chương trình Mặt bằng dầm")
    End Sub

    ''' <summary>
    ''' Same reading as the slab table, but the result lands in ThepCot.
    ''' </summary>
    Private Sub bTKThepCot_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim tkThepCot As Editor = Curs.Editor
        ThepCot = DocBangTongHopThep.DocBangTH(tkThepCot, tbTenSan.Text)
        bTKThepCot.ToolTip = If(ThepCot Is Nothing OrElse Not ThepCot.Steels.Any, "nothing", "Thép Cột sàn: " & tbTenSan.Text & " Tổng KL: " & ThepCot.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00") & vbLf & "Thép Cột d<=10: " & DocBangTongHopThep.D10(ThepCot.Steels).ToString("0.00") & vbLf & "Thép Cột d<=18: " & DocBangTongHopThep.D18(ThepCot.Steels).ToString("0.00") & vbLf & "Thép Cột d>18: " & DocBangTongHopThep.D18p(ThepCot.Steels).ToString("0.00"))
        bTKThepCot.Content = If(ThepCot Is Nothing OrElse Not ThepCot.Steels.Any, "Chọn...", "Tổng KL: " & ThepCot.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00"))
        FullValue()
    End Sub
    ''' <summary>
    ''' Same reading again, stored in ThepDam.
    ''' </summary>
    Private Sub bTHThepDam_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim tkThepDam As Editor = Curs.Editor
        ThepDam = DocBangTongHopThep.DocBangTH(tkThepDam, tbTenSan.Text)
        bTHThepDam.ToolTip = If(ThepDam Is Nothing OrElse Not ThepDam.Steels.Any, "nothing", "Thép Dầm sàn: " & tbTenSan.Text & " Tổng KL: " & ThepDam.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00") & vbLf & "Thép Dầm d<=10: " & DocBangTongHopThep.D10(ThepDam.Steels).ToString("0.00") & vbLf & "Thép Dầm d<=18: " & DocBangTongHopThep.D18(ThepDam.Steels).ToString("0.00") & vbLf & "Thép Dầm d>18: " & DocBangTongHopThep.D18p(ThepDam.Steels).ToString("0.00"))
        bTHThepDam.Content = If(ThepDam Is Nothing OrElse Not ThepDam.Steels.Any, "Chọn...", "Tổng KL: " & ThepDam.Steels.Sum(Function(x) Maths.ToDouble(x.TL, 0)).ToString("0.00"))
        FullValue()
    End Sub

#Region "Doc mat bang cot"
    ''' <summary>
    ''' Only Columns and ColumnSumary are replaced; other FLS data is kept. The tooltip prints each
    ''' ColumnSumary row on its own line, with tab-separated cells.
    ''' </summary>
    Private Sub bReadColumnPlan_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim ed As Editor = Curs.Editor
        InitFLS()
        Try
            FLS.Columns = DocMatbangCot.ReadColumns(ed, FLS.ColumnSumary)
            bReadColumnPlan.ToolTip = If(FLS.Columns Is Nothing OrElse FLS.Columns.Any = False, "nothing", "Số lượng cột: " & FLS.Columns.Sum(Function(x) x.Count) & vbLf & String.Join(vbLf, FLS.ColumnSumary.Select(Function(x) String.Join(vbTab, x))))
            bReadColumnPlan.Content = If(FLS.Columns Is Nothing OrElse FLS.Columns.Any = False, "Chọn...", "Số lượng: " & FLS.Columns.Sum(Function(x) x.Count))
            FullValue()
            EDs.WriteLine(bReadColumnPlan.ToolTip, "")
            EDs.WriteLine(vbLf, "")
        Catch ex As Exception
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub
#End Region 'Doc mat bang cot

    ''' <summary>
    ''' Recomputes lengths with the True flag, but only in developer mode; for everyone else the
    ''' click does nothing.
    ''' </summary>
    Private Sub bReadMBD_Click(sender As Object, e As Windows.RoutedEventArgs)
        If EDs.isDeveloper Then
            DocMatBangDam.CalculateLength(FLS, True)
            FullValue()
        End If
    End Sub

    ''' <summary>
    ''' Sets the element red first, then returns False at the first missing step. It returns True
    ''' and turns the element grey only when geometry, columns, beams and all three steel tables are
    ''' present.
    ''' </summary>
    Public Function FullValue() As Boolean
        InitFLS()
        [Static].Background = Windows.Media.Brushes.Red
        If FLS.Curve Is Nothing Then
            Return False
        ElseIf FLS.Columns Is Nothing OrElse FLS.Columns.Any = False Then
            Return False
        ElseIf FLS.Beams Is Nothing OrElse FLS.Beams.Any = False Then
            Return False
        ElseIf ThepSan Is Nothing OrElse ThepSan.Steels Is Nothing OrElse ThepSan.Steels.Any = False Then
            Return False
        ElseIf ThepCot Is Nothing OrElse ThepCot.Steels Is Nothing OrElse ThepCot.Steels.Any = False Then
            Return False
        ElseIf ThepDam Is Nothing OrElse ThepDam.Steels Is Nothing OrElse ThepDam.Steels.Any = False Then
            Return False
        Else
            [Static].Background = Windows.Media.Brushes.LightSlateGray
            Return True
        End If
    End Function

End Class

End Namespace
