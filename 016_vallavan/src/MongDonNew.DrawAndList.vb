' Handles the buttons of a form for single footings. One button copies the inputs into the shared
' sys_MongDonNew state and draws a footing in the active AutoCAD document. Another queues the
' XMD_SXCAD command after a check by Active_main. The rest maintain the shared SYS_LIST_VMD_new
' list of VMDNew entries shown in lib_list, keyed by their TenCK name: adding refuses a repeated
' name and suggests a numbered one, editing refuses to rename onto another entry, and deleting
' matches by name. Each change to the list ends with HienThiDanhSach_VMD, which rebuilds lib_list
' from the list.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the two bar counts, saves the form's settings, then copies the inputs into
    ''' sys_MongDonNew and calls cls_mongDonNew.VeMongDonNew. The counts are checked before anything
    ''' is saved or hidden, so a refused count leaves the form open and unchanged.
    ''' </summary>
    Private Sub btn_vemong_Click(sender As Object, e As EventArgs) Handles btn_vemong.Click
        ' Khoi_Tao_sxcad runs before validation, so it runs even when a count is then refused.
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        Dim nSLCx As Integer
        ' Integer.TryParse rejects empty, decimal and non-numeric text. Any even value passes,
        ' including 0 and negatives, because -4 Mod 2 is 0; 6 passes, while 7 and -3 (Mod gives
        ' -1) get the even-count message.
        If Integer.TryParse(txt_SL_Thep_Cx.Text, nSLCx) Then
            If nSLCx Mod 2 <> 0 Then
                mdl_ve.NorlazoLoi("Số lượng thép Cx phải là số chẵn !")
                Exit Sub
            End If
        Else
            mdl_ve.NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Exit Sub
        End If

        Dim nSLCy As Integer
        If Integer.TryParse(txt_SL_Thep_Cy.Text, nSLCy) Then
            If nSLCy Mod 2 <> 0 Then
                mdl_ve.NorlazoLoi("Số lượng thép Cy phải là số chẵn !")
                Exit Sub
            End If
        Else
            mdl_ve.NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Exit Sub
        End If

        'begin đánh móng đơn - saveform
        mdl_new_open_save.SaveFormSertting(Me, "MONGDONNEW")
        ' The lock is held for the whole copy-and-draw sequence and is released when the Using
        ' block ends, including through the Exit Sub below or an exception inside it.
        Using Tr = EDs.DOC.LockDocument
            Me.Hide()

            sys_MongDonNew.TenCK = txtName_md.Text
            Dim LoaiMong As Double
            ' rdo_Dung_Tam gives 1, rdo_Lech_X 2, rdo_Lech_Y 3 and rdo_Lech_X_Y 4, with 0 when
            ' none is checked; the first checked button in that order decides.
            LoaiMong = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
            sys_MongDonNew.LoaiMong = LoaiMong
            sys_MongDonNew.Xm = mdl_MatBangLuoi.ToDouble(txt_Xmong.Text, 0)
            sys_MongDonNew.Ym = mdl_MatBangLuoi.ToDouble(txt_Ymong.Text, 0)
            sys_MongDonNew.Xccot = mdl_MatBangLuoi.ToDouble(txt_Xccot.Text, 0)
            sys_MongDonNew.Yccot = mdl_MatBangLuoi.ToDouble(txt_Yccot.Text, 0)
            sys_MongDonNew.Xc = mdl_MatBangLuoi.ToDouble(txt_Xcot.Text, 0)
            sys_MongDonNew.Yc = mdl_MatBangLuoi.ToDouble(txt_Ycot.Text, 0)
            sys_MongDonNew.Hcom = mdl_MatBangLuoi.ToDouble(txt_Hcom.Text, 0)
            sys_MongDonNew.Hcm = mdl_MatBangLuoi.ToDouble(txt_Hcm.Text, 0)
            sys_MongDonNew.Hdm = mdl_MatBangLuoi.ToDouble(txt_Hdm.Text, 0)
            sys_MongDonNew.Xcc = mdl_MatBangLuoi.ToDouble(txt_Xcc.Text, 0)
            sys_MongDonNew.ycc = mdl_MatBangLuoi.ToDouble(txt_Ycc.Text, 0)
            sys_MongDonNew.X1 = mdl_MatBangLuoi.ToDouble(txt_X1.Text, 0)
            sys_MongDonNew.Y1 = mdl_MatBangLuoi.ToDouble(txt_Y1.Text, 0)
            sys_MongDonNew.CDN = mdl_MatBangLuoi.ToDouble(txt_CDN.Text, 0)
            sys_MongDonNew.CDTN = mdl_MatBangLuoi.ToDouble(txt_CDTN.Text, 0)
            Dim Giang As Double
            ' Check boxes and radio buttons are stored as the Doubles 1 or 0, the same encoding
            ' that add and edit store in VMDNew entries.
            Giang = If(cob_Giang.Checked, 1, 0)
            sys_MongDonNew.Giang = Giang
            sys_MongDonNew.CDG = mdl_MatBangLuoi.ToDouble(txt_CDG.Text, 0)
            sys_MongDonNew.Hg = mdl_MatBangLuoi.ToDouble(txt_Hgiang.Text, 0)
            sys_MongDonNew.btl = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
            sys_MongDonNew.bv = mdl_MatBangLuoi.ToDouble(txt_bv.Text, 0)
            Dim HaiLopThep As Double
            HaiLopThep = If(cob_HaiLopThepDe.Checked, 1, 0)
            sys_MongDonNew.HaiLopThep = HaiLopThep
            Dim NoiThepSoLe As Double
            NoiThepSoLe = If(cob_ThepCotSoLe.Checked, 1, 0)
            sys_MongDonNew.NoiThepSoLe = NoiThepSoLe
            Dim NhaCongNghiep As Double
            NhaCongNghiep = If(cob_MongNhaCongNghiep.Checked, 1, 0)
            sys_MongDonNew.NhaCongNghiep = NhaCongNghiep
            Dim ThepDeCoNeo As Double
            ThepDeCoNeo = If(cob_ThepDeCoNeo.Checked, 1, 0)
            sys_MongDonNew.ThepDeCoNeo = ThepDeCoNeo
            Dim ThepDuoiX As Double
            ThepDuoiX = If(cob_lop_duoi_x.Checked, 1, 0)
            sys_MongDonNew.ThepDuoiX = ThepDuoiX
            sys_MongDonNew.bvc = txt_bvc.Text
            Dim MongCuTram As Double
            MongCuTram = If(rdb_MongCuTram.Checked, 1, 0)
            sys_MongDonNew.MongCuTram = MongCuTram
            sys_MongDonNew.Lcu = txt_Lcu.Text
            sys_MongDonNew.DKcu = txt_DKcu.Text
            sys_MongDonNew.MatdoCu = txt_MatdoCu.Text
            sys_MongDonNew.DayDemCat = txt_DayDemCat.Text
            Dim MongDemCat As Double
            MongDemCat = If(rdb_MongDemCat.Checked, 1, 0)
            sys_MongDonNew.MongDemCat = MongDemCat
            sys_MongDonNew.SLfaCX = mdl_MatBangLuoi.ToDouble(txt_SL_Thep_Cx.Text, 0)
            sys_MongDonNew.SLfaCY = mdl_MatBangLuoi.ToDouble(txt_SL_Thep_Cy.Text, 0)
            sys_MongDonNew.DKfaC = mdl_MatBangLuoi.ToDouble(txt_DK_Thep.Text, 0)
            sys_MongDonNew.DKdai = mdl_MatBangLuoi.ToDouble(txt_FaDai.Text, 0)
            sys_MongDonNew.Adai = mdl_MatBangLuoi.ToDouble(txt_aDai.Text, 0)
            sys_MongDonNew.DKfaX = mdl_MatBangLuoi.ToDouble(txt_FaX.Text, 0)
            sys_MongDonNew.DKfaY = mdl_MatBangLuoi.ToDouble(txt_FaY.Text, 0)
            sys_MongDonNew.SLfaX = mdl_MatBangLuoi.ToDouble(txt_a_X.Text, 0)
            sys_MongDonNew.SLfaY = mdl_MatBangLuoi.ToDouble(txt_a_Y.Text, 0)
            ' Each footing type sets V1–V4 to 50 and btl1–btl4 to the btl box value, except that
            ' side 1 gets 0 for types 2 and 4 and side 3 gets 0 for types 3 and 4. For example,
            ' type 4 with btl 100 gives V = 0, 50, 0, 50 and btl = 0, 100, 0, 100. With type 0 no
            ' block runs, so all eight keep the values sys_MongDonNew already held.
            If LoaiMong = 1 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
            End If
            If LoaiMong = 2 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
            End If
            If LoaiMong = 3 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
            End If
            If LoaiMong = 4 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = mdl_MatBangLuoi.ToDouble(txt_btl.Text, 0)
            End If
            ' Drawing starts only after every shared field above has been set. The form, hidden
            ' before the copy, is closed once drawing returns.
            cls_mongDonNew.VeMongDonNew()
            Dim edd As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            edd.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
            Me.Close()
            Exit Sub
        End Using
    End Sub

    ''' <summary>
    ''' When Kiem_Tra_Ban_Quyen99 returns False, the Active_main form is shown modally through
    ''' AutoCAD and the handler exits. Otherwise the cThepDaiShop state is stored in
    ''' sys_MongDonNew.TuyenTinh_MD and the XMD_SXCAD command is queued.
    ''' </summary>
    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        Using tr = EDs.DOC.LockDocument 'lock
            Dim frm_ban_quyen As New Active_main
            If frm_ban_quyen.Kiem_Tra_Ban_Quyen99() = False Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_ban_quyen)
                Exit Sub
            Else
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                sys_MongDonNew.TuyenTinh_MD = cThepDaiShop.Checked
                ' SendStringToExecute queues the string instead of running it at once, so the
                ' command starts after this handler returns, with TuyenTinh_MD already set. The
                ' trailing space ends the command name as Enter would, and the last False keeps
                ' the string from echoing on the command line.
                doc.SendStringToExecute("XMD_SXCAD ", True, False, False)
                Dim edd As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                edd.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
                Me.Close()
                Exit Sub
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a VMDNew from the form and appends it to SYS_LIST_VMD_new unless its name is already
    ''' in use. An InvalidCastException from any conversion is reported, and in that case nothing is
    ''' added.
    ''' </summary>
    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Dim tenMong As String = txtName_md.Text
        Try
        ' Text-to-Double conversions here are implicit and throw on empty or non-numeric text,
        ' which is refused with a message below. The draw handler instead falls back to 0.
        Dim SoLuongMong As Double = txtSL_md.Text
        Dim LoaiMong As Double
        LoaiMong = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
        Dim Xm As Double = txt_Xmong.Text
        Dim Ym As Double = txt_Ymong.Text
        Dim Xccot As Double = txt_Xccot.Text
        Dim Yccot As Double = txt_Yccot.Text
        Dim Xc As Double = txt_Xcot.Text
        Dim Yc As Double = txt_Ycot.Text
        Dim Hcom As Double = txt_Hcom.Text
        Dim Hcm As Double = txt_Hcm.Text
        Dim Hdm As Double = txt_Hdm.Text
        Dim Xcc As Double = txt_Xcc.Text
        Dim ycc As Double = txt_Ycc.Text
        Dim X1 As Double = txt_X1.Text
        Dim Y1 As Double = txt_Y1.Text
        Dim CDN As Double = txt_CDN.Text
        Dim CDTN As Double = txt_CDTN.Text
        Dim Giang As Double = If(cob_Giang.Checked, 1, 0)
        Dim CDG As Double = txt_CDG.Text
        Dim Hg As Double = txt_Hgiang.Text
        Dim btl As Double = txt_btl.Text
        Dim HaiLopThep As Double = If(Me.cob_HaiLopThepDe.Checked, 1, 0)
        Dim NoiThepSoLe As Double = If(Me.cob_ThepCotSoLe.Checked, 1, 0)
        Dim bv As Double = txt_bv.Text
        Dim NhaCongNghiep As Double = If(cob_MongNhaCongNghiep.Checked, 1, 0)
        Dim ThepDeCoNeo As Double = If(cob_ThepDeCoNeo.Checked, 1, 0)
        Dim ThepDuoiX As Double = If(cob_lop_duoi_x.Checked, 1, 0)
        Dim bvc As Double = txt_bvc.Text
        Dim MongCuTram As Double = If(rdb_MongCuTram.Checked, 1, 0)
        Dim Lcu As Double = txt_Lcu.Text
        Dim DKcu As Double = txt_DKcu.Text
        Dim MatdoCu As Double = txt_MatdoCu.Text
        Dim DayDemCat As Double = txt_DayDemCat.Text
        Dim MongDemCat As Double = If(Me.rdb_MongDemCat.Checked, 1, 0)
        Dim SLfaCX As Double = txt_SL_Thep_Cx.Text
        Dim SLfaCY As Double = txt_SL_Thep_Cy.Text
        Dim DKfaC As Double = txt_DK_Thep.Text
        Dim DKdai As Double = txt_FaDai.Text
        Dim Adai As Double = txt_aDai.Text
        Dim DKfaX As Double = txt_FaX.Text
        Dim DKfaY As Double = txt_FaY.Text
        Dim SLfaX As Double = txt_a_X.Text
        Dim SLfaY As Double = txt_a_Y.Text


        ' Every argument is positional and nearly all are Doubles, so this order must match
        ' VMDNew's parameter list. Swapping two would store values in the wrong fields with no
        ' error.
        Dim new_vmd As New VMDNew(tenMong, SoLuongMong, LoaiMong, Xm, Ym, Xccot, Yccot, Xc, Yc, Hcom, Hcm, Hdm, Xcc, ycc, X1, Y1, CDN, CDTN, Giang, CDG, Hg, btl, HaiLopThep, NoiThepSoLe, bv, NhaCongNghiep, ThepDeCoNeo, ThepDuoiX, bvc, MongCuTram, Lcu, DKcu, MatdoCu, DayDemCat, MongDemCat, SLfaCX, SLfaCY, DKfaC, DKdai, Adai, DKfaX, DKfaY, SLfaX, SLfaY)
        ' KL_VMD_new runs on the new entry before the duplicate-name check, so it is also called
        ' for an entry that is then discarded.
        new_vmd.KL_VMD_new()
        If new_vmd Is Nothing Then
            Exit Sub
        End If
        ' Names act as keys: lib_list shows only TenCK, and delete and edit find entries by it, so
        ' a name already in the list is refused.
        For Each vmd As VMDNew In SYS_LIST_VMD_new
            If vmd.TenCK = tenMong Then
                MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Xử lý khi tên móng đã tồn tại
                Dim basePartFK As String = tenMong
                Dim currentNumberFK As Integer

                ' For a name ending in digits, the trailing number is incremented: "M12" becomes
                ' "M13" and "M09" becomes "M10". A name with no digit at all gets "1" appended.
                For i As Integer = tenMong.Length - 1 To 0 Step -1
                    If Char.IsDigit(tenMong(i)) Then
                        Dim startIdx As Integer = i
                        ' Walks left while the previous character is a digit, so startIdx lands on
                        ' the first digit of the run; "M120" gives startIdx 1, number 120 and base
                        ' "M".
                        While startIdx > 0 AndAlso Char.IsDigit(tenMong(startIdx - 1))
                            startIdx -= 1
                        End While
                        currentNumberFK = CType(tenMong.Substring(startIdx, i - startIdx + 1), Integer)
                        basePartFK = tenMong.Substring(0, startIdx)
                        Exit For
                    End If
                Next

                currentNumberFK += 1
                ' The suggested name is only written into the text box and nothing is added. The
                ' user must press add again, and that name is then checked against the list.
                txtName_md.Text = basePartFK + currentNumberFK.ToString()
                Return
            End If
        Next

        SYS_LIST_VMD_new.Add(new_vmd)
        HienThiDanhSach_VMD()
        Catch ex As InvalidCastException
            mdl_ve.NorlazoLoi("Giá trị nhập vào không hợp lệ!")
        End Try
    End Sub

    ''' <summary>
    ''' Clears lib_list and refills it with the TenCK of each entry, in list order. The box holds
    ''' only names, so callers map a selection back to an entry by matching the name.
    ''' </summary>
    Sub HienThiDanhSach_VMD()
        lib_list.Items.Clear()
        For Each vmd As VMDNew In SYS_LIST_VMD_new
            lib_list.Items.Add(vmd.TenCK)
        Next
    End Sub

    ''' <summary>
    ''' Removes each entry whose name is selected. lib_list is rebuilt only after the loop, so
    ''' SelectedItems does not change while it is enumerated. Remove is called outside the inner
    ''' loop, so SYS_LIST_VMD_new is not changed while it is enumerated either.
    ''' </summary>
    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        For Each selectedItem In lib_list.SelectedItems
            Dim selectedText As String = CType(selectedItem, String)
            For Each vmd As VMDNew In SYS_LIST_VMD_new
                If vmd.TenCK = selectedText Then
                    _VMDTimThay = vmd
                    Exit For
                End If
            Next
            If _VMDTimThay IsNot Nothing Then
                SYS_LIST_VMD_new.Remove(_VMDTimThay)
            End If
        Next
        HienThiDanhSach_VMD()
    End Sub

    Private Sub bt_delete_All_file_Click(sender As Object, e As EventArgs) Handles bt_delete_All_file.Click
        ' The list is cleared and lib_list rebuilt only if the user answers Yes.
        Dim userChoice As DialogResult = MessageBox.Show("Bạn có chắc chắn muốn xóa tất cả các móng?", "Xác nhận", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If userChoice = DialogResult.Yes Then
            SYS_LIST_VMD_new.Clear()
            HienThiDanhSach_VMD()
        End If
    End Sub

    ''' <summary>
    ''' Writes the form's values into the entry selected in lib_list, after checking the new name
    ''' and each numeric box. Any failed check exits before a field is written, so an entry is never
    ''' left half-updated.
    ''' </summary>
    Private Sub btn_edit_file_Click(sender As Object, e As EventArgs) Handles btn_edit_file.Click
        ' SelectedItem is Nothing when no row is selected, and CType of Nothing to String stays
        ' Nothing, which the next check catches.
        Dim selectedText As String = CType(lib_list.SelectedItem, String)

        If selectedText Is Nothing Then
            MessageBox.Show("Vui lòng chọn một móng để sửa.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim selectedVMD As VMDNew = Nothing
        For Each vmd As VMDNew In SYS_LIST_VMD_new
            If vmd.TenCK = selectedText Then
                selectedVMD = vmd
                Exit For
            End If
        Next

        ' IsNot compares references, so the selected entry may keep its own name while any other
        ' entry with the typed name blocks the edit. If no entry matched the selection,
        ' selectedVMD is Nothing and all entries are compared.
        For Each vmd As VMDNew In SYS_LIST_VMD_new
            If vmd IsNot selectedVMD AndAlso vmd.TenCK = txtName_md.Text Then
                MessageBox.Show("Tên móng đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        ' The array lists the numeric text boxes only; txtName_md, the check boxes and the radio
        ' buttons are not in it. A new numeric box must be added both here and to the assignments
        ' below, or its text reaches an implicit conversion without being checked.
        For Each t As Control In New Control() {txtSL_md, txt_Xmong, txt_Ymong, txt_Xccot, txt_Yccot, txt_Xcot, txt_Ycot, txt_Hcom, txt_Hcm, txt_Hdm, txt_Xcc, txt_Ycc, txt_X1, txt_Y1, txt_CDN, txt_CDTN,
                                                 txt_CDG, txt_Hgiang, txt_btl, txt_bv, txt_bvc, txt_Lcu, txt_DKcu, txt_MatdoCu, txt_DayDemCat, txt_SL_Thep_Cx, txt_SL_Thep_Cy, txt_DK_Thep, txt_FaDai, txt_aDai, txt_FaX, txt_FaY, txt_a_X, txt_a_Y}
            ' IsNumeric returns False for empty text, so blank boxes are refused as well as
            ' non-numeric ones.
            If Not IsNumeric(t.Text) Then
                MessageBox.Show("Giá trị nhập vào không hợp lệ!", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        ' When the selected name matched no entry, nothing is written, but lib_list is still
        ' rebuilt below.
        If selectedVMD IsNot Nothing Then
            selectedVMD.TenCK = txtName_md.Text
            selectedVMD.SLMong = txtSL_md.Text
            selectedVMD.LoaiMong = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
            ' Fields are written one at a time, after every numeric field has been checked above.
            selectedVMD.Xm = txt_Xmong.Text
            selectedVMD.Ym = txt_Ymong.Text
            selectedVMD.Xccot = txt_Xccot.Text
            selectedVMD.Yccot = txt_Yccot.Text
            selectedVMD.Xc = txt_Xcot.Text
            selectedVMD.Yc = txt_Ycot.Text
            selectedVMD.Hcom = txt_Hcom.Text
            selectedVMD.Hcm = txt_Hcm.Text
            selectedVMD.Hdm = txt_Hdm.Text
            selectedVMD.Xcc = txt_Xcc.Text
            selectedVMD.ycc = txt_Ycc.Text
            selectedVMD.X1 = txt_X1.Text
            selectedVMD.Y1 = txt_Y1.Text
            selectedVMD.CDN = txt_CDN.Text
            selectedVMD.CDTN = txt_CDTN.Text
            selectedVMD.Giang = If(cob_Giang.Checked, 1, 0)
            selectedVMD.CDG = txt_CDG.Text
            selectedVMD.Hg = txt_Hgiang.Text
            selectedVMD.btl = txt_btl.Text
            selectedVMD.HaiLopThep = If(cob_HaiLopThepDe.Checked, 1, 0)
            selectedVMD.NoiThepSoLe = If(cob_ThepCotSoLe.Checked, 1, 0)
            selectedVMD.bv = txt_bv.Text
            selectedVMD.NhaCongNghiep = If(cob_MongNhaCongNghiep.Checked, 1, 0)
            selectedVMD.ThepDeCoNeo = If(cob_ThepDeCoNeo.Checked, 1, 0)
            selectedVMD.ThepDuoiX = If(cob_lop_duoi_x.Checked, 1, 0)
            selectedVMD.bvc = txt_bvc.Text
            selectedVMD.MongCuTram = If(rdb_MongCuTram.Checked, 1, 0)
            selectedVMD.Lcu = txt_Lcu.Text
            selectedVMD.DKcu = txt_DKcu.Text
            selectedVMD.MatdoCu = txt_MatdoCu.Text
            selectedVMD.DayDemCat = txt_DayDemCat.Text
            selectedVMD.MongDemCat = If(Me.rdb_MongDemCat.Checked, 1, 0)
            selectedVMD.SLfaCX = txt_SL_Thep_Cx.Text
            selectedVMD.SLfaCY = txt_SL_Thep_Cy.Text
            selectedVMD.DKfaC = txt_DK_Thep.Text
            selectedVMD.DKdai = txt_FaDai.Text
            selectedVMD.Adai = txt_aDai.Text
            selectedVMD.DKfaX = txt_FaX.Text
            selectedVMD.DKfaY = txt_FaY.Text
            selectedVMD.SLfaX = txt_a_X.Text
            selectedVMD.SLfaY = txt_a_Y.Text

        End If

        ' Rebuilding the list shows a renamed entry under its new name.
        HienThiDanhSach_VMD()
    End Sub

End Class
