Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports opt = Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
''' <summary>
''' Command CTS_VALLAVAN rescales the selected reinforcement blocks so their text matches a height
''' entered in FrmRescaleThepSan, then restores the bar-length parameters.
''' </summary>
Public Class cmdRescaleThepSan
    <CommandMethod("CTS_VALLAVAN")>
    Public Sub DoiChieuCaoTextThepSan()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ed.WriteMessage(vbLf & "Chọn các block thép sàn cần thay đổi chiều cao text:")

        Dim selFilter As New SelectionFilter({New TypedValue(DxfCode.Start, "INSERT")})
        Dim selRes As PromptSelectionResult = ed.GetSelection(selFilter)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        ' Hiển thị dialog nhỏ yêu cầu nhập chiều cao text
        Dim frm As New FrmRescaleThepSan()
        Dim result As Boolean? = Core.Application.ShowModalWindow(frm)

        ' Cancel and closing the window both leave ChieuCaoText at 0, so the <= 0 test also
        ' catches them.
        If Not result OrElse frm.ChieuCaoText <= 0 Then
            ed.WriteMessage(vbLf & "Đã hủy lệnh.")
            Exit Sub
        End If

        Dim chieuCaoTextMoi As Double = frm.ChieuCaoText
        Dim soBlockXuLy As Integer = 0

        ' Tỉ lệ mặc định: 1:3 theo quy ước chung (chiều cao text ~ tỉ lệ * 3 mm)
        ' Ví dụ: Tỉ lệ 1:50 -> chiều cao text 150 mm
        ' Tỉ lệ 1:100 -> chiều cao text 300 mm
        ' Công thức: chieuCaoText = tyLe * 3 (tính từ bản vẽ gốc)
        Dim defaultScaleRatio As Double = chieuCaoTextMoi / 2.5

        Using docLock As DocumentLock = doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each selObj In selRes.Value
                    Dim br = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForWrite), BlockReference)
                    If br Is Nothing Then
                        Continue For
                    End If

                    Dim sBlockName = br.RealName()
                    If Not sBlockName.Any("THEP-LOAI") Then
                        Continue For
                    End If

                    ' Lấy hệ số scale hiện tại
                    Dim scaleX As Double = br.ScaleFactors.X
                    ' Only the X factor is read, and a zero or negative (mirrored) X is skipped
                    ' before the division. Target overall factor is height / 2.5. Example: height
                    ' 150 gives 60, and current scaleX 30 gives scaleNew 2.
                    If scaleX <= 0 Then
                        Continue For
                    End If

                    ' Tính hệ số scale mới từ chiều cao text mong muốn và chiều cao text hiện tại
                    ' Công thức: scaleNew = (chieuCaoTextMoi / 2.5) / scaleX
                    ' Giả sử chiều cao text mặc định là 2.5 (scale = 1.0)
                    Dim scaleNew As Double = defaultScaleRatio / scaleX

                    ' Nếu không có thay đổi, bỏ qua
                    If Math.Abs(scaleNew - 1.0) < 0.001 Then
                        ' A block already within 0.1% of the target is left unchanged and not
                        ' counted.
                        Continue For
                    End If

                    ' Escale block (giữ lại các tham số Lx, Dx...)
                    Dim dynamicParamsToPreserve() = {"L1", "L3", "L4", "L5", "D1", "D2"}
                    ' These parameters keep their pre-scale values through the uniform scaling.
                    Dim preservedParamValues As New Dictionary(Of String, Object)

                    ' Lưu giá trị các tham số dynamic
                    For Each prop As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        ' Names are compared in upper case but stored under their own spelling,
                        ' which is the same key the restore loop looks up.
                        If Not prop.ReadOnly AndAlso dynamicParamsToPreserve.Contains(prop.PropertyName.ToUpper()) Then
                            ' Values are captured before TransformBy so the restore puts back the
                            ' values from before scaling.
                            preservedParamValues.Item(prop.PropertyName) = prop.Value
                        End If
                    Next

                    ' Thay đổi scale XYZ đều theo tỷ lệ vừa tính
                    br.TransformBy(Matrix3d.Scaling(scaleNew, br.Position))

                    ' Khôi phục lại các tham số dynamic
                    For Each prop As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        If Not prop.ReadOnly AndAlso preservedParamValues.ContainsKey(prop.PropertyName) Then
                            Try
                                ' A value that cannot be set is ignored, and the block is still
                                ' counted as processed.
                                prop.Value = preservedParamValues.Item(prop.PropertyName)
                            Catch ex As System.Exception
                                ' Bỏ qua nếu có lỗi
                            End Try
                        End If
                    Next

                    ' Đã đổi chiều cao text cho 1 block
                    soBlockXuLy += 1
                Next

                ' All selected blocks are committed together in one transaction.
                tr.Commit()
            End Using
        End Using

        ed.WriteMessage(vbLf & $"Đã thay đổi chiều cao text cho {soBlockXuLy} block thép sàn.")
    End Sub

End Class

