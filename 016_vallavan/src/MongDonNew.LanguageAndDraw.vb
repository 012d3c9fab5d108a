' Adds the language switch, several button handlers and the main single-footing draw handler to
' the MongDonNew form, and defines RecInfo, which reads one footing's sizes from a curve's
' extended data. The draw path starts in btn_VeMongDon_Click: it runs the Kiem_Tra_Ban_Quyen99
' check, requires even bar counts, saves the form settings, copies every input into the shared
' sys_MongDonNew object, and sets per-side values from the footing type. It then queues the
' VEMONGDON_ALL_SXCAD command and closes the form, so sys_MongDonNew must be complete before that
' command string is sent. RecInfo objects are built from curves, compared with IsEquals to group
' identical footings, and turned into Mong_Don objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports sxcad.mdl_MatBangLuoi
Imports sxcad.mdl_class_CauKien
Imports sxcad.mdl_khaibao_system
Imports vallavan.ModelRebarFoundation.ModelRebar

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Picks one of two complete caption sets from isEnglish. Every control set in one branch also
    ''' has to be set in the other: a control left out of one branch keeps its previous caption when
    ''' the language is toggled.
    ''' </summary>
    Private Sub CapNhatNgonNgu()
        If isEnglish Then
            Button1.Text = "Get dimensions from AutoCAD" : CheckBox1.Text = "Include X-axis count"
            CheckBox2.Text = "Auto resize diameter of axis"
            GroupBox1.Text = "Foundation Settings" : GroupBox12.Text = "Additional Dimensions" : GroupBox2.Text = "Footing Reinforcement Layout"
            GroupBox3.Text = "Column Reinforcement Layout"
            GroupBox5.Text = "Quick Foundation Setup"
            Label1.Text = "(mm)" : Label2.Text = "- Lean concrete layer:" : Label3.Text = "(mm)" : Label4.Text = "- Footing depth (HDM):" : Label5.Text = "(mm)" : Label6.Text = "- Haunch height (HCM):" : Label7.Text = "-" : Label8.Text = "- Pedestal height (HCOM):" : Label9.Text = "(mm)" : Label10.Text = "(mm)" : Label11.Text = "(mm)" : Label12.Text = "- Xcc axis offset:" : Label13.Text = "(mm)" : Label14.Text = "- Ycc axis offset:" : Label15.Text = "(mm)" : Label16.Text = "- Grade beam elevation:" : Label17.Text = "Name / Quantity:" : Label18.Text = "-" : Label19.Text = "(mm)" : Label20.Text = "- Finished floor level:" : Label21.Text = "(mm)" : Label22.Text = "- Y1 offset:" : Label23.Text = "- Footing rebar cover:" : Label24.Text = "(mm)" : Label25.Text = "(mm)" : Label26.Text = "- Foundation size (X):" : Label27.Text = "- Foundation size (Y):" : Label28.Text = "- Column/Pedestal height:" : Label29.Text = "- Column/Pedestal width:" : Label30.Text = "- X1 offset:" : Label31.Text = "(mm)" : Label32.Text = "a" : Label33.Text = "f" : Label34.Text = "(mm)" : Label35.Text = "- Column rebar cover:" : Label36.Text = "- Timber pile diameter:" : Label37.Text = "- Timber pile length:" : Label38.Text = "- Pile density:" : Label39.Text = "(mm)" : Label40.Text = "f" : Label41.Text = "a" : Label42.Text = "a" : Label43.Text = "(mm)" : Label44.Text = "f" : Label45.Text = "(piles/m²)" : Label46.Text = "(mm)" : Label47.Text = "- Sand cushion thickness:"
            Label48.Text = "Axis diameter" : Label52.Text = "(mm)" : Label53.Text = "(mm)" : Label60.Text = "-" : Label62.Text = "(mm)" : Label63.Text = "- Natural ground level:" : Label66.Text = "- As req. Y-dir.:" : Label67.Text = "(mm)" : Label70.Text = "(mm)" : Label73.Text = "- As req. X-dir.:" : Label79.Text = "f" : Label82.Text = "- Main rebar diameter:" : Label84.Text = "- No. of bars Y-dir. (Cy):" : Label85.Text = "- No. of bars X-dir. (Cx):" : Label88.Text = "- Stirrup diameter:"
            ' These three summary labels get placeholder text with zero values. Calling this
            ' routine after the rebar summary has been filled in replaces that summary with the
            ' zero placeholders.
            lbl_dientich.Text = "- Total rebar area provided: 0 cm²" : lbl_hamluong.Text = "- Reinforcement ratio: 0%" : lbl_SL.Text = "- Using: 0 bars dia. D0"
            rdo_Dung_Tam.Text = "Concentric" : rdo_Lech_X.Text = "Eccentric X-dir." : rdo_Lech_Y.Text = "Eccentric Y-dir." : rdo_Lech_X_Y.Text = "Biaxial eccentric" : cob_lop_duoi_x.Text = "Bottom layer in X-direction"
            btn_add_file.Text = "Add" : btn_edit_file.Text = "Edit"
            btn_ve_nhieu_mong.Text = "Draw Multiple" : btn_del.Text = "Del" : btn_3D.Text = "Create 3D"
            bt_delete_file.Text = "Delete" : btn_top.Text = "Top" : btn_view.Text = "View" : bt_delete_All_file.Text = "Delete All"
            btn_vemong.Text = "Draw 1 Plan" : btn_XuatMatCat.Text = "Draw Section" : btnGetKhoiLuong1.Text = "Export Quantity" : bDraw3dthep.Text = "3D Rebar"

            grCuTram.Text = "Timber Pile Information" : rdb_MongCuTram.Text = "Timber pile foundation" : rdb_MongDemCat.Text = "Sand cushion foundation" : rdb_MongThuong.Text = "Standard foundation" : cob_ThepDeCoNeo.Text = "Footing rebar with hooks" : cob_MongNhaCongNghiep.Text = "Industrial building foundation" : cob_ThepCotSoLe.Text = "Staggered column lap splice" : cob_Giang.Text = "Grade beam layout / height" : cob_HaiLopThepDe.Text = "Double layer footing rebar"
            TabPage1.Text = "Foundation - Column - Reinforcement" : Tab_tien_luong.Text = "Quantity Take-off" : TabPage2.Text = "Settings"
            tsb_zalo.Text = "Zalo" : tsb_facebook.Text = "Facebook" : tsb_youtube.Text = "Youtube" : tsb_web.Text = "sxCAD Website" : tsb_cad.Text = "AutoCAD" : tsb_link_video.Text = "Tutorial video link ..." : TS_OpenAI.Text = "Open File AI"
            ts_Open.Text = "Open" : ts_Save.Text = "Save"

        Else
            ' Vietnamese captions, assigned control for control in the same order as the English
            ' branch above.
            Button1.Text = "Lấy kích thước từ autoCAD" : CheckBox1.Text = "Số lượng có tính cả trục X"
            CheckBox2.Text = "Auto resize diameter of axis"
            GroupBox1.Text = "Cài đặt móng" : GroupBox12.Text = "Kích thước khác" : GroupBox2.Text = " Bố trí thép đế móng"
            GroupBox3.Text = "Bố trí thép cổ cột"
            GroupBox5.Text = "Cài đặt nhanh móng"
            Label1.Text = "(mm)" : Label2.Text = "- Lớp bê tông lót:" : Label3.Text = "(mm)" : Label4.Text = "- Cao đế móng(HDM) :" : Label5.Text = "(mm)" : Label6.Text = "- Cao cánh móng(HCM) :" : Label7.Text = "-" : Label8.Text = "- Cao cổ móng(HCOM) :" : Label9.Text = "(mm)" : Label10.Text = "(mm)" : Label11.Text = "(mm)" : Label12.Text = "- Vị trí trục Xcc :" : Label13.Text = "(mm)" : Label14.Text = "- Vị trí trục Ycc :" : Label15.Text = "(mm)" : Label16.Text = "- Cao độ giằng:" : Label17.Text = "Tên / số lượng:" : Label18.Text = "-" : Label19.Text = "(mm)" : Label20.Text = "- Cao độ nền:" : Label21.Text = "(mm)" : Label22.Text = "- Khoảng cách Y1 :" : Label23.Text = "- Lớp bảo vệ thép đế móng :" : Label24.Text = "(mm)" : Label25.Text = "(mm)" : Label26.Text = "- Kích thước móng (Xmong) :" : Label27.Text = "- Kích thước móng (Ymong) :" : Label28.Text = "- Cao Cổ cột / Cột:" : Label29.Text = "- Rộng Cổ cột / Cột:" : Label30.Text = "- Khoảng cách X1 :" : Label31.Text = "(mm)" : Label32.Text = "a" : Label33.Text = "f" : Label34.Text = "(mm)" : Label35.Text = "- Lớp bảo vệ thép cột:" : Label36.Text = "- Đường kính cừ tràm:" : Label37.Text = "- Chiều dài cừ tràm:" : Label38.Text = "- Mật độ cừ tràm:" : Label39.Text = "(mm)" : Label40.Text = "f" : Label41.Text = "a" : Label42.Text = "a" : Label43.Text = "(mm)" : Label44.Text = "f" : Label45.Text = "(cây / m2)" : Label46.Text = "(mm)" : Label47.Text = "- Dày lớp đệm cát:"
            Label48.Text = "Đường kính trục" : Label52.Text = "(mm)" : Label53.Text = "(mm)" : Label60.Text = "-" : Label62.Text = "(mm)" : Label63.Text = "- Cao độ tự nhiên:" : Label66.Text = "- Fa phương Y :" : Label67.Text = "(mm)" : Label70.Text = "(mm)" : Label73.Text = "- Fa phương X :" : Label79.Text = "f" : Label82.Text = "- Đường kính thép chính :" : Label84.Text = "- Số lượng thép phương Cy :" : Label85.Text = "- Số lượng thép phương Cx :" : Label88.Text = "- Đường kính đai :"
            lbl_dientich.Text = "- Tổng diện tích cốt thép đang sử dụng là : 0 cm2" : lbl_hamluong.Text = "- Hàm lượng cốt thép là : 0%" : lbl_SL.Text = "- Đang sử dụng : 0 thanh đường kính D0"
            rdo_Dung_Tam.Text = "Đúng tâm" : rdo_Lech_X.Text = "Lệch tâm phương X" : rdo_Lech_Y.Text = "Lệch tâm phương Y" : rdo_Lech_X_Y.Text = "Lệch 2 phương" : cob_lop_duoi_x.Text = "Thép lớp dưới theo phương X"
            btn_add_file.Text = "Thêm" : btn_edit_file.Text = "Sửa"
            btn_ve_nhieu_mong.Text = "Vẽ nhiều móng" : btn_del.Text = "Del" : btn_3D.Text = "Tạo 3D"
            bt_delete_file.Text = "Xóa" : btn_top.Text = "Top" : btn_view.Text = "View" : bt_delete_All_file.Text = "Xóa hết"
            btn_vemong.Text = "Vẽ MB 1 móng" : btn_XuatMatCat.Text = "Vẽ mặt cắt" : btnGetKhoiLuong1.Text = "Lấy khối lượng" : bDraw3dthep.Text = "3D thép"

            grCuTram.Text = "Thông tin cừ tràm" : rdb_MongCuTram.Text = "Móng có cừ tràm" : rdb_MongDemCat.Text = "Móng đệm cát" : rdb_MongThuong.Text = "Móng thường" : cob_ThepDeCoNeo.Text = "Thép đế móng có móc neo" : cob_MongNhaCongNghiep.Text = "Móng nhà công nghiệp" : cob_ThepCotSoLe.Text = "Thép cột nối so le" : cob_Giang.Text = "Bố trí giằng / cao giằng" : cob_HaiLopThepDe.Text = "Đế móng thép 2 lớp"
            TabPage1.Text = "Kích thước móng - Cổ cột - Bố trí thép" : Tab_tien_luong.Text = "Xuất khối lượng" : TabPage2.Text = "Cài đặt"
            tsb_zalo.Text = "Zalo" : tsb_facebook.Text = "Facebook" : tsb_youtube.Text = "Video Youtube" : tsb_web.Text = "Web sxCAD" : tsb_cad.Text = "AutoCAD" : tsb_link_video.Text = "Link video hướng dẫn  ..." : TS_OpenAI.Text = "Open File AI"
            ts_Open.Text = "Open" : ts_Save.Text = "Save"

        End If
    End Sub

    ''' <summary>
    ''' Closes the form before starting the 3D rebar model, so the command does not run with this
    ''' form still open.
    ''' </summary>
    Private Sub bDraw3dthep_Click(sender As Object, e As EventArgs) Handles bDraw3dthep.Click
        Me.Close()
        Call ModelRebarCmd.ModelRebarCmdMethod()
    End Sub

    ''' <summary>
    ''' Closes the form, then queues the TKL_VALLAVAN command in the active drawing. The trailing
    ''' space submits the command name like Enter. SendStringToExecute runs the string only after
    ''' this handler returns.
    ''' </summary>
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub

    Private Sub Label49_Click(sender As Object, e As EventArgs) Handles Label49.Click

    End Sub

    ''' <summary>
    ''' Only switches to the quantity tab; no quantities are computed here.
    ''' </summary>
    Private Sub btnGetKhoiLuong1_Click(sender As Object, e As EventArgs) Handles btnGetKhoiLuong1.Click
        TabControl1.SelectedTab = Tab_tien_luong

    End Sub


    ''' <summary>
    ''' Main draw action. It validates first, saves settings, then fills sys_MongDonNew under a
    ''' document lock, queues the draw command and closes. Any failed check returns before anything
    ''' is saved or drawn.
    ''' </summary>
    Private Sub btn_VeMongDon_Click(sender As Object, e As EventArgs) Handles btn_VeMongDon.Click
        ' When m.Kiem_Tra_Ban_Quyen99 returns False, the form m is shown modally and drawing stops
        ' without touching the inputs.
        Dim m As Active_main = New Active_main()
        If (Not m.Kiem_Tra_Ban_Quyen99()) Then
            Call Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(m)
            Return
        End If

        ' Runs before any input is validated, so it still happens when the bar counts below are
        ' rejected.
        Call Khoi_Tao_sxcad()

        ' Cx must parse as a whole number and be even. For example, "8" passes and "7" gets the
        ' even-number message. "8.5" or an empty box fails TryParse and gets the generic
        ' invalid-value message.
        Dim SL_CX As Integer
        If Integer.TryParse(txt_SL_Thep_Cx.Text, SL_CX) Then
            ' Kiểm tra số chẵn
            If (SL_CX Mod 2 <> 0) Then
                Call NorlazoLoi("Số lượng thép Cx phải là số chẵn !")
                Return
            End If
        Else
            Call NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Return
        End If

        ' Same rule for Cy. Both counts must pass before anything is saved.
        Dim SL_CY As Integer
        If Integer.TryParse(txt_SL_Thep_Cy.Text, SL_CY) Then
            ' Kiểm tra số chẵn
            If (SL_CY Mod 2 <> 0) Then
                Call NorlazoLoi("Số lượng thép Cy phải là số chẵn !")
                Return
            End If
        Else
            Call NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Return
        End If
        ' Settings are saved under the key "MONGDONNEW" only after both counts pass, so rejected
        ' input is never stored.
        Call SaveFormSertting(Me, "MONGDONNEW")
        ' The lock is held while the form is hidden and sys_MongDonNew is filled, and is released
        ' at End Using, after Close.
        Using EDs.DOC().LockDocument()
            Me.Hide()

            ' Check boxes are stored as 1 or 0 numbers rather than Booleans; the other flags below
            ' follow the same pattern.
            sys_MongDonNew.TuyenTinh_MD = If(cThepDaiShop.Checked, 1, 0)
            sys_MongDonNew.TenCK = txtName_md.Text
            sys_MongDonNew.SLCK = ToDouble(txtSL_md.Text, 0)

            ' Type code: 1 concentric, 2 eccentric in X, 3 eccentric in Y, 4 biaxial. The first
            ' checked button in that order wins. With none checked the code is 0, and the If chain
            ' below then sets no V or btl values, so sys_MongDonNew keeps whatever it held before.
            Dim LoaiMong As Double = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
            sys_MongDonNew.LoaiMong = LoaiMong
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

            sys_MongDonNew.Giang = If(cob_Giang.Checked, 1, 0)
            sys_MongDonNew.CDG = ToDouble(txt_CDG.Text, 0)
            sys_MongDonNew.Hg = ToDouble(txt_Hgiang.Text, 0)
            ' The general lean-concrete value; it is also copied to the per-side btl1–btl4 fields
            ' below, depending on the footing type.
            sys_MongDonNew.btl = ToDouble(txt_btl.Text, 0)
            sys_MongDonNew.bv = ToDouble(txt_bv.Text, 0)
            sys_MongDonNew.HaiLopThep = If(cob_HaiLopThepDe.Checked, 1, 0)
            sys_MongDonNew.NoiThepSoLe = If(cob_ThepCotSoLe.Checked, 1, 0)
            sys_MongDonNew.NhaCongNghiep = If(cob_MongNhaCongNghiep.Checked, 1, 0)

            sys_MongDonNew.ThepDeCoNeo = If(cob_ThepDeCoNeo.Checked, 1, 0)
            sys_MongDonNew.ThepDuoiX = If(cob_lop_duoi_x.Checked, 1, 0)

            ' Móng Cừ Tràm
            sys_MongDonNew.bvc = ToDouble(txt_bvc.Text, 0)
            ' Pile and sand-cushion settings come from two separate radio buttons, each stored as
            ' its own 1/0 flag.
            sys_MongDonNew.MongCuTram = If(rdb_MongCuTram.Checked, 1, 0)
            sys_MongDonNew.Lcu = ToDouble(txt_Lcu.Text, 0)
            sys_MongDonNew.DKcu = ToDouble(txt_DKcu.Text, 0)
            sys_MongDonNew.MatdoCu = ToDouble(txt_MatdoCu.Text, 0)
            sys_MongDonNew.DayDemCat = ToDouble(txt_DayDemCat.Text, 0)
            sys_MongDonNew.MongDemCat = If(rdb_MongDemCat.Checked, 1, 0)
            ' Thép
            sys_MongDonNew.SLfaCX = ToDouble(txt_SL_Thep_Cx.Text, 0)
            sys_MongDonNew.SLfaCY = ToDouble(txt_SL_Thep_Cy.Text, 0)
            sys_MongDonNew.DKfaC = ToDouble(txt_DK_Thep.Text, 0)
            sys_MongDonNew.DKdai = ToDouble(txt_FaDai.Text, 0)
            sys_MongDonNew.Adai = ToDouble(txt_aDai.Text, 0)
            sys_MongDonNew.DKfaX = ToDouble(txt_FaX.Text, 0)
            sys_MongDonNew.DKfaY = ToDouble(txt_FaY.Text, 0)
            ' SLfaX and SLfaY are taken from txt_a_X and txt_a_Y.
            sys_MongDonNew.SLfaX = ToDouble(txt_a_X.Text, 0)
            sys_MongDonNew.SLfaY = ToDouble(txt_a_Y.Text, 0)
            ' Đúng Tâm 
            ' lệch tâm X
            ' lệch tâm Y
            If (LoaiMong = 1) Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf (LoaiMong = 2) Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf (LoaiMong = 3) Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf (LoaiMong = 4) Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            End If
            ' Everything the form supplies is stored in sys_MongDonNew above before this command
            ' string is queued; the command runs after the handler finishes.
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("VEMONGDON_ALL_SXCAD ", True, False, False)
            ' Status message written to the command line of the active drawing.
            Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
            ' Closed inside the Using block, so the document lock is disposed only after the form
            ' has closed.
            Me.Close()
        End Using
    End Sub

