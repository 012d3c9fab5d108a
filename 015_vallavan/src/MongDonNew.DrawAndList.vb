Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the delete handler to the list entry whose TenCK matches a selected name; being a
    ''' field, it keeps its value after the handler returns.
    ''' </summary>
    Private _VMDTimThay As mdl_MongDonNew.VMDNew

    ''' <summary>
    ''' Checks the bar counts, saves the form settings, then fills sys_MongDonNew and draws. The
    ''' form is hidden during drawing and closed afterwards.
    ''' </summary>
    Private Sub btn_vemong_Click(sender As Object, e As EventArgs) Handles btn_vemong.Click
        Khoi_Tao_vallavan()
        Dim SLThepCx As Integer
        ' Both counts must parse as whole numbers and be even: 0 passes, while 3 and -3 fail
        ' because Mod gives 1 or -1, and text such as "4.0" fails TryParse. Either failure shows a
        ' message and returns before settings are saved or the document is locked.
        If Integer.TryParse(txt_SL_Thep_Cx.Text, SLThepCx) Then
            If SLThepCx Mod 2 <> 0 Then
                NorlazoLoi("Số lượng thép Cx phải là số chẵn !")
                Return
            End If
        Else
            NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Return
        End If

        Dim SLThepCy As Integer
        If Integer.TryParse(txt_SL_Thep_Cy.Text, SLThepCy) Then
            If SLThepCy Mod 2 <> 0 Then
                NorlazoLoi("Số lượng thép Cy phải là số chẵn !")
                Return
            End If
        Else
            NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Return
        End If

        ' Settings are saved under the key MONGDONNEW only after both counts have passed.
        SaveFormSertting(Me, "MONGDONNEW")

        ' The document lock is held across all the assignments and the drawing call, and the form
        ' is closed inside it, so the lock is released only once drawing has returned.
        Using EDs.DOC.LockDocument
            Me.Hide()


            sys_MongDonNew.TenCK = txtName_md.Text()
            ' rdo_Dung_Tam, rdo_Lech_X, rdo_Lech_Y and rdo_Lech_X_Y map to 1 to 4 in that order;
            ' with none checked, _LoaiMong stays 0 and none of the type branches further down
            ' runs.
            Dim _LoaiMong As Double
            If rdo_Dung_Tam.Checked Then
                _LoaiMong = 1
            ElseIf rdo_Lech_X.Checked Then
                _LoaiMong = 2
            ElseIf rdo_Lech_Y.Checked Then
                _LoaiMong = 3
            ElseIf rdo_Lech_X_Y.Checked Then
                _LoaiMong = 4
            End If
            sys_MongDonNew.LoaiMong = _LoaiMong

            sys_MongDonNew.Xm = ToDouble(txt_Xmong.Text, 0)
            sys_MongDonNew.Ym = ToDouble(txt_Ymong.Text, 0)
            sys_MongDonNew.Xccot = ToDouble(txt_Xccot.Text, 0)
            sys_MongDonNew.Yccot = ToDouble(txt_Yccot.Text, 0)
            sys_MongDonNew.Xc = ToDouble(txt_Xcot.Text, 0)
            sys_MongDonNew.Yc = ToDouble(txt_Ycot.Text, 0)
            sys_MongDonNew.Hcom = ToDouble(txt_Hcom.Text, 0)
            sys_MongDonNew.Hcm = ToDouble(txt_Hcm.Text, 0)
            sys_MongDonNew.Hdm = ToDouble(txt_Hdm.Text, 0)

            sys_MongDonNew.Xcc = ToDouble(txt_Xcc.Text, 0)
            sys_MongDonNew.ycc = ToDouble(txt_Ycc.Text, 0)

            sys_MongDonNew.X1 = ToDouble(txt_X1.Text, 0)
            sys_MongDonNew.Y1 = ToDouble(txt_Y1.Text, 0)
            sys_MongDonNew.CDN = ToDouble(txt_CDN.Text, 0)
            sys_MongDonNew.CDTN = ToDouble(txt_CDTN.Text, 0)

            ' Check boxes and radio buttons are stored as the doubles 1 or 0, the same encoding
            ' the list handlers below use.
            Dim _Giang As Double
            If cob_Giang.Checked Then
                _Giang = 1
            Else
                _Giang = 0
            End If
            sys_MongDonNew.Giang = _Giang
            sys_MongDonNew.CDG = ToDouble(txt_CDG.Text, 0)
            sys_MongDonNew.Hg = ToDouble(txt_Hgiang.Text, 0)
            sys_MongDonNew.btl = ToDouble(txt_btl.Text, 0)
            sys_MongDonNew.bv = ToDouble(txt_bv.Text, 0)


            Dim _HaiLopThepDe As Double
            If cob_HaiLopThepDe.Checked Then
                _HaiLopThepDe = 1
            Else
                _HaiLopThepDe = 0
            End If
            sys_MongDonNew.HaiLopThep = _HaiLopThepDe

            Dim _ThepCotSoLe As Double
            If cob_ThepCotSoLe.Checked Then
                _ThepCotSoLe = 1
            Else
                _ThepCotSoLe = 0
            End If
            sys_MongDonNew.NoiThepSoLe = _ThepCotSoLe

            Dim MongNhaCongNghiep As Double
            If cob_MongNhaCongNghiep.Checked Then
                MongNhaCongNghiep = 1
            Else
                MongNhaCongNghiep = 0
            End If
            sys_MongDonNew.NhaCongNghiep = MongNhaCongNghiep

            Dim ThepDeCoNeo As Double
            If cob_ThepDeCoNeo.Checked Then
                ThepDeCoNeo = 1
            Else
                ThepDeCoNeo = 0
            End If
            sys_MongDonNew.ThepDeCoNeo = ThepDeCoNeo

            Dim ThepDuoiX As Double
            If cob_lop_duoi_x.Checked Then
                ThepDuoiX = 1
            Else
                ThepDuoiX = 0
            End If
            sys_MongDonNew.ThepDuoiX = ThepDuoiX

            ' Empty or non-numeric text in these fields is read as 0, like the fields above. The
            ' form is already hidden at this point.
            sys_MongDonNew.bvc = ToDouble(txt_bvc.Text, 0) ' Chuyển đổi từ chuỗi sang kiểu Double

            Dim _MongCuTram As Double
            If rdb_MongCuTram.Checked Then
                _MongCuTram = 1
            Else
                _MongCuTram = 0
            End If
            sys_MongDonNew.MongCuTram = _MongCuTram
            sys_MongDonNew.Lcu = ToDouble(txt_Lcu.Text, 0)
            sys_MongDonNew.DKcu = ToDouble(txt_DKcu.Text, 0)
            sys_MongDonNew.MatdoCu = ToDouble(txt_MatdoCu.Text, 0)
            sys_MongDonNew.DayDemCat = ToDouble(txt_DayDemCat.Text, 0)

            Dim _MongDemCat As Double
            If rdb_MongDemCat.Checked Then
                _MongDemCat = 1
            Else
                _MongDemCat = 0
            End If
            sys_MongDonNew.MongDemCat = _MongDemCat

            ' These reread the same text that passed the even-integer check at the top of the
            ' handler.
            sys_MongDonNew.SLfaCX = ToDouble(txt_SL_Thep_Cx.Text, 0)
            sys_MongDonNew.SLfaCY = ToDouble(txt_SL_Thep_Cy.Text, 0)
            sys_MongDonNew.DKfaC = ToDouble(txt_DK_Thep.Text, 0)
            sys_MongDonNew.DKdai = ToDouble(txt_FaDai.Text, 0)
            sys_MongDonNew.Adai = ToDouble(txt_aDai.Text, 0)
            sys_MongDonNew.DKfaX = ToDouble(txt_FaX.Text, 0)
            sys_MongDonNew.DKfaY = ToDouble(txt_FaY.Text, 0)
            sys_MongDonNew.SLfaX = ToDouble(txt_a_X.Text, 0)
            sys_MongDonNew.SLfaY = ToDouble(txt_a_Y.Text, 0)

            ' For each footing type, slots 1 to 4 get V = 50 and btl from txt_btl, except that
            ' type 2 zeroes slot 1, type 3 zeroes slot 3 and type 4 zeroes both. For example, with
            ' btl text 100 and type 4 the result is V = 0, 50, 0, 50 and btl1 to btl4 = 0, 100, 0,
            ' 100.
            If _LoaiMong = 1 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)


            ElseIf _LoaiMong = 2 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)


            ElseIf _LoaiMong = 3 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)

            ElseIf _LoaiMong = 4 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)

            End If

            ' Every sys_MongDonNew value above is assigned before this call, and the form is
            ' closed only after it returns.
            cls_mongDonNew.VeMongDonNew()
            Dim ed As Editor = AcApp.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
            Me.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Draws nothing itself. It passes the stirrup option and queues the XMD_VALLAVAN command, but
    ''' only after the check on Active_main passes; otherwise it shows that form and exits with
    ''' nothing queued.
    ''' </summary>
    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        Using EDs.DOC.LockDocument
            Dim frm As New Active_main
            If Not frm.Kiem_Tra_Ban_Quyen99 Then
                ' When the check fails, Active_main is shown modally and the handler exits before
                ' Me.Close, so this form stays open.
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                Exit Sub
            End If

            Dim doc As Document = AcApp.DocumentManager.MdiActiveDocument
            ' The check box value is stored before the command is queued. SendStringToExecute runs
            ' the command later, after this handler returns, and the trailing space in the string
            ' acts as Enter.
            sys_MongDonNew.TuyenTinh_MD = cThepDaiShop.Checked
            doc.SendStringToExecute("XMD_VALLAVAN ", True, False, False)
            Dim ed As Editor = AcApp.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
            Me.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Builds a VMDNew from the form and appends it to sys_LIST_VMD_new unless its name is taken.
    ''' When the name exists, nothing is added; instead the name's trailing number is raised by one
    ''' and written back to txtName_md, so a second click adds the entry under the new name unless
    ''' that name is also taken.
    ''' </summary>
    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Dim tenck As String = txtName_md.Text
        Try
        ' Every CDbl below throws on empty or non-numeric text, and nothing is added to the list
        ' in that case, only a message is shown.
        Dim soluong As Double = CDbl(txtSL_md.Text) ' Chuyển đổi từ chuỗi sang kiểu Double

        Dim _LoaiMong As Double
        If rdo_Dung_Tam.Checked Then
            _LoaiMong = 1
        ElseIf rdo_Lech_X.Checked Then
            _LoaiMong = 2
        ElseIf rdo_Lech_Y.Checked Then
            _LoaiMong = 3
        ElseIf rdo_Lech_X_Y.Checked Then
            _LoaiMong = 4
        End If

        Dim Xmong As Double = CDbl(txt_Xmong.Text) ' Chuyển đổi từ chuỗi sang kiểu Double
        Dim Ymong As Double = CDbl(txt_Ymong.Text)
        Dim Xccot As Double = CDbl(txt_Xccot.Text)
        Dim Yccot As Double = CDbl(txt_Yccot.Text)
        Dim Xcot As Double = CDbl(txt_Xcot.Text)
        Dim Ycot As Double = CDbl(txt_Ycot.Text)
        Dim Hcom As Double = CDbl(txt_Hcom.Text)
        Dim Hcm As Double = CDbl(txt_Hcm.Text)
        Dim Hdm As Double = CDbl(txt_Hdm.Text)
        Dim Xcc As Double = CDbl(txt_Xcc.Text)
        Dim ycc As Double = CDbl(txt_Ycc.Text)
        Dim X1 As Double = CDbl(txt_X1.Text)
        Dim Y1 As Double = CDbl(txt_Y1.Text)

        Dim CDN As Double = CDbl(txt_CDN.Text)
        Dim CDTN As Double = CDbl(txt_CDTN.Text)
        Dim Giang As Double
        If cob_Giang.Checked Then
            Giang = 1
        Else
            Giang = 0
        End If

        Dim CDG As Double = CDbl(txt_CDG.Text)
        Dim Hg As Double = CDbl(txt_Hgiang.Text)
        Dim btl As Double = CDbl(txt_btl.Text)

        Dim _HaiLopThepDe As Double
        If cob_HaiLopThepDe.Checked Then
            _HaiLopThepDe = 1
        Else
            _HaiLopThepDe = 0
        End If

        Dim _ThepCotSoLe As Double
        If cob_ThepCotSoLe.Checked Then
            _ThepCotSoLe = 1
        Else
            _ThepCotSoLe = 0
        End If

        Dim bv As Double = CDbl(txt_bv.Text)

        Dim MongNhaCongNghiep As Double
        If cob_MongNhaCongNghiep.Checked Then
            MongNhaCongNghiep = 1
        Else
            MongNhaCongNghiep = 0
        End If

        Dim ThepDeCoNeo As Double
        If cob_ThepDeCoNeo.Checked Then
            ThepDeCoNeo = 1
        Else
            ThepDeCoNeo = 0
        End If

        Dim ThepDuoiX As Double
        If cob_lop_duoi_x.Checked Then
            ThepDuoiX = 1
        Else
            ThepDuoiX = 0
        End If

        Dim bvc As Double = CDbl(txt_bvc.Text) ' Chuyển đổi từ chuỗi sang kiểu Double

        Dim _MongCuTram As Double
        If rdb_MongCuTram.Checked Then
            _MongCuTram = 1
        Else
            _MongCuTram = 0
        End If

        Dim Lcu As Double = CDbl(txt_Lcu.Text)
        Dim DKcu As Double = CDbl(txt_DKcu.Text)
        Dim MatdoCu As Double = CDbl(txt_MatdoCu.Text)
        Dim DayDemCat As Double = CDbl(txt_DayDemCat.Text)

        Dim _MongDemCat As Double
        If rdb_MongDemCat.Checked Then
            _MongDemCat = 1
        Else
            _MongDemCat = 0
        End If

        Dim SLfaCX As Double = CDbl(txt_SL_Thep_Cx.Text)
        Dim SLfaCY As Double = CDbl(txt_SL_Thep_Cy.Text)
        Dim DKfaC As Double = CDbl(txt_DK_Thep.Text)
        Dim DKdai As Double = CDbl(txt_FaDai.Text)
        Dim Adai As Double = CDbl(txt_aDai.Text)
        Dim DKfaX As Double = CDbl(txt_FaX.Text)
        Dim DKfaY As Double = CDbl(txt_FaY.Text)
        Dim SLfaX As Double = CDbl(txt_a_X.Text)
        Dim SLfaY As Double = CDbl(txt_a_Y.Text)


        ' Tạo đối tượng VMD mới và thêm nó vào danh sách
        Dim newVMD As New mdl_MongDonNew.VMDNew(tenck, soluong, _LoaiMong, Xmong, Ymong, Xccot, Yccot, Xcot, Ycot, Hcom, Hcm, Hdm, Xcc, ycc, X1, Y1, CDN, CDTN, Giang, CDG, Hg, btl, _HaiLopThepDe,
                                                _ThepCotSoLe, bv, MongNhaCongNghiep, ThepDeCoNeo, ThepDuoiX, bvc, _MongCuTram, Lcu, DKcu, MatdoCu, DayDemCat, _MongDemCat, SLfaCX, SLfaCY, DKfaC, DKdai, Adai, DKfaX, DKfaY, SLfaX, SLfaY)
        ' KL_VMD_new runs on the new object before the name check, so it runs even when the add is
        ' refused below.
        newVMD.KL_VMD_new()

        If newVMD Is Nothing Then
            Return
        End If

        ' Names are compared as whole strings with =, so "M1" and "M01" count as different names.
        For Each vmd In sys_LIST_VMD_new
            If vmd.TenCK = tenck Then
                MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' Tách phần chuỗi phía trước (ký tự không nằm trong dãy số từ cuối chuỗi)
                Dim prefix As String = tenck
                Dim suffixNumber As Integer

                ' Duyệt chuỗi từ cuối để tìm số phía cuối và phần chuỗi phía trước
                For i As Integer = tenck.Length - 1 To 0 Step -1
                    If Char.IsDigit(tenck(i)) Then
                        ' Tách số từ phía sau
                        suffixNumber = CInt(tenck.Substring(i))
                        ' Lấy phần chuỗi phía trước số
                        prefix = tenck.Substring(0, i)
                    Else
                        Exit For
                    End If
                Next
                ' Tăng số lên 1 đơn vị
                suffixNumber += 1

                ' Tạo chuỗi mới bằng cách kết hợp phần trước và số tăng lên
                txtName_md.Text = prefix & suffixNumber.ToString()
                ' Return also leaves the outer loop, so the message is shown only once.
                Return
            End If
        Next

        ' Thêm đối tượng VMD vào danh sách
        sys_LIST_VMD_new.Add(newVMD)

        ' Cập nhật ListBox hoặc hiển thị danh sách các đối tượng VMD
        HienThiDanhSach_VMD()
        Catch ex As InvalidCastException
            ' Only InvalidCastException is caught, which is what CDbl throws for text it cannot
            ' convert.
            NorlazoLoi("Giá trị nhập vào không hợp lệ!")
        End Try

    End Sub

    ''' <summary>
    ''' Clears lib_list and refills it with each entry's TenCK in list order, so the list box holds
    ''' names only and the other handlers map back to entries by name.
    ''' </summary>
    Public Sub HienThiDanhSach_VMD()

        lib_list.Items.Clear()
        ' Hiển thị danh sách các đối tượng VMD trong ListBox
        For Each vmd As VMDNew In sys_LIST_VMD_new
            lib_list.Items.Add(vmd.TenCK)
        Next
    End Sub

    ''' <summary>
    ''' For each selected name, the inner loop only finds the match; removal happens after that loop
    ''' exits, so sys_LIST_VMD_new is never changed while it is being enumerated. lib_list is
    ''' rebuilt only once, after all selected names have been handled.
    ''' </summary>
    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        For Each item As String In lib_list.SelectedItems
            For Each vmd As VMDNew In sys_LIST_VMD_new
                If vmd.TenCK = item Then
                    _VMDTimThay = vmd
                    Exit For
                End If
            Next
            If _VMDTimThay IsNot Nothing Then
                sys_LIST_VMD_new.Remove(_VMDTimThay)
            End If
        Next

        HienThiDanhSach_VMD()
    End Sub

    Private Sub bt_delete_All_file_Click(sender As Object, e As EventArgs) Handles bt_delete_All_file.Click
        ' The list is cleared only on Yes; any other answer leaves it as it is.
        If MessageBox.Show("Bạn có chắc chắn muốn xóa tất cả các móng?", "Xác nhận", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            sys_LIST_VMD_new.Clear()
            HienThiDanhSach_VMD()
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the selected entry in place with the form's values. It stops with a message if
    ''' nothing is selected, if txtName_md matches another entry's name, or if any numeric box fails
    ''' IsNumeric.
    ''' </summary>
    Private Sub btn_edit_file_Click(sender As Object, e As EventArgs) Handles btn_edit_file.Click
        Dim selectedItem As String = lib_list.SelectedItem

        If selectedItem Is Nothing Then
            MessageBox.Show("Vui lòng chọn một móng để sửa.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim vmdToEdit As VMDNew = Nothing

        ' Tìm đối tượng VMD có tên tương ứng
        For Each vmd As VMDNew In sys_LIST_VMD_new
            If vmd.TenCK = selectedItem Then
                vmdToEdit = vmd
                Exit For
            End If
        Next

        For Each vmd As VMDNew In sys_LIST_VMD_new
            ' The selected entry itself is skipped, so keeping the same name is allowed. If no
            ' entry matched the selection, vmdToEdit is Nothing and every entry is compared.
            If vmd IsNot vmdToEdit AndAlso vmd.TenCK = txtName_md.Text Then
                MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        ' txtSL_md is checked here as well, because SLMong is written from it below.
        For Each t As Control In New Control() {txtSL_md, txt_Xmong, txt_Ymong, txt_Xccot, txt_Yccot, txt_Xcot, txt_Ycot, txt_Hcom, txt_Hcm, txt_Hdm, txt_Xcc, txt_Ycc, txt_X1, txt_Y1, txt_CDN, txt_CDTN,
                                                 txt_CDG, txt_Hgiang, txt_btl, txt_bv, txt_bvc, txt_Lcu, txt_DKcu, txt_MatdoCu, txt_DayDemCat, txt_SL_Thep_Cx, txt_SL_Thep_Cy, txt_DK_Thep, txt_FaDai, txt_aDai, txt_FaX, txt_FaY, txt_a_X, txt_a_Y}
            If Not IsNumeric(t.Text) Then
                MessageBox.Show("Giá trị nhập vào không hợp lệ!", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        ' Fields are written one at a time, after every numeric field has been checked above.
        If vmdToEdit IsNot Nothing Then
            ' Cập nhật thông tin của VMD
            vmdToEdit.TenCK = txtName_md.Text
            vmdToEdit.SLMong = CDbl(txtSL_md.Text)
            ' The nested If maps the four radios to 1 to 4 and gives 0 when none is checked, the
            ' same codes the add and draw handlers produce.
            vmdToEdit.LoaiMong = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
            vmdToEdit.Xm = CDbl(txt_Xmong.Text)
            vmdToEdit.Ym = CDbl(txt_Ymong.Text)
            vmdToEdit.Xccot = CDbl(txt_Xccot.Text)
            vmdToEdit.Yccot = CDbl(txt_Yccot.Text)
            vmdToEdit.Xc = CDbl(txt_Xcot.Text)
            vmdToEdit.Yc = CDbl(txt_Ycot.Text)
            vmdToEdit.Hcom = CDbl(txt_Hcom.Text)
            vmdToEdit.Hcm = CDbl(txt_Hcm.Text)
            vmdToEdit.Hdm = CDbl(txt_Hdm.Text)
            vmdToEdit.Xcc = CDbl(txt_Xcc.Text)
            vmdToEdit.ycc = CDbl(txt_Ycc.Text)
            vmdToEdit.X1 = CDbl(txt_X1.Text)
            vmdToEdit.Y1 = CDbl(txt_Y1.Text)
            vmdToEdit.CDN = CDbl(txt_CDN.Text)
            vmdToEdit.CDTN = CDbl(txt_CDTN.Text)

            vmdToEdit.Giang = If(cob_Giang.Checked, 1, 0)
            vmdToEdit.CDG = CDbl(txt_CDG.Text)
            vmdToEdit.Hg = CDbl(txt_Hgiang.Text)
            vmdToEdit.btl = CDbl(txt_btl.Text)

            vmdToEdit.HaiLopThep = If(cob_HaiLopThepDe.Checked, 1, 0)
            vmdToEdit.NoiThepSoLe = If(cob_ThepCotSoLe.Checked, 1, 0)

            vmdToEdit.bv = CDbl(txt_bv.Text)

            vmdToEdit.NhaCongNghiep = If(cob_MongNhaCongNghiep.Checked, 1, 0)
            vmdToEdit.ThepDeCoNeo = If(cob_ThepDeCoNeo.Checked, 1, 0)
            vmdToEdit.ThepDuoiX = If(cob_lop_duoi_x.Checked, 1, 0)

            vmdToEdit.bvc = CDbl(txt_bvc.Text)

            vmdToEdit.MongCuTram = If(rdb_MongCuTram.Checked, 1, 0)
            vmdToEdit.Lcu = CDbl(txt_Lcu.Text)
            vmdToEdit.DKcu = CDbl(txt_DKcu.Text)
            vmdToEdit.MatdoCu = CDbl(txt_MatdoCu.Text)
            vmdToEdit.DayDemCat = CDbl(txt_DayDemCat.Text)
            vmdToEdit.MongDemCat = If(rdb_MongDemCat.Checked, 1, 0)

            vmdToEdit.SLfaCX = CDbl(txt_SL_Thep_Cx.Text)
            vmdToEdit.SLfaCY = CDbl(txt_SL_Thep_Cy.Text)
            vmdToEdit.DKfaC = CDbl(txt_DK_Thep.Text)
            vmdToEdit.DKdai = CDbl(txt_FaDai.Text)
            vmdToEdit.Adai = CDbl(txt_aDai.Text)
            vmdToEdit.DKfaX = CDbl(txt_FaX.Text)
            vmdToEdit.DKfaY = CDbl(txt_FaY.Text)
            vmdToEdit.SLfaX = CDbl(txt_a_X.Text)
            vmdToEdit.SLfaY = CDbl(txt_a_Y.Text)

        End If

        ' Cập nhật ListBox hoặc hiển thị danh sách các đối tượng VMD
        HienThiDanhSach_VMD()
    End Sub

End Class