' Form nhỏ để nhập chiều cao text mới
Public Class FrmRescaleThepSan
    Inherits Window

    Private tbTyLe As TextBox
    Private tbChieuCao As TextBox
    ''' <summary>
    ''' Stops each box's handler from re-triggering the other's while it writes the paired value.
    ''' </summary>
    Private _isUpdating As Boolean = False
    ''' <summary>
    ''' Stays 0 unless OK accepts a positive height, so the caller treats any other close as
    ''' cancelled.
    ''' </summary>
    Public Property ChieuCaoText As Double = 0

    Public Sub New()
        Title = "Thay đổi chiều cao text thép sàn"
        Height = 200
        Width = 350
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        ResizeMode = ResizeMode.NoResize
        WindowStyle = WindowStyle.ToolWindow

        Dim layoutGrid As New Grid()
        layoutGrid.Margin = New Thickness(15)
        layoutGrid.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
        layoutGrid.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
        ' A fixed 15-unit spacer row between the inputs and the buttons.
        layoutGrid.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(15)})
        layoutGrid.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
        layoutGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = GridLength.Auto})
        layoutGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(1, GridUnitType.Star)})

        ' Tỷ lệ
        Dim lblTyLe As New TextBlock() With {.Text = "Tỷ lệ bản vẽ:", .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(0, 0, 10, 8)}
        Grid.SetRow(lblTyLe, 0)
        Grid.SetColumn(lblTyLe, 0)
        layoutGrid.Children.Add(lblTyLe)

        tbTyLe = New TextBox() With {.Text = "50", .Margin = New Thickness(0, 0, 0, 8), .VerticalContentAlignment = VerticalAlignment.Center, .Height = 28}
        Grid.SetRow(tbTyLe, 0)
        Grid.SetColumn(tbTyLe, 1)
        ' The handler is attached after the default text is set, so the pair 50 / 150 is not
        ' recomputed at startup.
        AddHandler tbTyLe.TextChanged, AddressOf tbTyLe_TextChanged
        layoutGrid.Children.Add(tbTyLe)

        ' Chiều cao text
        Dim lblChieuCao As New TextBlock() With {.Text = "Chiều cao text:", .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(0, 0, 10, 0)}
        Grid.SetRow(lblChieuCao, 1)
        Grid.SetColumn(lblChieuCao, 0)
        layoutGrid.Children.Add(lblChieuCao)

        tbChieuCao = New TextBox() With {.Text = "150", .VerticalContentAlignment = VerticalAlignment.Center, .Height = 28}
        Grid.SetRow(tbChieuCao, 1)
        Grid.SetColumn(tbChieuCao, 1)
        AddHandler tbChieuCao.TextChanged, AddressOf tbChieuCao_TextChanged
        layoutGrid.Children.Add(tbChieuCao)

        ' Button panel
        Dim btnPanel As New StackPanel() With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        Grid.SetRow(btnPanel, 3)
        Grid.SetColumnSpan(btnPanel, 2)

        ' IsDefault makes Enter trigger OK, and IsCancel on the other button makes Escape trigger
        ' Cancel.
        Dim btnOK As New Button() With {.Content = "OK", .Width = 80, .Height = 30, .Margin = New Thickness(0, 0, 10, 0), .IsDefault = True}
        AddHandler btnOK.Click, AddressOf btnOK_Click
        btnPanel.Children.Add(btnOK)

        Dim btnCancel As New Button() With {.Content = "Hủy", .Width = 80, .Height = 30, .IsCancel = True}
        AddHandler btnCancel.Click, AddressOf btnCancel_Click
        btnPanel.Children.Add(btnCancel)

        layoutGrid.Children.Add(btnPanel)

        Content = layoutGrid
    End Sub

    Private Sub tbTyLe_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _isUpdating Then Return
        _isUpdating = True
        Try
            Dim tyLe As Double = 0
            If Double.TryParse(tbTyLe.Text, tyLe) AndAlso tyLe > 0 Then
                ' Height is scale × 3, rounded to a whole number: 50 gives 150.
                tbChieuCao.Text = (tyLe * 3).ToString("0")
            End If
        Finally
            _isUpdating = False
        End Try
    End Sub

    Private Sub tbChieuCao_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _isUpdating Then Return
        _isUpdating = True
        Try
            Dim chieuCao As Double = 0
            If Double.TryParse(tbChieuCao.Text, chieuCao) AndAlso chieuCao > 0 Then
                ' Typing 155 writes "52" (155 / 3 = 51.67 rounded); the guard keeps 155 from being
                ' rewritten to 156.
                tbTyLe.Text = (chieuCao / 3).ToString("0")
            End If
        Finally
            _isUpdating = False
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        Dim chieuCao As Double = 0
        ' Only the height box is read; the scale box is just a helper for filling it in.
        If Double.TryParse(tbChieuCao.Text, chieuCao) AndAlso chieuCao > 0 Then
            ChieuCaoText = chieuCao
            DialogResult = True
            Close()
        Else
            MessageBox.Show("Chiều cao text không hợp lệ!", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        ChieuCaoText = 0
        DialogResult = False
        Close()
    End Sub
End Class
End Namespace
