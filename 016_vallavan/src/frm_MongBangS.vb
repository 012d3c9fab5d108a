Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Xml.Serialization
Imports TrucHelper

Public Class frm_MongBangS

    '==========================================================
    ' 1. HÀM THÊM TRỤC VÀO LISTVIEW
    '==========================================================
    Public Shared Sub THEM_TRUC_LV(ByVal Liv_MB As ListView,
                            ByVal txt_RongXcc As TextBox,
                            ByVal txt_MepTraiDenTim As TextBox,
                            ByVal txt_RongYcc As TextBox,
                            ByVal txt_CaoHcc As TextBox,
                            ByVal txt_L_phu As TextBox,
                            ByVal lib_cc As ListBox)

        Dim idx As Integer = Liv_MB.Items.Count + 1

        ' --- Bước 1: Cập nhật giao diện ListView (Thêm dòng mới) ---
        If Liv_MB.Items.Count = 0 Then
            ' The first row is the origin, with span 0 and coordinate 0.
            Dim ls10 As New ListViewItem(CStr(Liv_MB.Items.Count + 1))
            ls10.SubItems.Add(CStr(0))
            ls10.SubItems.Add(CStr(0))
            ls10.SubItems.Add(txt_RongXcc.Text)
            ls10.SubItems.Add(txt_MepTraiDenTim.Text)
            ls10.SubItems.Add(txt_RongYcc.Text)
            ls10.SubItems.Add(txt_CaoHcc.Text)
            Liv_MB.Items.Add(ls10)
        Else
            ' --- Xử lý dòng (Nhập nhịp mới) ---
            If IsNumeric(txt_L_phu.Text) Then
                Dim ls10 As New ListViewItem(CStr(Liv_MB.Items.Count + 1))
                ls10.SubItems.Add(txt_L_phu.Text)

                ' Tính tọa độ tích lũy
                Dim tg As Integer = 0
                ' The running coordinate is the sum of every listed span plus the new one. With
                ' spans 0, 3000 and 4500, a new span of 6000 is placed at 13500.
                For t = 0 To Liv_MB.Items.Count - 1
                    tg += Val(Liv_MB.Items(t).SubItems(1).Text)
                Next
                tg += Val(txt_L_phu.Text)

                ls10.SubItems.Add(CStr(tg))
                ls10.SubItems.Add(txt_RongXcc.Text)
                ls10.SubItems.Add(txt_MepTraiDenTim.Text)
                ls10.SubItems.Add(txt_RongYcc.Text)
                ls10.SubItems.Add(txt_CaoHcc.Text)
                Liv_MB.Items.Add(ls10)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Recomputes the number and running coordinate of every row from i down, in order, because
    ''' each coordinate adds the row's span to the previous row's already updated coordinate. With
    ''' spans 0, 3000 and 4500 the coordinates become 0, 3000 and 7500. Rows above i are taken as
    ''' already correct, and any span text that Decimal.Parse cannot read throws.
    ''' </summary>
    Public Shared Sub UpdateRowIndex(ByVal Liv_MB As ListView, ByVal i As Integer)
        ' --- Bước 2: Cập nhật lại tọa độ và STT cho toàn bộ ListView ---
        For j As Integer = i To Liv_MB.Items.Count - 1
            Dim x1 As Decimal = Decimal.Parse(Liv_MB.Items(j).SubItems(1).Text)
            Dim x2 As Decimal = 0.0
            If j > 0 Then
                x2 = Decimal.Parse(Liv_MB.Items(j - 1).SubItems(2).Text)
            End If
            Liv_MB.Items(j).SubItems(0).Text = CStr(j + 1)
            Liv_MB.Items(j).SubItems(2).Text = Decimal.Add(x1, x2)
        Next


    End Sub

    Public Shared Sub EditLV(ByVal Liv_MB As ListView,
                           ByVal txt_RongXcc As TextBox,
                           ByVal txt_MepTraiDenTim As TextBox,
                           ByVal txt_RongYcc As TextBox,
                           ByVal txt_CaoHcc As TextBox,
                           ByVal txt_L_phu As TextBox,
                           ByVal txt_TrucMB As TextBox,
                            ByVal TenCK As String)

        ' A span that is not a number is refused before the row changes. Any other exception
        ' ends the edit with a message, so the stored list is then not rebuilt.
        Try
            ' Kiểm tra xem có dòng nào đang được chọn không
            If Liv_MB.FocusedItem Is Nothing Then
                MessageBox.Show("Vui lòng chọn một dòng để sửa.")
                Exit Sub
            End If


            Dim nhip As Decimal
            If Not Decimal.TryParse(txt_L_phu.Text.Trim(), nhip) Then
                MessageBox.Show("Chiều dài nhịp không hợp lệ.")
                Exit Sub
            End If

            Dim index As Integer = Liv_MB.FocusedItem.Index
            ' --- Bước 1: Cập nhật các giá trị trong ListView's Item đang chọn ---
            Dim item = Liv_MB.Items(index)
            item.SubItems(0).Text = txt_TrucMB.Text.Trim() ' Trực
            item.SubItems(1).Text = txt_L_phu.Text.Trim()    ' Chiều dài
            item.SubItems(3).Text = txt_RongXcc.Text.Trim()  ' R X CC Cột
            item.SubItems(4).Text = txt_MepTraiDenTim.Text.Trim() ' Mép Tr/Ph
            item.SubItems(5).Text = txt_RongYcc.Text.Trim() ' R Y CC Cột
            item.SubItems(6).Text = txt_CaoHcc.Text.Trim() ' Cao CC Cột

            ' --- Bước 2: Cập nhật lại toàn bộ ListView (STT và Tọa độ tích lũy) ---
            UpdateRowIndex(Liv_MB, index)

            ' --- Bước 3: Đồng bộ hóa List<DanhSachInfo> bên trong ---
            Dim itemCK = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = TenCK)
            ' When no stored entry has this name, the list keeps the edit but nothing is stored.
            If itemCK Is Nothing Then Exit Sub

            ' The stored spans are rebuilt from every row, so their order and numbers always match
            ' the list. Val turns text it cannot read into 0.
            ' Lặp lại qua tất cả các item trong ListView đã được cập nhật và thêm lại vào List một cách nhất quán
            Dim dsMoi As List(Of DanhSachInfo) = ChuyenListViewThanhDanhSach(Liv_MB)

            itemCK.DanhSachTruc.Clear() ' Xóa tất cả các item cũ
            itemCK.DanhSachTruc.AddRange(dsMoi)

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub


    '==========================================================
    ' HÀM XÓA DÒNG (Workflow: Selected Item -> ListView -> Re-index)
    '==========================================================
    Public Shared Sub DeleteLV(ByVal Liv_MB As ListView, ByVal TenCK As String)

        Try
            If Liv_MB.Items.Count = 0 Then
                MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.ApplicationModal, "Thông báo!")
                Exit Sub
            End If

            If Liv_MB.SelectedItems.Count <= 0 Then
                MsgBox("Chọn nhịp cần xóa.", MsgBoxStyle.ApplicationModal, "Thông báo")
                Exit Sub
            End If

            ' Only the first selected row is removed. If it was the last row, index equals the new
            ' count and no row is renumbered. If it was the first row, the next row becomes first
            ' and its coordinate equals its own span.
            Dim index As Integer = Liv_MB.SelectedIndices(0)
            Liv_MB.Items.RemoveAt(index)

            ' --- Bước 2: Cập nhật lại ListView ---
            UpdateRowIndex(Liv_MB, index)

            ' --- Bước 3: Đồng bộ hóa List<DanhSachInfo> bên trong ---
            Dim itemCK = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = TenCK)
            If itemCK Is Nothing Then Exit Sub

            ' Lặp lại qua tất cả các item trong ListView đã được cập nhật và thêm lại vào List một cách nhất quán
            Dim dsMoi As List(Of DanhSachInfo) = ChuyenListViewThanhDanhSach(Liv_MB)

            itemCK.DanhSachTruc.Clear() ' Xóa tất cả các item cũ
            itemCK.DanhSachTruc.AddRange(dsMoi)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Thông báo!")
        End Try
    End Sub


    Public Shared Sub THEM_TRUC_CAD_LV _
        (ByVal Liv_MB As ListView,
                     ByVal txt_RongXcc As TextBox,
                                ByVal txt_MepTraiDenTim As TextBox,
                                ByVal txt_RongYcc As TextBox,
                                ByVal txt_CaoHcc As TextBox,
                                ByVal txt_L_phu As TextBox, ByVal isXDirection As Boolean)

        Dim List_Point As New ArrayList

        ' Reset here so a value left from an earlier command does not end this one.
        SYS_GET_OUT = False
        Dim vMsg As String
        vMsg = If(isXDirection, "Chọn các điểm trục theo phương X: ", "Chọn các điểm trục theo phương Y: ")
        List_Point = Get_Point_Array(vMsg)

        If SYS_GET_OUT = True Then Exit Sub

        ' The count is checked before duplicates are dropped, so fewer than two distinct axes may
        ' remain. Relist_Axis_LV then adds nothing.
        If List_Point.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", 64, "Thông báo!")
            Exit Sub
        End If

        'Xủ lý đưa trục vào mảng
        Beam_DIM_Axis_Num = 0

        ' Picked points are rounded to whole units, and a point whose rounded coordinate is
        ' already stored is skipped. With X picks of 6000.2, 0.4 and 6000.4, the axes become 6000
        ' and 0. The list is 1-based and index 0 is unused.
        For II = 1 To List_Point.Count
            Dim tGet As Point3d = List_Point(II - 1)
            Dim tDir As Decimal = If(isXDirection, Math.Round(tGet.X), Math.Round(tGet.Y))

            Dim tCheck As Boolean = False
            For JJ = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(JJ) = tDir Then
                    tCheck = True
                    Exit For
                End If
            Next

            If tCheck = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = tDir
            End If
        Next II

        'Gán lại vùng dữ liệu liên quan đến nó
        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        Call Sap_Xep_Lai_Truc_Theo_Toa_Do()
        Call Relist_Axis_LV _
            (Liv_MB,
             txt_RongXcc,
             txt_MepTraiDenTim,
             txt_RongYcc,
             txt_CaoHcc,
             txt_L_phu)

    End Sub

    ''' <summary>
    ''' Sorts the 1-based axis list in ascending order, so picking from right to left still gives
    ''' rising coordinates and positive spans.
    ''' </summary>
    Public Shared Sub Sap_Xep_Lai_Truc_Theo_Toa_Do()
        ' Sắp xếp lại vì nếu chọn ngược trích access sẽ xếp ngược lại lên vẽ ngược lại
        For I = 1 To Beam_DIM_Axis_Num - 1
            For J = I + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(I) > Beam_DIM_Axis_List(J) Then
                    Call Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(I), Beam_DIM_Axis_List(J))
                End If
            Next J
        Next I
    End Sub


    Public Shared Sub Relist_Axis_LV(ByVal Liv_MB As ListView,
                            ByVal txt_RongXcc As TextBox,
                                ByVal txt_MepTraiDenTim As TextBox,
                                ByVal txt_RongYcc As TextBox,
                                ByVal txt_CaoHcc As TextBox,
                                ByVal txt_L_phu As TextBox)

        If Beam_DIM_Axis_Num < 2 Then Exit Sub

        With Liv_MB

            ' On an empty list the origin row is added first, with the column sizes. Picked spans
            ' are then appended.
            If Liv_MB.Items.Count = 0 Then
                Dim ls10 As New ListViewItem(CStr(Liv_MB.Items.Count + 1))
                ls10.SubItems.Add(CStr(0))
                ls10.SubItems.Add(CStr(0))
                ls10.SubItems.Add(txt_RongXcc.Text)
                ls10.SubItems.Add(txt_MepTraiDenTim.Text)
                ls10.SubItems.Add(txt_RongYcc.Text)
                ls10.SubItems.Add(txt_CaoHcc.Text)
                Liv_MB.Items.Add(ls10)
            End If
                ' Spans come from the gaps between sorted axes, truncated by Int, and coordinates
                ' continue from the spans already listed. With axes 0, 3000 and 7500 after rows
                ' whose spans total 5000, the rows get span 3000 at 8000 and span 4500 at 12500.
                For II = 1 To Beam_DIM_Axis_Num - 1
                    Dim L1 As Decimal = Beam_DIM_Axis_List(II)
                    Dim L2 As Decimal = Beam_DIM_Axis_List(II + 1)
                    Dim L3 As Decimal = Int(L2 - L1)
                    Dim ls10 As New ListViewItem(CStr(Liv_MB.Items.Count + 1))

                    'Xét kích thước nên số dđể ghi chiều dài
                    ls10.SubItems.Add(CStr(L3))

                    'Xét đến tọa đ
                    Dim tg As Integer = 0
                    For I = 0 To Liv_MB.Items.Count - 1
                        ' This sum includes rows added earlier in this loop, which chains the
                        ' coordinates. Every row's span text must convert to a number or this line
                        ' throws.
                        tg += Liv_MB.Items(I).SubItems(1).Text
                    Next I

                    tg += L3
                    ls10.SubItems.Add(CStr(tg))

                    ls10.SubItems.Add(txt_RongXcc.Text)
                    ls10.SubItems.Add(txt_MepTraiDenTim.Text)
                    ls10.SubItems.Add(txt_RongYcc.Text)
                    ls10.SubItems.Add(txt_CaoHcc.Text)

                    Liv_MB.Items.Add(ls10)

                Next II

        End With

    End Sub


    Public Shared Function SerializeObjectToXmlString(ByVal obj As Object) As String
        ' A null obj throws here, because its runtime type decides the serializer.
        Dim xmlSerializer As New XmlSerializer(obj.GetType())
        Dim stringWriter As New StringWriter()
        xmlSerializer.Serialize(stringWriter, obj)
        Return stringWriter.ToString()
    End Function

    Public Shared Function DeserializeXmlStringToObject(Of T As Class)(ByVal xmlString As String) As T
        Dim xmlSerializer As New XmlSerializer(GetType(T))
        Using stringReader As New StringReader(xmlString)
            Try
                Return CType(xmlSerializer.Deserialize(stringReader), T)
            Catch ex As Exception
                ' Malformed XML gives Nothing instead of an exception, so callers must check the
                ' result.
                Return Nothing
            End Try
        End Using
    End Function
End Class
