' Keeps an axis table in Liv_MB. Each row holds a running number, the span from the previous axis
' (column 1), the cumulative axis coordinate (column 2), the column width (column 3) and the
' edge-to-centre value (column 4). Rows are added by hand through THEM_TRUC_X or THEM_TRUC_Y, or
' built from points picked in the drawing. Picked coordinates are rounded, de-duplicated into the
' shared 1-based Beam_DIM_Axis_List (counted by Beam_DIM_Axis_Num), sorted, and turned into span
' rows. Edits and deletions go through UpdateRowIndex so numbering and coordinates stay
' consistent, and most handlers end with SHOW_ANH to redraw the preview.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Windows.Forms.Clipboard
Imports System.Collections
Imports System.Math
Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_VAR
Imports sxcad.molFunc
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Private Sub btnThem_Click(sender As System.Object, e As System.EventArgs) Handles btnThem.Click
        ' Gọi Sub thêm nhịp.
        Call THEM_TRUC_X()
        Call SHOW_ANH()
    End Sub
    ''' <summary>
    ''' Applies the span, width and edge values from the text boxes to the focused row, which
    ''' Liv_MB_SelectedIndexChanged filled when the row was selected.
    ''' </summary>
    Private Sub btnSua_Click(sender As System.Object, e As System.EventArgs) Handles btnSua.Click
        'Sua kich thuoc cot
        If Liv_MB.FocusedItem Is Nothing Then Exit Sub
        Dim idx As Integer = Liv_MB.FocusedItem.Index
        Dim L_moi As Decimal
        ' Only the span is checked, because UpdateRowIndex parses column 1 as a Decimal; width and
        ' edge are stored as typed.
        If Not Decimal.TryParse(txt_L_phu.Text.Trim, L_moi) Then
            MsgBox("Khoảng cách nhịp phải là số.", vbOKOnly, "Thông báo!")
            Exit Sub
        End If

        Liv_MB.Items(idx).SubItems(1).Text = txt_L_phu.Text.Trim
        Liv_MB.Items(idx).SubItems(3).Text = txt_RongCotMB.Text.Trim
        Liv_MB.Items(idx).SubItems(4).Text = txt_MepTraiDenTim.Text.Trim
        ' Coordinates of this row and every later row depend on the edited span, so they are
        ' rebuilt from idx down.
        Call UpdateRowIndex(idx)
        Call SHOW_ANH()
    End Sub
    Private Sub btnXoa_Click(sender As System.Object, e As System.EventArgs) Handles btnXoa.Click
        Try
            If Liv_MB.Items.Count = 0 Then
                MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
            ElseIf Liv_MB.SelectedItems.Count <= 0 Then
                MsgBox("Chọn nhịp cần xóa.", vbOKOnly, "Thông báo")
            Else
                ' Only the first selected row is removed, even if several are selected.
                Dim Nhip_Xoa As Integer = Liv_MB.SelectedIndices(0)
                Liv_MB.Items.RemoveAt(Nhip_Xoa)
                ' Rows after the removed one have moved up to Nhip_Xoa, so they are renumbered and
                ' re-accumulated from there. If the last row was removed, the loop does nothing.
                Call UpdateRowIndex(Nhip_Xoa)
                Call SHOW_ANH()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Sub
    ''' <summary>
    ''' Removes rows from the end backwards so indices of rows not yet removed stay valid; the
    ''' preview is not redrawn here.
    ''' </summary>
    Private Sub btn_del_all_Click(sender As System.Object, e As System.EventArgs) Handles btn_del_all.Click
        Try
            For ii As Integer = Liv_MB.Items.Count - 1 To 0 Step -1
                Liv_MB.Items.RemoveAt(ii)
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Private Sub btn_Get_data_Click(sender As System.Object, e As System.EventArgs) Handles btn_Get_data.Click
        ' When the table is empty this adds the origin row, so Relist_Axis_X takes its append
        ' branch.
        If Liv_MB.Items.Count = 0 Then Call THEM_TRUC_X()
        Dim Point_Arr As New ArrayList
        ' The form is hidden so the user can pick in the drawing, and it is shown again on every
        ' path at the end. SYS_GET_OUT is reset first so a stale value from an earlier pick is not
        ' read.
        SYS_GET_OUT = False : Me.Hide()
        Point_Arr = Get_Point_Array("Chọn các điểm là các trục: ")
        ' When SYS_GET_OUT is set after picking, nothing is changed.
        If SYS_GET_OUT Then
        ElseIf Point_Arr.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", vbInformation, "Thông báo!")
        Else
            ' The shared axis list is rebuilt from scratch on each pick; index 0 is never used.
            Beam_DIM_Axis_Num = 0
            For ii As Integer = 1 To Point_Arr.Count
                Dim Sigma_Point As Point3d = Point_Arr(ii - 1)
                ' X is rounded to a whole unit before the duplicate check, so points that round
                ' alike count once. Example: picks at X 1000.4, 0, 6000.6 and 1000 give 1000, 0,
                ' 6001, and the second 1000 is skipped.
                Dim X_coord As Decimal = Math.Round(Sigma_Point.X)
                Dim Is_Equal As Boolean = False
                'check trung lap
                For jj As Integer = 1 To Beam_DIM_Axis_Num
                    If Beam_DIM_Axis_List(jj) = X_coord Then : Is_Equal = True : Exit For : End If
                Next
                If Is_Equal = False Then
                    Beam_DIM_Axis_Num += 1 : ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = X_coord
                End If
            Next
            ' Beam_DIM_SUP_List is resized to match the new axis count, and its old contents are
            ' discarded.
            ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
            Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
            ' Continuing the example, sorting gives 0, 1000, 6001, so rows with spans 1000 and
            ' 5001 are appended after the existing rows.
            Call Relist_Axis_X()
        End If
        Me.Show()
    End Sub
    ''' <summary>
    ''' Appends one axis row. An empty table gets the origin row (span 0, coordinate 0). Otherwise a
    ''' row is added only when txt_L_phu is numeric; a non-numeric span adds nothing and shows no
    ''' message.
    ''' </summary>
    Public Sub THEM_TRUC_X()
        txt_TrucMB.Enabled = False

        If Liv_MB.Items.Count = 0 Then
            Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
            lvt.SubItems.Add(0)
            lvt.SubItems.Add(0)
            lvt.SubItems.Add(txt_RongCotMB.Text)
            lvt.SubItems.Add(txt_MepTraiDenTim.Text)
            Liv_MB.Items.Add(lvt)

        ElseIf IsNumeric(txt_L_phu.Text) Then
            Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
            lvt.SubItems.Add(txt_L_phu.Text)
            ' The new coordinate is the sum of every existing span plus the new one, so it is
            ' correct only if column 1 of all rows is numeric. Example: spans 0, 3000 and 4500
            ' plus 3600 give 11100. The Integer total rounds fractional spans.
            Dim tong_click As Integer = 0
            For kk As Integer = 0 To Liv_MB.Items.Count - 1
                tong_click = tong_click + (Liv_MB.Items(kk).SubItems(1).Text)
            Next
            tong_click = tong_click + txt_L_phu.Text
            lvt.SubItems.Add(tong_click)
            lvt.SubItems.Add(txt_RongCotMB.Text)
            lvt.SubItems.Add(txt_MepTraiDenTim.Text)
            Liv_MB.Items.Add(lvt)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as btn_Get_data but using Y coordinates. THEM_TRUC_Y is called even when the table
    ''' already has rows, so a non-empty table with a numeric span box gets one extra row before
    ''' picking starts.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Call THEM_TRUC_Y()
        Dim Point_Arr As New ArrayList
        SYS_GET_OUT = False : Me.Hide()
        Point_Arr = Get_Point_Array("Chọn các điểm là các trục: ")
        If SYS_GET_OUT Then
        ElseIf Point_Arr.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", vbInformation, "Thông báo!")
        Else
            Beam_DIM_Axis_Num = 0
            For ii As Integer = 1 To Point_Arr.Count
                Dim Sigma_Point As Point3d = Point_Arr(ii - 1)
                Dim Y_coord As Decimal = Math.Round(Sigma_Point.Y)
                Dim Is_Equal As Boolean = False
                'check trung lap
                For jj As Integer = 1 To Beam_DIM_Axis_Num
                    If Beam_DIM_Axis_List(jj) = Y_coord Then : Is_Equal = True : Exit For : End If
                Next
                If Is_Equal = False Then
                    Beam_DIM_Axis_Num += 1 : ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = Y_coord
                End If
            Next
            ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
            Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
            Call Relist_Axis_Y()
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' Same row-adding logic as THEM_TRUC_X.
    ''' </summary>
    Public Sub THEM_TRUC_Y()
        txt_TrucMB.Enabled = False
        If Liv_MB.Items.Count = 0 Then
            Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
            lvt.SubItems.Add(0)
            lvt.SubItems.Add(0)
            lvt.SubItems.Add(txt_RongCotMB.Text)
            lvt.SubItems.Add(txt_MepTraiDenTim.Text)
            Liv_MB.Items.Add(lvt)

        ElseIf IsNumeric(txt_L_phu.Text) Then
            Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
            lvt.SubItems.Add(txt_L_phu.Text)
            Dim tong_click As Integer = 0
            For kk As Integer = 0 To Liv_MB.Items.Count - 1
                tong_click = tong_click + (Liv_MB.Items(kk).SubItems(1).Text)
            Next
            tong_click = tong_click + txt_L_phu.Text
            lvt.SubItems.Add(tong_click)
            lvt.SubItems.Add(txt_RongCotMB.Text)
            lvt.SubItems.Add(txt_MepTraiDenTim.Text)
            Liv_MB.Items.Add(lvt)
        End If
    End Sub

    ''' <summary>
    ''' Appends one row per gap between consecutive sorted axes, so N distinct axes give N-1 rows.
    ''' It assumes Section_Sap_Xep_Lai_Truc_Theo_Toa_Do has already ordered Beam_DIM_Axis_List.
    ''' </summary>
    Private Sub Relist_Axis_Y()
        With Liv_MB
            ' In this branch the row gets only number, span and coordinate; width and edge columns
            ' are not added.
            If Liv_MB.Items.Count = 0 Then
                Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
                lvt.SubItems.Add(0)
                lvt.SubItems.Add(0)
                Liv_MB.Items.Add(lvt)
            Else
                For ii As Integer = 1 To Beam_DIM_Axis_Num - 1
                    Dim Y_1 As Decimal = Beam_DIM_Axis_List(ii)
                    Dim Y_2 As Decimal = Beam_DIM_Axis_List(ii + 1)
                    ' Both values were rounded when picked, so Int leaves the difference
                    ' unchanged.
                    Dim L_nhap As Decimal = Int(Y_2 - Y_1)

                    Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
                    lvt.SubItems.Add(L_nhap)
                    ' result starts at zero and adds the numeric value of each existing span. Here
                    ' "+" between an Integer and the cell text adds numbers rather than joining
                    ' strings.
                    Dim result, kk As Integer
                    result = Nothing
                    For kk = 0 To Liv_MB.Items.Count - 1
                        result = result + Liv_MB.Items(kk).SubItems(1).Text
                    Next
                    result = result + L_nhap
                    lvt.SubItems.Add(result)
                    lvt.SubItems.Add(txt_RongCotMB.Text)
                    lvt.SubItems.Add(txt_MepTraiDenTim.Text)
                    Liv_MB.Items.Add(lvt)
                Next
            End If

        End With
        Call SHOW_ANH()
    End Sub

    ''' <summary>
    ''' For each row from i on, the row number becomes ii + 1 and the coordinate becomes its span
    ''' plus the previous row's coordinate. Rows must be processed in order because each one reads
    ''' the coordinate just written above it. Example: spans 0, 3500, 4000 give 0, 3500, 7500.
    ''' </summary>
    Private Sub UpdateRowIndex(ByVal i As Integer)
        ' Sua khoang cach giữa các nhịp.
        For ii As Integer = i To (Liv_MB.Items.Count - 1)
            Dim a, b As Decimal
            a = Decimal.Parse(Liv_MB.Items(ii).SubItems(1).Text)
            b = Nothing
            ' The first row has no predecessor, so b stays 0 and its coordinate equals its own
            ' span.
            If ii > 0 Then
                b = Decimal.Parse(Liv_MB.Items(ii - 1).SubItems(2).Text)
            End If
            ' Tinh toa do truc.
            Liv_MB.Items(ii).SubItems(0).Text = ii + 1
            Liv_MB.Items(ii).SubItems(2).Text = a + b
        Next
    End Sub

    ''' <summary>
    ''' Exchange-style ascending ordering over indices 1 to Beam_DIM_Axis_Num. Each position is
    ''' compared with every later one, and out-of-order pairs are passed to Trao_Doi_Gia_Tri. With
    ''' fewer than two axes the outer loop does not run.
    ''' </summary>
    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        For ii As Integer = 1 To Beam_DIM_Axis_Num - 1
            'Sap xep tu be den lon
            For jj As Integer = ii + 1 To Beam_DIM_Axis_Num
                'Neu vi tri phan tu (i) lon hon sau neu no duoc sap xep lai
                If Beam_DIM_Axis_List(ii) > Beam_DIM_Axis_List(jj) Then
                    Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(ii), Beam_DIM_Axis_List(jj))
                End If
            Next jj
        Next ii
    End Sub

    ''' <summary>
    ''' Same as Relist_Axis_Y for X axes. New rows are appended after the current rows, and their
    ''' coordinates continue from the sum of the spans already in the table.
    ''' </summary>
    Private Sub Relist_Axis_X()
        With Liv_MB
            If Liv_MB.Items.Count = 0 Then
                Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
                lvt.SubItems.Add(0)
                lvt.SubItems.Add(0)
                Liv_MB.Items.Add(lvt)
            Else
                For ii As Integer = 1 To Beam_DIM_Axis_Num - 1
                    Dim aa1 As Decimal = Beam_DIM_Axis_List(ii)
                    Dim aa2 As Decimal = Beam_DIM_Axis_List(ii + 1)
                    Dim L_nhap As Decimal = Int(aa2 - aa1)
                    Dim lvt As New ListViewItem(Liv_MB.Items.Count + 1)
                    lvt.SubItems.Add(L_nhap)
                    Dim result, kk As Integer
                    result = Nothing
                    For kk = 0 To Liv_MB.Items.Count - 1
                        result = result + Liv_MB.Items(kk).SubItems(1).Text
                    Next
                    result = result + L_nhap
                    lvt.SubItems.Add(result)
                    lvt.SubItems.Add(txt_RongCotMB.Text)
                    lvt.SubItems.Add(txt_MepTraiDenTim.Text)
                    Liv_MB.Items.Add(lvt)
                Next
            End If
        End With
        Call SHOW_ANH()
    End Sub

    ''' <summary>
    ''' Loads the focused row's span, width and edge into the text boxes, so btnSua and THEM_TRUC_X
    ''' work from those values. Columns 3 and 4 must exist on the row being read.
    ''' </summary>
    Private Sub Liv_MB_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Liv_MB.SelectedIndexChanged
        Dim lv As ListView = CType(sender, ListView)
        If lv.FocusedItem Is Nothing Then Exit Sub
        Dim idx As Integer = lv.FocusedItem.Index

        If idx >= 0 Then
            txt_L_phu.Text = lv.Items(idx).SubItems(1).Text
            txt_RongCotMB.Text = lv.Items(idx).SubItems(3).Text
            txt_MepTraiDenTim.Text = lv.Items(idx).SubItems(4).Text
        End If

    End Sub
End Class