End Class
''' <summary>
''' Footing data for one plan outline. The numeric fields start at 0 and Count starts at 1, so a
''' curve without matching extended data yields zero sizes with a count of 1.
''' </summary>
Public Class RecInfo
    Public CVS As New DBObjectCollection
    Public Curve As Autodesk.AutoCAD.DatabaseServices.Curve
    Public Count As Integer = 1
    Public Btl As Double = 0
    Public Xmong As Double = 0
    Public Ymong As Double = 0
    Public Hdm1 As Double = 0
    Public Hcm As Double = 0
    Public Hcom As Double = 0
    Public Xcot1 As Double = 0
    Public Ycot1 As Double = 0
    Public thep As Double = 0

    ''' <summary>
    ''' Everything except Curve stays at its default unless the curve has extended data registered
    ''' under APP_XDATA_MONG_DON_MB.
    ''' </summary>
    Sub New(cv As Curve)
        Me.Curve = cv

        If cv.GetXDataForApplication(APP_XDATA_MONG_DON_MB) IsNot Nothing Then
            Dim tv = cv.GetXDataForApplication(APP_XDATA_MONG_DON_MB).AsArray
            ' Indices 1 to 9 are read, so more than nine values are required. Index 0 is skipped;
            ' in AutoCAD extended data it holds the registered application name. A value that
            ' fails Double.TryParse leaves its field at 0.
            If tv.Length > 9 Then
                Double.TryParse(tv(1).Value.ToString, Btl)
                Double.TryParse(tv(2).Value.ToString, Xmong)
                Double.TryParse(tv(3).Value.ToString, Ymong)
                Double.TryParse(tv(4).Value.ToString, Hdm1)
                Double.TryParse(tv(5).Value.ToString, Hcm)
                Double.TryParse(tv(6).Value.ToString, Hcom)
                Double.TryParse(tv(7).Value.ToString, Xcot1)
                Double.TryParse(tv(8).Value.ToString, Ycot1)
                Double.TryParse(tv(9).Value.ToString, thep)
            End If

            ' When the outline has more than nine points, its geometry overrides the stored sizes.
            ' Xmong becomes the length from point 1 to point 2, and Ymong the length from point 0
            ' to point 1. Example: points (0,0), (0,1200), (1500,1200) give Ymong 1200 and Xmong
            ' 1500. This runs only when the extended data exists.
            Dim columnPts = Mat_Bang_Cot.Coords.Coordinates(cv)
            If columnPts.Count > 9 Then

                Xmong = columnPts(1).DistanceTo(columnPts(2))
                Ymong = columnPts(0).DistanceTo(columnPts(1))
            End If


        End If

    End Sub
    ''' <summary>
    ''' Builds a Mong_Don named "MĐ" from Count and the nine values, in the same order the
    ''' constructor reads them, and calls KL_MD on it before returning.
    ''' </summary>
    Public Function ToMong_Don() As Mong_Don
        Dim mong = New Mong_Don("MĐ", Count, Btl, Xmong, Ymong, Hdm1, Hcm, Hcom, Xcot1, Ycot1, thep)
        mong.KL_MD()
        Return mong
    End Function
    ''' <summary>
    ''' True when the other outline has the same footing sizes and steel (to 0.1), so both count as one footing type.
    ''' </summary>
    Public Function IsEquals(other As RecInfo) As Boolean
        ' Both arrays list the same nine fields in the same order, so Zip compares them pairwise.
        ' Count and Curve are not compared. Rounding applies to each value on its own: 1200.04 and
        ' 1199.96 both round to 1200.0 and match. 1200.06 and 1200.04 round to 1200.1 and 1200.0
        ' and do not match, even though they are only 0.02 apart.
        Dim a() As Double = {Btl, Xmong, Ymong, Hdm1, Hcm, Hcom, Xcot1, Ycot1, thep}
        Dim b() As Double = {other.Btl, other.Xmong, other.Ymong, other.Hdm1, other.Hcm, other.Hcom, other.Xcot1, other.Ycot1, other.thep}
        Return a.Zip(b, Function(x, y) Math.Round(x, 1) = Math.Round(y, 1)).All(Function(t) t)
    End Function


End Class
