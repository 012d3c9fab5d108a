' Event handlers of the foundation form keep the shared list SYS_LIST_MOD in step with the list
' box lib_list and the input text boxes. Adding and editing read a name plus 27 decimal values
' from the boxes into a mod1, and selecting a name writes that object's values back into the
' boxes. Names link list-box items to objects, so each lookup walks SYS_LIST_MOD and takes the
' first match, and each change ends by rebuilding the list box. Saving writes one text line per
' foundation from TongHopDuLieu, and opening reads such lines back as $-separated fields. The
' estimate grid Data123 can be exported or copied to the clipboard as tab-separated text.
Imports System.IO
Imports System.Linq
Imports Newtonsoft.Json
Imports System.Management
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.DataTable
Imports System.Windows.Forms
Imports vallavan.DuToan
Imports vallavan.DuToan.NoiSuyTheoBang
Imports vallavan.Mat_Bang_Dam
Imports vallavan.mang_group
Imports GeometryGym.Ifc
Imports vallavan.mdl_dung_chung_du_toan
Imports vallavan.mdl_them_sua_xoa_MOD
Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Foundation matched by name in the delete handler; as a form field it keeps its value from
    ''' one selected item to the next and after the handler returns.
    ''' </summary>
    Dim _VMDTimThay As mod1

    Private Sub btn_xuat_excel_Click_1(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        ' Passes the estimate grid Data123 to the Excel export routine.
        Xuat_tl_excel_New251224(Data123)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn_IP_Khoi_luong.Click
        tong_hop_kl()
    End Sub
    Private Sub btn_copy_excel_Click_1(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        ' An empty grid ends the handler at once: the clipboard is left as it was and no message
        ' is shown.
        If Data123.Rows.Count = 0 Then Exit Sub

        Dim sb As New List(Of String)

        For Each row As DataGridViewRow In Data123.Rows
            Dim data As New List(Of String)

            For Each cell As DataGridViewCell In row.Cells
                ' A cell with no value becomes an empty string so later columns stay in place;
                ' cells 12, Nothing and "m3" give 12, tab, tab, m3.
                data.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next

            sb.Add(String.Join(vbTab, data))
        Next

        ' Rows are joined with a bare line feed and cells with tabs, a layout Excel splits into
        ' rows and columns on paste.
        Clipboard.SetText(String.Join(vbLf, sb))

        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        ' Checked before the dialog opens, so an empty list never asks for a file name.
        If SYS_LIST_MOD.Count = 0 Then
            MsgBox("Bạn cần thêm móng trước khi lưu.", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        ' Convert data into text lines
        Dim jsonData(SYS_LIST_MOD.Count - 1) As String
        ' Produces one string per foundation, in list order. The array is declared with Count - 1
        ' because VB array bounds are inclusive, so 3 foundations fill indices 0 to 2.
        For i As Integer = 0 To SYS_LIST_MOD.Count - 1
            Dim [mod] As mod1 = SYS_LIST_MOD(i)
            Dim jsonString As String = [mod].TongHopDuLieu()
            jsonData(i) = jsonString
        Next

        ' Save data to a file
        Try
            Dim saveFileDialog As New SaveFileDialog()
            saveFileDialog.Filter = "Móng đơn files (*.sxc)|*.sxc"
            ' Cancelling the dialog ends the handler with nothing written.
            If saveFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim filePath As String = saveFileDialog.FileName
            ' Each string becomes its own line, and the open handler reads one foundation per
            ' line.
            File.WriteAllLines(filePath, jsonData)
        Catch ex As System.Exception
            MsgBox("Lỗi!" & vbLf & ex.Message)
        End Try
    End Sub

    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Filter = "Móng đơn files (*.sxc)|*.sxc"
        openFileDialog.Multiselect = False

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            ' Open and parse file
            Dim filePath As String = openFileDialog.FileName
            ' Parsed foundations collect here first, so SYS_LIST_MOD is touched only after the
            ' whole file has been read.
            Dim danhSachMoi As New List(Of mod1)
            Try
                Dim jsonData As String() = File.ReadAllLines(filePath)

                For Each jsonLine As String In jsonData
                    ' Each line must split into at least 28 fields: the name, then 27 numbers in
                    ' the order the mod1 constructor takes them in the add handler.
                    Dim dataArray As String() = Mat_Bang_Dam.StringExtensions.Split(jsonLine, "$", StringSplitOptions.None)
                    ' Indexing past the last field, or CDec on text that is not a number, throws
                    ' and ends the read for the whole file.
                    Dim newMod As New mod1(dataArray(0), CDec(dataArray(1)), CDec(dataArray(2)), CDec(dataArray(3)),
                                            CDec(dataArray(4)), CDec(dataArray(5)), CDec(dataArray(6)),
                                            CDec(dataArray(7)), CDec(dataArray(8)), CDec(dataArray(9)),
                                            CDec(dataArray(10)), CDec(dataArray(11)), CDec(dataArray(12)),
                                            CDec(dataArray(13)), CDec(dataArray(14)), CDec(dataArray(15)),
                                            CDec(dataArray(16)), CDec(dataArray(17)), CDec(dataArray(18)),
                                            CDec(dataArray(19)), CDec(dataArray(20)), CDec(dataArray(21)),
                                            CDec(dataArray(22)), CDec(dataArray(23)), CDec(dataArray(24)),
                                            CDec(dataArray(25)), CDec(dataArray(26)), CDec(dataArray(27)))
                    ' KL_MOD runs on each object before it joins the list, the same step the add
                    ' handler takes.
                    newMod.KL_MOD()

                    danhSachMoi.Add(newMod)
                Next
            Catch ex As System.Exception
                ' Any failure discards every line parsed so far and leaves the current list as it
                ' was.
                MsgBox("Lỗi!" & vbLf & ex.Message)
                Exit Sub
            End Try

            ' Clear existing data
            mdl_them_sua_xoa_MOD.SYS_LIST_MOD.Clear()
            ' The old list is replaced only now that every line has parsed; names from the file
            ' are not checked for duplicates.
            For Each newMod As mod1 In danhSachMoi
                mdl_them_sua_xoa_MOD.SYS_LIST_MOD.Add(newMod)
            Next

            HienThiDanhSach_MOD()
        End If
    End Sub

    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_Them.Click
        ' Tạo một đối tượng mới của lớp 'mod1' và thêm vào SYS_LIST_MOD
        Dim ten As String = txtName_md.Text
        ' CDec converts using the current culture. A box it cannot read throws here, before any
        ' object exists, so the list stays unchanged.
        Dim mX1 As Decimal = CDec(txt_X1.Text)
        Dim mX2 As Decimal = CDec(txt_X2.Text)
        Dim mX3 As Decimal = CDec(txt_X3.Text)
        Dim mX4 As Decimal = CDec(txt_X4.Text)
        Dim mX5 As Decimal = CDec(txt_X5.Text)
        Dim mY1 As Decimal = CDec(txt_Y1.Text)
        Dim mY2 As Decimal = CDec(txt_Y2.Text)
        Dim mY3 As Decimal = CDec(txt_Y3.Text)
        Dim mHg As Decimal = CDec(txt_Hg.Text)
        Dim mHcom As Decimal = CDec(txt_Hcom.Text)
        Dim mHcm As Decimal = CDec(txt_Hcm.Text)
        Dim mHdm As Decimal = CDec(txt_Hdm.Text)
        Dim mbtl As Decimal = CDec(txt_btl.Text)
        Dim mSL_Cx3 As Decimal = CDec(txt_SL_Cx3.Text)
        Dim mSL_Cy3 As Decimal = CDec(txt_SL_Cy3.Text)
        Dim mDK_Thep3 As Decimal = CDec(txt_DK_Thep3.Text)
        Dim mDK_Thep4 As Decimal = CDec(txt_DK_Thep4.Text)
        Dim ma4 As Decimal = CDec(txt_a4.Text)
        Dim mSL_Cx5 As Decimal = CDec(txt_SL_Cx5.Text)
        Dim mSL_Cy5 As Decimal = CDec(txt_SL_Cy5.Text)
        Dim mDK_Thep5 As Decimal = CDec(txt_DK_Thep5.Text)
        Dim mDK_Thep6 As Decimal = CDec(txt_DK_Thep6.Text)
        Dim ma6 As Decimal = CDec(txt_a6.Text)
        Dim mFaX1 As Decimal = CDec(txt_FaX1.Text)
        Dim mA_X1 As Decimal = CDec(txt_a_X1.Text)
        Dim mFaY2 As Decimal = CDec(txt_FaY2.Text)
        Dim mA_Y2 As Decimal = CDec(txt_a_Y2.Text)

        ' Argument order must match the field order the open handler reads from each saved line.
        Dim mBM As New mod1(ten, mX1, mX2, mX3, mX4, mX5, mY1, mY2, mY3, mHg, mHcom, mHcm, mHdm, mbtl, mSL_Cx3, mSL_Cy3, mDK_Thep3, mDK_Thep4, ma4, mSL_Cx5, mSL_Cy5, mDK_Thep5, mDK_Thep6, ma6,
    mFaX1, mA_X1, mFaY2, mA_Y2)
        ' KL_MOD runs before the duplicate-name check, so it also runs on an object that is then
        ' refused.
        mBM.KL_MOD()
        If mBM Is Nothing Then
            Exit Sub
        End If

        ' Kiểm tra và thêm vào danhSachMong
        For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
            ' Names are the key used by the list box and by every lookup, so a second foundation
            ' with the same name is refused.
            If [mod].Ten_mod = ten Then

                MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
                ' Thoát khỏi hàm khi tìm thấy tên móng trùng lặp
            End If
        Next
        mdl_them_sua_xoa_MOD.SYS_LIST_MOD.Add(mBM)
        HienThiDanhSach_MOD()

    End Sub

    ''' <summary>
    ''' Rebuilds the list box from SYS_LIST_MOD in list order. Each entry is only the name string,
    ''' which the other handlers use to find the object again.
    ''' </summary>
    Sub HienThiDanhSach_MOD()
        ' Xóa danh sách hiện tại
        lib_list.Items.Clear()

        ' Thêm tên từng móng vào listbox
        For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
            lib_list.Items.Add([mod].Ten_mod)
        Next

    End Sub

    Private Sub btn_xoa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_xoa.Click
        ' Xóa móng được chọn trong listbox
        For Each item As String In lib_list.SelectedItems
            ' The inner loop exits before Remove runs, so SYS_LIST_MOD is not changed while it is
            ' being enumerated.
            For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
                If [mod].Ten_mod = item Then
                    _VMDTimThay = [mod]
                    Exit For
                End If
            Next
            If _VMDTimThay IsNot Nothing Then
                mdl_them_sua_xoa_MOD.SYS_LIST_MOD.Remove(_VMDTimThay)
            End If
        Next

        ' Cập nhật lại danh sách hiển thị
        HienThiDanhSach_MOD()
    End Sub

    Private Sub bt_delete_All_file_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_delete_All_file.Click
        ' Xóa tất cả móng
        Dim result As DialogResult = MessageBox.Show("Bạn có chắc chắn muốn xóa tất cả các móng?", "Xác nhận", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            mdl_them_sua_xoa_MOD.SYS_LIST_MOD.Clear()
            HienThiDanhSach_MOD()
        End If
    End Sub

    Private Sub btn_edit_file_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_edit_file.Click
        ' Lấy móng được chọn trong listbox
        Dim selectedItem As String = CStr(lib_list.SelectedItem)
        If selectedItem Is Nothing Then
            MessageBox.Show("Vui lòng chọn một móng để sửa.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Tìm móng trong SYS_LIST_MOD
        Dim selectedMod As mod1 = Nothing
        ' Takes the first foundation with the selected name; since names are kept unique, at most
        ' one can match.
        For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
            If [mod].Ten_mod = selectedItem Then
                selectedMod = [mod]
                Exit For
            End If
        Next

        ' Kiểm tra xem móng đã được tìm thấy chưa
        If selectedMod IsNot Nothing Then
            ' Names are the only key, so a name held by another foundation is refused here.
            For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
                If [mod] IsNot selectedMod AndAlso [mod].Ten_mod = txtName_md.Text Then
                    MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
            ' Every box is read once before any field changes. If a box holds text CDec cannot
            ' read, the exception stops here and the foundation keeps its old values.
            Dim kiemTra As Decimal() = {CDec(txt_X1.Text), CDec(txt_X2.Text), CDec(txt_X3.Text), CDec(txt_X4.Text),
                CDec(txt_X5.Text), CDec(txt_Y1.Text), CDec(txt_Y2.Text), CDec(txt_Y3.Text), CDec(txt_Hg.Text),
                CDec(txt_Hcom.Text), CDec(txt_Hcm.Text), CDec(txt_Hdm.Text), CDec(txt_btl.Text), CDec(txt_SL_Cx3.Text),
                CDec(txt_SL_Cy3.Text), CDec(txt_DK_Thep3.Text), CDec(txt_DK_Thep4.Text), CDec(txt_a4.Text),
                CDec(txt_SL_Cx5.Text), CDec(txt_SL_Cy5.Text), CDec(txt_DK_Thep5.Text), CDec(txt_DK_Thep6.Text),
                CDec(txt_a6.Text), CDec(txt_FaX1.Text), CDec(txt_a_X1.Text), CDec(txt_FaY2.Text), CDec(txt_a_Y2.Text)}
            ' Cập nhật thông tin của móng từ các control Textbox
            selectedMod.Ten_mod = txtName_md.Text
            ' The object is changed in place, so the same instance stays in SYS_LIST_MOD at the
            ' same position.
            selectedMod.X1 = CDec(txt_X1.Text)
            selectedMod.X2 = CDec(txt_X2.Text)
            selectedMod.X3 = CDec(txt_X3.Text)
            selectedMod.X4 = CDec(txt_X4.Text)
            selectedMod.X5 = CDec(txt_X5.Text)
            selectedMod.Y1 = CDec(txt_Y1.Text)
            selectedMod.Y2 = CDec(txt_Y2.Text)
            selectedMod.Y3 = CDec(txt_Y3.Text)
            selectedMod.Hg = CDec(txt_Hg.Text)
            selectedMod.Hcom = CDec(txt_Hcom.Text)
            selectedMod.Hcm = CDec(txt_Hcm.Text)
            selectedMod.Hdm = CDec(txt_Hdm.Text)
            selectedMod.btl = CDec(txt_btl.Text)
            selectedMod.SL_Cx3 = CDec(txt_SL_Cx3.Text)
            selectedMod.SL_Cy3 = CDec(txt_SL_Cy3.Text)
            selectedMod.DK_Thep3 = CDec(txt_DK_Thep3.Text)
            selectedMod.DK_Thep4 = CDec(txt_DK_Thep4.Text)
            selectedMod.a4 = CDec(txt_a4.Text)
            selectedMod.SL_Cx5 = CDec(txt_SL_Cx5.Text)
            selectedMod.SL_Cy5 = CDec(txt_SL_Cy5.Text)
            selectedMod.DK_Thep5 = CDec(txt_DK_Thep5.Text)
            selectedMod.DK_Thep6 = CDec(txt_DK_Thep6.Text)
            selectedMod.a6 = CDec(txt_a6.Text)

            ' KL_MOD is not run in this handler; the selection handler runs it each time this
            ' foundation is selected and shown again.
            selectedMod.FaX1 = CDec(txt_FaX1.Text)
            selectedMod.a_X1 = CDec(txt_a_X1.Text)
            selectedMod.Fay2 = CDec(txt_FaY2.Text)
            selectedMod.a_y2 = CDec(txt_a_Y2.Text)
        End If
        ' Cập nhật lại danh sách hiển thị
        HienThiDanhSach_MOD()
    End Sub

    Private Sub lib_list_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lib_list.SelectedIndexChanged
        ' Get the selected item in the listbox
        Dim selectedItem As String = CStr(lib_list.SelectedItem)
        ' Find the corresponding mod1 object in the SYS_LIST_MOD
        Dim selectedMod As mod1 = Nothing
        For Each [mod] As mod1 In mdl_them_sua_xoa_MOD.SYS_LIST_MOD
            If [mod].Ten_mod = selectedItem Then
                selectedMod = [mod]
                Exit For
            End If
        Next
        ' Update the selected textboxes and combo boxes with the information from the selected mod1 object
        If selectedMod IsNot Nothing Then
            ' KL_MOD runs again on every selection change, before the boxes are filled.
            selectedMod.KL_MOD()
            With selectedMod
                txtName_md.Text = .Ten_mod
                ' CStr formats using the current culture, the same culture CDec reads with in the
                ' add and edit handlers, so shown values read back to the same numbers.
                txt_X1.Text = CStr(.X1)
                txt_X2.Text = CStr(.X2)
                txt_X3.Text = CStr(.X3)
                txt_X4.Text = CStr(.X4)
                txt_X5.Text = CStr(.X5)
                txt_Y1.Text = CStr(.Y1)
                txt_Y2.Text = CStr(.Y2)
                txt_Y3.Text = CStr(.Y3)
                txt_Hg.Text = CStr(.Hg)
                txt_Hcom.Text = CStr(.Hcom)
                txt_Hcm.Text = CStr(.Hcm)
                txt_Hdm.Text = CStr(.Hdm)
                txt_btl.Text = CStr(.btl)
                txt_SL_Cx3.Text = CStr(.SL_Cx3)
                txt_SL_Cy3.Text = CStr(.SL_Cy3)
                txt_DK_Thep3.Text = CStr(.DK_Thep3)
                txt_DK_Thep4.Text = CStr(.DK_Thep4)
                txt_a4.Text = CStr(.a4)
                txt_SL_Cx5.Text = CStr(.SL_Cx5)
                txt_SL_Cy5.Text = CStr(.SL_Cy5)
                txt_DK_Thep5.Text = CStr(.DK_Thep5)
                txt_DK_Thep6.Text = CStr(.DK_Thep6)
                txt_a6.Text = CStr(.a6)
                txt_FaX1.Text = CStr(.FaX1)
                txt_a_X1.Text = CStr(.a_X1)
                txt_FaY2.Text = CStr(.Fay2)
                txt_a_Y2.Text = CStr(.a_y2)

            End With
        End If
    End Sub

End Class
