' Collects the inputs for one floor's summary inside AutoCAD: the floor outline with its
' sub-floors, the beam and column plans, and three steel summary tables. Each button handler fills
' one part of the shared FloorSumary in FLS, or one of the three CauKienInfor fields. It then
' writes a count or total into its button's Content and ToolTip and calls FullValue. FullValue
' copies the name and thickness text boxes back into FLS through InitFLS. It paints the Static
' element red until every part is present.
Imports System.Windows
Imports System.Windows.Media
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_bang_dam

Namespace Mat_Bang_Dam
Public Class KLSanWPF
    ''' <summary>
    ''' Runs the completeness check once on load so the Static indicator starts in the right colour.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        Call FullValue()
    End Sub
    ''' <summary>
    ''' Shared floor state: the outline, sub-floors, columns and beams all live here and are read by
    ''' FullValue.
    ''' </summary>
    Friend FLS As New FloorSumary
    ''' <summary>
    ''' The three steel tables are kept apart from FLS and each is replaced wholesale by its own
    ''' button.
    ''' </summary>
    Friend ThepSan As New CauKienInfor
    Friend ThepCot As New CauKienInfor
    Friend ThepDam As New CauKienInfor
    ''' <summary>
    ''' Called by FullValue and the apply and column handlers, so name and thickness always follow
    ''' the current text boxes rather than the values present when FLS was first filled.
    ''' </summary>
    Private Sub InitFLS()
        If FLS Is Nothing Then FLS = New FloorSumary
        FLS.Name = tbTenSan.Text
        FLS.Prefix = tbTenSan.Text
        ' Thickness below 1 is taken as metres and scaled, so 0.12 becomes 120 while 150 stays
        ' 150; text that does not parse gives 0, which stays 0.
        FLS.Thick = If(ToDouble(tbChieuDaySan.Text, 0) < 1, ToDouble(tbChieuDaySan.Text, 0) * 1000, ToDouble(tbChieuDaySan.Text, 0))
    End Sub

    Private Sub bApplyFloor_Click(sender As Object, e As RoutedEventArgs)
        ' True when FLS already holds an outline, at least one beam group or at least one column
        ' group, meaning a previous apply or column read would be lost.
        Dim l As Boolean = If(FLS IsNot Nothing,
                              If(FLS.Curve Is Nothing, If(FLS.Beams Is Nothing OrElse FLS.Beams.Count <= 0, FLS.Columns IsNot Nothing AndAlso FLS.Columns.Count > 0, True), True),
                              False)
        If l = True Then
            Dim r = MessageBox.Show("Đã có dữ liệu Sàn, Bạn có muốn tạo mới hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel)
            ' Only Yes discards the old data; No and Cancel both leave the handler without
            ' touching FLS.
            If r = Windows.MessageBoxResult.Yes Then
                FLS = New FloorSumary
            Else
                Exit Sub
            End If
        End If
        Call InitFLS()
        Dim objapply As New List(Of ObjectId)
        Try
            ' Fills FLS from the drawing and collects into objapply the object ids that the beam
            ' reader consumes next.
            ApplyFloorNames.ReadNamedFloors(FLS, objapply, True, True)
            If FLS IsNot Nothing AndAlso FLS.Floors IsNot Nothing AndAlso FLS.Floors.Any Then
                ' The tooltip lists the total area S, the perimeter P and each sub-floor with its
                ' own area, e.g. "S1 (25.00)".
                lbFloorInfor.ToolTip = "Tên sàn: " & FLS.Name & vbLf & "Diện tích: " & FLS.S.ToString("0.00") & " Chu vi: " & FLS.P.ToString("0.00") &
                                       "" & vbLf & "Danh sách sàn con: " & String.Join(", ", FLS.Floors.Select(Function(x) x.Name & " " & x.S.ToString("(0.00)")))
                WriteLine(vbLf & lbFloorInfor.ToolTip, "")
                ' Beams are read only when the floor read returned objects, so an empty selection
                ' leaves any existing FLS.Beams unchanged.
                If objapply.Any Then
                    Dim mbdLogs As New List(Of String)
                    ' mbdLogs gathers the reader's messages, which become the beam button's
                    ' tooltip one per line.
                    FLS.Beams = DocMatBangDam.TongHopDam(objapply, mbdLogs, FLS)
                    bReadMBD.Content = If(FLS.Beams Is Nothing OrElse Not FLS.Beams.Any, "Chọn...", "Số lượng: " & FLS.Beams.Sum(Function(x) x.Count))
                    bReadMBD.ToolTip = String.Join(vbLf, mbdLogs)
                    ' Lengths are computed only after FLS.Beams is assigned, because the
                    ' calculation works on FLS.
                    DocMatBangDam.CalculateLength(FLS, False)
                End If
            End If
            Call FullValue()
        Catch ex As Exception
            ' Errors from the drawing reads are only written to the command line; FLS keeps
            ' whatever was assigned before the failure.
            WriteLine(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Echoes the label's tooltip to the command line so the floor summary can be copied from
    ''' there.
    ''' </summary>
    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim ctl As Control = TryCast(sender, Control)
        If ctl IsNot Nothing AndAlso ctl.ToolTip IsNot Nothing Then WriteLine(vbLf & ctl.ToolTip, "")
    End Sub

    Private Sub bTKThepSan_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        ' Reads a steel table under the floor name; the three steel handlers differ only in which
        ' field and button receive the result.
        ThepSan = DocBangTongHopThep.DocBangTH(ed, tbTenSan.Text)
        ' Besides the total weight TL, the tooltip splits weight into the D10, D18 and D18p
        ' diameter bands; a missing value counts as 0.
        bTKThepSan.ToolTip = If(ThepSan Is Nothing OrElse Not ThepSan.Steels.Any, "nothing",
                                           "Thép sàn: " & tbTenSan.Text & " Tổng KL: " & ThepSan.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00") & vbLf &
                                           "Thép sàn d<=10: " & DocBangTongHopThep.D10(ThepSan.Steels).ToString("0.00") & vbLf &
                                           "Thép sàn d<=18: " & DocBangTongHopThep.D18(ThepSan.Steels).ToString("0.00") & vbLf &
                                           "Thép sàn d>18: " & DocBangTongHopThep.D18p(ThepSan.Steels).ToString("0.00"))
        bTKThepSan.Content = If(ThepSan Is Nothing OrElse Not ThepSan.Steels.Any, "Chọn...", "Tổng KL: " & ThepSan.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00"))
        Call FullValue()
    End Sub

    Private Sub bTKThepSanInfor_Click(sender As Object, e As RoutedEventArgs)
        ' Shows the slab steel tooltip text in a dialog.
        Call MessageBox.Show(bTKThepSan.ToolTip.ToString, "Chương trình Mặt bằng dầm")
    End Sub
    Private Sub bTKThepCot_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        ThepCot = DocBangTongHopThep.DocBangTH(ed, tbTenSan.Text)
        bTKThepCot.ToolTip = If(ThepCot Is Nothing OrElse Not ThepCot.Steels.Any, "nothing",
                                           "Thép Cột sàn: " & tbTenSan.Text & " Tổng KL: " & ThepCot.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00") & vbLf &
                                           "Thép Cột d<=10: " & DocBangTongHopThep.D10(ThepCot.Steels).ToString("0.00") & vbLf &
                                           "Thép Cột d<=18: " & DocBangTongHopThep.D18(ThepCot.Steels).ToString("0.00") & vbLf &
                                           "Thép Cột d>18: " & DocBangTongHopThep.D18p(ThepCot.Steels).ToString("0.00"))
        bTKThepCot.Content = If(ThepCot Is Nothing OrElse Not ThepCot.Steels.Any, "Chọn...", "Tổng KL: " & ThepCot.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00"))
        Call FullValue()
    End Sub
    Private Sub bTHThepDam_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        ThepDam = DocBangTongHopThep.DocBangTH(ed, tbTenSan.Text)
        bTHThepDam.ToolTip = If(ThepDam Is Nothing OrElse Not ThepDam.Steels.Any, "nothing",
                                           "Thép Dầm sàn: " & tbTenSan.Text & " Tổng KL: " & ThepDam.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00") & vbLf &
                                           "Thép Dầm d<=10: " & DocBangTongHopThep.D10(ThepDam.Steels).ToString("0.00") & vbLf &
                                           "Thép Dầm d<=18: " & DocBangTongHopThep.D18(ThepDam.Steels).ToString("0.00") & vbLf &
                                           "Thép Dầm d>18: " & DocBangTongHopThep.D18p(ThepDam.Steels).ToString("0.00"))
        bTHThepDam.Content = If(ThepDam Is Nothing OrElse Not ThepDam.Steels.Any, "Chọn...", "Tổng KL: " & ThepDam.Steels.Sum(Function(x) ToDouble(x.TL, 0)).ToString("0.00"))
        Call FullValue()
    End Sub

    Private Sub bReadColumnPlan_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        ' Refreshes name and thickness, and creates FLS if it is Nothing, before the columns are
        ' stored in it.
        Call InitFLS()
        Try
            ' ReadColumns also fills FLS.ColumnSumary, whose rows are joined with tabs into the
            ' tooltip below.
            FLS.Columns = DocMatbangCot.ReadColumns(ed, FLS.ColumnSumary)
            bReadColumnPlan.ToolTip = If(FLS.Columns Is Nothing OrElse Not FLS.Columns.Any, "nothing",
              "Số lượng cột: " & FLS.Columns.Sum(Function(x) x.Count) &
              vbLf & String.Join(vbLf, FLS.ColumnSumary.Select(Function(x) String.Join(vbTab, x))))
            bReadColumnPlan.Content = If(FLS.Columns Is Nothing OrElse Not FLS.Columns.Any, "Chọn...", "Số lượng: " & FLS.Columns.Sum(Function(x) x.Count))
            Call FullValue()
            WriteLine(bReadColumnPlan.ToolTip, "")
            WriteLine(vbLf, "")
        Catch ex As Exception
            WriteLine(ex.Message, "")
        End Try
    End Sub
    Private Sub bReadMBD_Click(sender As Object, e As RoutedEventArgs)
        ' Only a developer session can re-run the length calculation, here with the flag set to
        ' True rather than False as in the apply handler.
        If isDeveloper Then
            Call DocMatBangDam.CalculateLength(FLS, True)
            Call FullValue()
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when all six inputs are present; checks stop at the first missing one, so
    ''' the indicator stays red.
    ''' </summary>
    Public Function FullValue() As Boolean
        Call InitFLS()
        [Static].Background = Brushes.Red
        If FLS.Curve Is Nothing Then Return False
        If FLS.Columns Is Nothing OrElse Not FLS.Columns.Any Then Return False
        If FLS.Beams Is Nothing OrElse Not FLS.Beams.Any Then Return False
        If ThepSan Is Nothing OrElse ThepSan.Steels Is Nothing OrElse Not ThepSan.Steels.Any Then Return False
        If ThepCot Is Nothing OrElse ThepCot.Steels Is Nothing OrElse Not ThepCot.Steels.Any Then Return False
        If ThepDam Is Nothing OrElse ThepDam.Steels Is Nothing OrElse Not ThepDam.Steels.Any Then Return False
        ' Reached only after every check passes, so gray signals that the floor data is complete.
        [Static].Background = Brushes.LightSlateGray

        Return True
    End Function
End Class
End Namespace
