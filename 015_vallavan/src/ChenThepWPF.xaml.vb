' A WPF panel hosted in AutoCAD collects drawing settings from combo boxes, text boxes and check
' boxes and passes them to drawing commands. Three drawing buttons copy the form fields into the
' shared sys_ChenThep object while a document lock is held, then queue a named command on the
' active drawing with SendStringToExecute. A fourth button only queues a command. The combo lists
' are filled at initialization so the Loaded handler can pick the first entries and set default
' check states. A check-box handler switches between per-direction count pickers and a single
' spacing field, and a shared helper turns typed text or a single division into a number.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class ChenThepWPF


    ''' <summary>
    ''' Runs on Initialized, which fires before Loaded, so the lists are in place when
    ''' UserControl_Loaded sets each SelectedIndex to 0.
    ''' </summary>
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        AddCOB()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        cob_LoaiDai.SelectedIndex = 0
        cob_LoaiThep.SelectedIndex = 0
        cb_HaiPhuong.IsChecked = True
        cb_SoLe.IsChecked = True
        cb_CoDai.IsChecked = True
    End Sub

    ''' <summary>
    ''' Writes every field into sys_ChenThep, then queues CDD_VALLAVAN. The trailing space in the
    ''' string acts as Enter, and the queued command runs after this handler returns, so anything it
    ''' reads from sys_ChenThep reflects the form at the time of the click.
    ''' </summary>
    Private Sub btn_VeThep_Click(sender As Object, e As RoutedEventArgs)
        Using DOCKhoa As DocumentLock = EDs.DOC.LockDocument()
            Khoi_Tao_sxcad()
            sys_ChenThep.TenCK = txt_TenCK.Text
            sys_ChenThep.KHThep = txt_KHThep.Text
            sys_ChenThep.SLCK = ToDouble(txt_SLCK.Text, 0)
            sys_ChenThep.H = ToDouble(txt_H.Text, 0)
            sys_ChenThep.LoaiThep = cob_LoaiThep.SelectedIndex
            sys_ChenThep.DK = ToDouble(cob_DK.Text, 0)
            ' The check boxes are tested in priority order: cb_HaiPhuong gives 1, else cb_PhuongX
            ' gives 2, else cb_PhuongY gives 3, else 0. A Nothing IsChecked counts as false, so
            ' with only cb_PhuongX checked the value is 2.
            sys_ChenThep.SL_A = If(cb_HaiPhuong.IsChecked, 1, If(cb_PhuongX.IsChecked, 2, If(cb_PhuongY.IsChecked, 3, 0)))
            sys_ChenThep.SLX = ToDouble(cob_SLX.Text, 0)
            sys_ChenThep.SLY = ToDouble(cob_SLY.Text, 0)
            sys_ChenThep.A = ToDouble(txt_A.Text, 0)
            sys_ChenThep.SoLe = If(cb_SoLe.IsChecked, 1, 0)
            sys_ChenThep.CoDai = If(cb_CoDai.IsChecked, 1, 0)
            '------------------------
            sys_ChenThep.LoaiDai = cob_LoaiDai.SelectedIndex
            sys_ChenThep.KHDai = txt_KHDai.Text
            sys_ChenThep.DK_Dai = ToDouble(cob_DK_Dai.Text, 0)
            sys_ChenThep.a_Dai = CStr(ToDouble(txt_a_Dai.Text, 0))
            sys_ChenThep.bv = ToDouble(txt_bv.Text, 0)
            sys_ChenThep.MocThep = ToDouble(txt_MocThep.Text, 0)
            '-------------------------------
            Dim dwg As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            dwg.SendStringToExecute("CDD_VALLAVAN ", True, False, False)
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same field copy as btn_VeThep_Click and differs only in the queued command,
    ''' KHT_VALLAVAN. A field added to one drawing handler must also be added to the others for
    ''' every command to see the same values.
    ''' </summary>
    Private Sub btn_VeGhiChu_Click(sender As Object, e As RoutedEventArgs)
        Using DOCKhoa As DocumentLock = EDs.DOC.LockDocument()
            Khoi_Tao_sxcad()
            sys_ChenThep.TenCK = txt_TenCK.Text
            sys_ChenThep.KHThep = txt_KHThep.Text
            sys_ChenThep.SLCK = ToDouble(txt_SLCK.Text, 0)
            sys_ChenThep.H = ToDouble(txt_H.Text, 0)
            sys_ChenThep.LoaiThep = cob_LoaiThep.SelectedIndex
            sys_ChenThep.DK = ToDouble(cob_DK.Text, 0)
            sys_ChenThep.SL_A = If(cb_HaiPhuong.IsChecked, 1, If(cb_PhuongX.IsChecked, 2, If(cb_PhuongY.IsChecked, 3, 0)))
            sys_ChenThep.SLX = ToDouble(cob_SLX.Text, 0)
            sys_ChenThep.SLY = ToDouble(cob_SLY.Text, 0)
            sys_ChenThep.A = ToDouble(txt_A.Text, 0)
            sys_ChenThep.SoLe = If(cb_SoLe.IsChecked, 1, 0)
            sys_ChenThep.CoDai = If(cb_CoDai.IsChecked, 1, 0)
            '------------------------
            sys_ChenThep.LoaiDai = cob_LoaiDai.SelectedIndex
            sys_ChenThep.KHDai = txt_KHDai.Text
            sys_ChenThep.DK_Dai = ToDouble(cob_DK_Dai.Text, 0)
            sys_ChenThep.a_Dai = CStr(ToDouble(txt_a_Dai.Text, 0))
            sys_ChenThep.bv = ToDouble(txt_bv.Text, 0)
            sys_ChenThep.MocThep = ToDouble(txt_MocThep.Text, 0)
            '-------------------------------
            Dim dwg As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            dwg.SendStringToExecute("KHT_VALLAVAN ", True, False, False)
        End Using
    End Sub

    ''' <summary>
    ''' Also records cb_ChonBeTong in ChonBT_Thep as 1 or 0. The other two drawing handlers never
    ''' write that field, so it keeps whatever value was last set.
    ''' </summary>
    Private Sub btn_VeDaiVuong_Click(sender As Object, e As RoutedEventArgs)
        Using DOCKhoa As DocumentLock = EDs.DOC.LockDocument()
            Khoi_Tao_sxcad()
            sys_ChenThep.TenCK = txt_TenCK.Text
            sys_ChenThep.KHThep = txt_KHThep.Text
            sys_ChenThep.SLCK = ToDouble(txt_SLCK.Text, 0)
            sys_ChenThep.H = ToDouble(txt_H.Text, 0)
            sys_ChenThep.LoaiThep = cob_LoaiThep.SelectedIndex
            sys_ChenThep.DK = ToDouble(cob_DK.Text, 0)
            sys_ChenThep.SL_A = If(cb_HaiPhuong.IsChecked, 1, If(cb_PhuongX.IsChecked, 2, If(cb_PhuongY.IsChecked, 3, 0)))
            sys_ChenThep.SLX = ToDouble(cob_SLX.Text, 0)
            sys_ChenThep.SLY = ToDouble(cob_SLY.Text, 0)
            sys_ChenThep.A = ToDouble(txt_A.Text, 0)
            sys_ChenThep.SoLe = If(cb_SoLe.IsChecked, 1, 0)
            sys_ChenThep.CoDai = If(cb_CoDai.IsChecked, 1, 0)
            '------------------------
            sys_ChenThep.LoaiDai = cob_LoaiDai.SelectedIndex
            sys_ChenThep.KHDai = txt_KHDai.Text
            sys_ChenThep.DK_Dai = ToDouble(cob_DK_Dai.Text, 0)
            ' Unlike the other two drawing buttons, this passes the tie spacing text unchanged
            ' instead of parsing it to a number first, so text that does not parse still reaches
            ' CTD_VALLAVAN as typed.
            sys_ChenThep.a_Dai = txt_a_Dai.Text
            sys_ChenThep.bv = ToDouble(txt_bv.Text, 0)
            sys_ChenThep.MocThep = ToDouble(txt_MocThep.Text, 0)
            sys_ChenThep.ChonBT_Thep = If(cb_ChonBeTong.IsChecked, 1, 0)
            '-------------------------------
            Dim dwg As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            dwg.SendStringToExecute("CTD_VALLAVAN ", True, False, False)
        End Using
    End Sub

    ''' <summary>
    ''' Queues XTK_SXCAD without taking a lock or writing sys_ChenThep, so nothing typed in this
    ''' form affects it.
    ''' </summary>
    Private Sub btn_ThongKeThep_Click(sender As Object, e As RoutedEventArgs)
        Dim dwg As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        dwg.SendStringToExecute("XTK_SXCAD ", True, False, False)
    End Sub

    ''' <summary>
    ''' The drawing handlers store SelectedIndex, so the order of entries here fixes the codes:
    ''' cob_LoaiThep yields 0 to 2 and cob_LoaiDai yields 0 to 4. The numeric lists are read back
    ''' through each control's Text, so a typed value outside a list is still passed on.
    ''' </summary>
    Public Sub AddCOB()
        txt_SLCK.ItemsSource = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10,
                                                          11, 12, 13, 14, 15, 16, 17, 18, 19, 20}
        cob_DK.ItemsSource = New List(Of Integer) From {6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 30}
        cob_DK_Dai.ItemsSource = New List(Of Integer) From {6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 30}
        cob_LoaiThep.ItemsSource = New List(Of String) From {"Thép thẳng", "Thép hai đầu móc", "Thép 1 đầu móc"}
        cob_SLX.ItemsSource = New List(Of Integer) From {2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20}
        cob_SLY.ItemsSource = New List(Of Integer) From {2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20}
        cob_LoaiDai.ItemsSource = New List(Of String) From {"Đai vuông", "Đai móc", "Thép thẳng", "Thép hai đầu móc", "Thép 1 đầu móc"}
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        AnHien()
    End Sub

    ''' <summary>
    ''' Only cb_HaiPhuong controls the layout. When it is checked, the X and Y count pickers are
    ''' shown and txt_A is hidden. When it is unchecked, the reverse happens. cb_PhuongX and
    ''' cb_PhuongY have no effect on visibility here.
    ''' </summary>
    Private Sub AnHien()
        If cb_HaiPhuong.IsChecked Then
            Label2.Visibility = Visibility.Visible
            cob_SLX.Visibility = Visibility.Visible
            Label3.Visibility = Visibility.Visible
            cob_SLY.Visibility = Visibility.Visible
            Label6.Visibility = Visibility.Collapsed
            txt_A.Visibility = Visibility.Collapsed
        Else
            Label2.Visibility = Visibility.Collapsed
            cob_SLX.Visibility = Visibility.Collapsed
            Label3.Visibility = Visibility.Collapsed
            cob_SLY.Visibility = Visibility.Collapsed
            Label6.Visibility = Visibility.Visible
            txt_A.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Parses a plain number, or evaluates a single division as Ceiling(a/b)+1. For example,
    ''' 1000/150 gives 6.67, which rounds up to 7, plus 1 gives 8. The result is 0 for more than one
    ''' slash, a zero denominator, an unparsable part, or text that is not a number.
    ''' </summary>
    Public Shared Function XuLyGiaTri(ByVal input As String) As Double
        ' Loại bỏ khoảng trắng đầu và cuối
        input = input.Trim()

        ' Kiểm tra và xử lý trường hợp nhập phép tính
        If input.Contains("/") Then
            Dim parts As String() = input.Split(New Char() {"/"c})
            If parts.Length = 2 Then
                Dim numerator As Double
                Dim denominator As Double
                If Double.TryParse(parts(0), numerator) AndAlso Double.TryParse(parts(1), denominator) AndAlso denominator <> 0 Then
                    ' The 1 is added after rounding up, so an exact division still gains one: 10/2
                    ' yields 6, not 5.
                    Return Math.Ceiling(numerator / denominator) + 1
                End If
            End If
        Else
            ' Trường hợp nhập số nguyên
            Dim value As Double
            If Double.TryParse(input, value) Then
                Return value
            End If
        End If

        ' Trả về giá trị mặc định nếu không hợp lệ
        Return 0
    End Function

End Class
