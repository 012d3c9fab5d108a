Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the footing, pedestal and elevation text boxes from nine points picked in the drawing.
    ''' The points are picked in the order of tb, and the formulas below depend on that order.
    ''' </summary>
    Public Sub Lay_9Diem_DaiXY()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' The form is hidden so the user can pick in the drawing. Both exit paths below show it
        ' again.
        Me.Hide()
        Dim ptUCS(8) As Point3d
        Dim tb() As String = {"Chọn góc dưới-trái móng",
                              "Chọn góc trên-phải móng",
                              "Chọn góc dưới-trái cổ cột",
                              "Chọn góc trên-phải cổ cột",
                              "Chọn cao độ 0.00",
                              "Chọn cao độ tự nhiên",
                              "Chọn cao độ đáy cổ cột",
                              "Chọn cao độ cánh móng",
                              "Chọn cao độ đế móng"}

        For i As Integer = 0 To 8
            Dim PTR9 As New PromptPointOptions(vbLf & tb(i))
            ' From the second pick on, the previous point becomes the base point, so a rubber-band
            ' line trails from it.
            If i > 0 Then
                PTR9.BasePoint = ptUCS(i - 1)
            End If
            Dim ptWCS As PromptPointResult = ed.GetPoint(PTR9)
            ' Cancelling any of the nine prompts shows the form again and returns before any text
            ' box is written. A partial pick sequence changes nothing.
            If ptWCS.Status <> PromptStatus.OK Then
                Me.Show()
                Exit Sub
            End If
            ' Editor.GetPoint returns coordinates in the current UCS, and they are kept so, so every
            ' difference below is measured along the UCS X and Y.
            ptUCS(i) =
                 ptWCS.Value
            ed.WriteMessage(vbLf & "P" & i + 1 & "=" & ptUCS(i).ToString())

        Next


        ' Plan sizes are the upper-right corner minus the lower-left corner. Picks at (1000,2000)
        ' and (3200,3800) give Xmong 2200 and Ymong 1800. Picking the corners in the other order
        ' gives negative sizes, which are written as they are. Math.Round with no mode rounds a
        ' midpoint to even, so 1250.5 becomes 1250.
        txt_Xmong.Text = Math.Round(ptUCS(1).X - ptUCS(0).X, 0).ToString
        txt_Ymong.Text = Math.Round(ptUCS(1).Y - ptUCS(0).Y, 0).ToString
        txt_Xccot.Text = Math.Round(ptUCS(3).X - ptUCS(2).X, 0).ToString
        txt_Yccot.Text = Math.Round(ptUCS(3).Y - ptUCS(2).Y, 0).ToString
        ' The elevation picks use only Y, so they have to be taken on a view where height runs
        ' along Y. With 0.00 at Y 5000, pedestal bottom at 3500, haunch at 3200 and base at 2800,
        ' the results are Hdm = 3200 − 2800 = 400, Hcm = 300 and Hcom = 5000 − 3500 = 1500.
        txt_Hdm.Text = Math.Round(ptUCS(7).Y - ptUCS(8).Y, 0).ToString
        txt_Hcm.Text = Math.Round(ptUCS(6).Y - ptUCS(7).Y, 0).ToString
        txt_Hcom.Text = Math.Round(ptUCS(4).Y - ptUCS(6).Y, 0).ToString
        ' Natural ground is measured downward from 0.00, so the value is positive when the ground
        ' lies below 0.00. With 0.00 at 5000 and ground at 4550, the result is 450.
        txt_CDTN.Text = Math.Round(ptUCS(4).Y - ptUCS(5).Y, 0).ToString
        ' X1 and Y1 are the offsets of the pedestal's lower-left corner from the footing's
        ' lower-left corner.
        txt_X1.Text = Math.Round(ptUCS(2).X - ptUCS(0).X, 0).ToString
        txt_Y1.Text = Math.Round(ptUCS(2).Y - ptUCS(0).Y, 0).ToString

        Me.Show()


    End Sub


    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Lay_9Diem_DaiXY()
    End Sub


    Private Sub btn_EN_VN_Click(sender As Object, e As EventArgs) Handles btn_EN_VN.Click
        ' The flag is flipped first. The saved value, the label texts and the button caption all
        ' read the new state.
        isEnglish = Not isEnglish ' Đảo trạng thái ngôn ngữ

        ' Đảo trạng thái ngôn ngữ và lưu vào Settings
        SaveSetting("vallaVan", "MongDonNew", "Language", If(isEnglish, "EN", "VI"))

        CapNhatNgonNgu() ' Gọi hàm để đặt lại văn bản cho các thành phần
        ' The button shows the code of the language it will switch to, not the language currently
        ' in use.
        btn_EN_VN.Text = If(isEnglish, "VI", "EN") ' Đặt lại tên cho nút
    End Sub

    ''' <summary>
    ''' Both branches must assign the same set of controls. A control that is set in only one branch
    ''' keeps the other language's text after a toggle.
    ''' </summary>
    Private Sub CapNhatNgonNgu()
        If isEnglish Then
            ' Thiết lập văn bản tiếng Anh cho các thành phần
            Button1.Text = "Get dimensions from AutoCAD" ' Nếu có button này
            CheckBox1.Text = "Include X-axis count" ' Nếu có checkbox này
            CheckBox2.Text = "Auto resize diameter of axis" ' Nếu có checkbox này

            GroupBox1.Text = "Foundation Settings"
            GroupBox12.Text = "Additional Dimensions"
            GroupBox2.Text = "Footing Reinforcement Layout"
            GroupBox3.Text = "Column Reinforcement Layout"
            GroupBox5.Text = "Quick Foundation Setup"

            Label1.Text = "(mm)" ' Đơn vị không cần dịch
            Label2.Text = "- Lean concrete layer:" ' "Lớp bê tông lót"
            Label3.Text = "(mm)" ' Đơn vị không cần dịch
            Label4.Text = "- Footing depth (HDM):" ' "Cao đế móng (HDM)"
            Label5.Text = "(mm)" ' Đơn vị không cần dịch
            Label6.Text = "- Haunch height (HCM):" ' "Cao cánh móng (HCM)"
            Label7.Text = "-" ' Ký tự không cần dịch
            Label8.Text = "- Pedestal height (HCOM):" ' "Cao cổ móng (HCOM)"
            Label9.Text = "(mm)" ' Đơn vị không cần dịch
            Label10.Text = "(mm)" ' Đơn vị không cần dịch
            Label11.Text = "(mm)" ' Đơn vị không cần dịch
            Label12.Text = "- Xcc axis offset:" ' "Vị trí trục Xcc"
            Label13.Text = "(mm)" ' Đơn vị không cần dịch
            Label14.Text = "- Ycc axis offset:" ' "Vị trí trục Ycc"
            Label15.Text = "(mm)" ' Đơn vị không cần dịch
            Label16.Text = "- Grade beam elevation:" ' "Cao độ giằng"
            Label17.Text = "Name / Quantity:" ' "Tên / số lượng"
            Label18.Text = "-" ' Ký tự không cần dịch
            Label19.Text = "(mm)" ' Đơn vị không cần dịch
            Label20.Text = "- Finished floor level:" ' "Cao độ nền"
            Label21.Text = "(mm)" ' Đơn vị không cần dịch
            Label22.Text = "- Y1 offset:" ' "Khoảng cách Y1"
            Label23.Text = "- Footing rebar cover:" ' "Lớp bảo vệ thép đế móng"
            Label24.Text = "(mm)" ' Đơn vị không cần dịch
            Label25.Text = "(mm)" ' Đơn vị không cần dịch
            Label26.Text = "- Foundation size (X):" ' "Kích thước móng (Xmong)"
            Label27.Text = "- Foundation size (Y):" ' "Kích thước móng (Ymong)"
            Label28.Text = "- Column/Pedestal height:" ' "Cao Cổ cột / Cột"
            Label29.Text = "- Column/Pedestal width:" ' "Rộng Cổ cột / Cột"
            Label30.Text = "- X1 offset:" ' "Khoảng cách X1"
            Label31.Text = "(mm)" ' Đơn vị không cần dịch
            Label32.Text = "a" ' Chữ cái không cần dịch
            Label33.Text = "f" ' Chữ cái không cần dịch
            Label34.Text = "(mm)" ' Đơn vị không cần dịch
            Label35.Text = "- Column rebar cover:" ' "Lớp bảo vệ thép cột"
            Label36.Text = "- Timber pile diameter:" ' "Đường kính cừ tràm"
            Label37.Text = "- Timber pile length:" ' "Chiều dài cừ tràm"
            Label38.Text = "- Pile density:" ' "Mật độ cừ tràm"
            Label39.Text = "(mm)" ' Đơn vị không cần dịch
            Label40.Text = "f" ' Chữ cái không cần dịch
            Label41.Text = "a" ' Chữ cái không cần dịch
            Label42.Text = "a" ' Chữ cái không cần dịch
            Label43.Text = "(mm)" ' Đơn vị không cần dịch
            Label44.Text = "f" ' Chữ cái không cần dịch
            Label45.Text = "(piles/m²)" ' "(cây / m2)"
            Label46.Text = "(mm)" ' Đơn vị không cần dịch
            Label47.Text = "- Sand cushion thickness:" ' "Dày lớp đệm cát"
            Label48.Text = "Axis diameter" ' "Đường kính trục"
            Label52.Text = "(mm)" ' Đơn vị không cần dịch
            Label53.Text = "(mm)" ' Đơn vị không cần dịch
            Label60.Text = "-" ' Ký tự không cần dịch
            Label62.Text = "(mm)" ' Đơn vị không cần dịch
            Label63.Text = "- Natural ground level:" ' "Cao độ tự nhiên"
            Label66.Text = "- As req. Y-dir.:" ' "Fa phương Y"
            Label67.Text = "(mm)" ' Đơn vị không cần dịch
            Label70.Text = "(mm)" ' Đơn vị không cần dịch
            Label73.Text = "- As req. X-dir.:" ' "Fa phương X"
            Label79.Text = "f" ' Chữ cái không cần dịch
            Label82.Text = "- Main rebar diameter:" ' "Đường kính thép chính"
            Label84.Text = "- No. of bars Y-dir. (Cy):" ' "Số lượng thép phương Cy"
            Label85.Text = "- No. of bars X-dir. (Cx):" ' "Số lượng thép phương Cx"
            Label88.Text = "- Stirrup diameter:" ' "Đường kính đai"

            ' These three labels are rewritten with zero values, so toggling the language clears
            ' any area, ratio or bar count that was on screen.
            lbl_dientich.Text = "- Total rebar area provided: 0 cm²" ' "Tổng diện tích cốt thép đang sử dụng là"
            lbl_hamluong.Text = "- Reinforcement ratio: 0%" ' "Hàm lượng cốt thép là"
            lbl_SL.Text = "- Using: 0 bars dia. D0" ' "Đang sử dụng"

            rdo_Dung_Tam.Text = "Concentric" ' "Đúng tâm"
            rdo_Lech_X.Text = "Eccentric X-dir." ' "Lệch tâm phương X"
            rdo_Lech_Y.Text = "Eccentric Y-dir." ' "Lệch tâm phương Y"
            rdo_Lech_X_Y.Text = "Biaxial eccentric" ' "Lệch 2 phương"

            cob_lop_duoi_x.Text = "Bottom layer in X-direction" ' "Thép lớp dưới theo phương X"

            btn_add_file.Text = "Add" ' "Thêm"
            btn_edit_file.Text = "Edit" ' "Sửa"
            btn_ve_nhieu_mong.Text = "Draw Multiple" ' "Vẽ nhiều móng"
            btn_del.Text = "Del" ' Không cần dịch
            btn_3D.Text = "Create 3D" ' "Tạo 3D"
            bt_delete_file.Text = "Delete" ' "Xóa"
            btn_top.Text = "Top" ' Không cần dịch
            btn_view.Text = "View" ' Không cần dịch
            bt_delete_All_file.Text = "Delete All" ' "Xóa hết"
            btn_vemong.Text = "Draw 1 Plan" ' "Vẽ MB 1 móng"
            btn_XuatMatCat.Text = "Draw Section" ' "Vẽ mặt cắt"
            btnGetKhoiLuong1.Text = "Export Quantity" ' "Lấy khối lượng"
            bDraw3dthep.Text = "3D Rebar" ' "3D thép"

            grCuTram.Text = "Timber Pile Information" ' "Thông tin cừ tràm"
            rdb_MongCuTram.Text = "Timber pile foundation" ' "Móng có cừ tràm"
            rdb_MongDemCat.Text = "Sand cushion foundation" ' "Móng đệm cát"
            rdb_MongThuong.Text = "Standard foundation" ' "Móng thường"

            cob_ThepDeCoNeo.Text = "Footing rebar with hooks" ' "Thép đế móng có móc neo"
            cob_MongNhaCongNghiep.Text = "Industrial building foundation" ' "Móng nhà công nghiệp"
            cob_ThepCotSoLe.Text = "Staggered column lap splice" ' "Thép cột nối so le"
            cob_Giang.Text = "Grade beam layout / height" ' "Bố trí giằng / cao giằng"
            cob_HaiLopThepDe.Text = "Double layer footing rebar" ' "Đế móng thép 2 lớp"

            TabPage1.Text = "Foundation - Column - Reinforcement" ' "Kích thước móng - Cổ cột - Bố trí thép"
            Tab_tien_luong.Text = "Quantity Take-off" ' "Xuất khối lượng"
            TabPage2.Text = "Settings" ' "Cài đặt"

            tsb_zalo.Text = "Zalo" ' Không cần dịch
            tsb_facebook.Text = "Facebook" ' Không cần dịch
            tsb_youtube.Text = "Youtube" ' "Video Youtube"
            tsb_web.Text = "vallaVan Website" ' "Web vallaVan"
            tsb_cad.Text = "AutoCAD" ' Không cần dịch
            tsb_link_video.Text = "Tutorial video link ..." ' "Link video hướng dẫn..."
            TS_OpenAI.Text = "Open File AI" ' Không cần dịch
            ts_Open.Text = "Open" ' Không cần dịch
            ts_Save.Text = "Save" ' Không cần dịch
        Else
            ' Thiết lập văn bản tiếng Việt cho các thành phần
            Button1.Text = "Lấy kích thước từ autoCAD" ' Nếu có button này
            CheckBox1.Text = "Số lượng có tính cả trục X" ' Nếu có checkbox này
            CheckBox2.Text = "Auto resize diameter of axis" ' Nếu có checkbox này

            GroupBox1.Text = "Cài đặt móng"
            GroupBox12.Text = "Kích thước khác"
            GroupBox2.Text = " Bố trí thép đế móng"
            GroupBox3.Text = "Bố trí thép cổ cột"
            GroupBox5.Text = "Cài đặt nhanh móng"

            Label1.Text = "(mm)" ' Đơn vị không cần dịch
            Label2.Text = "- Lớp bê tông lót:" ' "Lớp bê tông lót"
            Label3.Text = "(mm)" ' Đơn vị không cần dịch
            Label4.Text = "- Cao đế móng(HDM) :" ' "Cao đế móng (HDM)"
            Label5.Text = "(mm)" ' Đơn vị không cần dịch
            Label6.Text = "- Cao cánh móng(HCM) :" ' "Cao cánh móng (HCM)"
            Label7.Text = "-" ' Ký tự không cần dịch
            Label8.Text = "- Cao cổ móng(HCOM) :" ' "Cao cổ móng (HCOM)"
            Label9.Text = "(mm)" ' Đơn vị không cần dịch
            Label10.Text = "(mm)" ' Đơn vị không cần dịch
            Label11.Text = "(mm)" ' Đơn vị không cần dịch
            Label12.Text = "- Vị trí trục Xcc :" ' "Vị trí trục Xcc"
            Label13.Text = "(mm)" ' Đơn vị không cần dịch
            Label14.Text = "- Vị trí trục Ycc :" ' "Vị trí trục Ycc"
            Label15.Text = "(mm)" ' Đơn vị không cần dịch
            Label16.Text = "- Cao độ giằng:" ' "Cao độ giằng"
            Label17.Text = "Tên / số lượng:" ' "Tên / số lượng"
            Label18.Text = "-" ' Ký tự không cần dịch
            Label19.Text = "(mm)" ' Đơn vị không cần dịch
            Label20.Text = "- Cao độ nền:" ' "Cao độ nền"
            Label21.Text = "(mm)" ' Đơn vị không cần dịch
            Label22.Text = "- Khoảng cách Y1 :" ' "Khoảng cách Y1"
            Label23.Text = "- Lớp bảo vệ thép đế móng :" ' "Lớp bảo vệ thép đế móng"
            Label24.Text = "(mm)" ' Đơn vị không cần dịch
            Label25.Text = "(mm)" ' Đơn vị không cần dịch
            Label26.Text = "- Kích thước móng (Xmong) :" ' "Kích thước móng (Xmong)"
            Label27.Text = "- Kích thước móng (Ymong) :" ' "Kích thước móng (Ymong)"
            Label28.Text = "- Cao Cổ cột / Cột:" ' "Cao Cổ cột / Cột"
            Label29.Text = "- Rộng Cổ cột / Cột:" ' "Rộng Cổ cột / Cột"
            Label30.Text = "- Khoảng cách X1 :" ' "Khoảng cách X1"
            Label31.Text = "(mm)" ' Đơn vị không cần dịch
            Label32.Text = "a" ' Chữ cái không cần dịch
            Label33.Text = "f" ' Chữ cái không cần dịch
            Label34.Text = "(mm)" ' Đơn vị không cần dịch
            Label35.Text = "- Lớp bảo vệ thép cột:" ' "Lớp bảo vệ thép cột"
            Label36.Text = "- Đường kính cừ tràm:" ' "Đường kính cừ tràm"
            Label37.Text = "- Chiều dài cừ tràm:" ' "Chiều dài cừ tràm"
            Label38.Text = "- Mật độ cừ tràm:" ' "Mật độ cừ tràm"
            Label39.Text = "(mm)" ' Đơn vị không cần dịch
            Label40.Text = "f" ' Chữ cái không cần dịch
            Label41.Text = "a" ' Chữ cái không cần dịch
            Label42.Text = "a" ' Chữ cái không cần dịch
            Label43.Text = "(mm)" ' Đơn vị không cần dịch
            Label44.Text = "f" ' Chữ cái không cần dịch
            Label45.Text = "(cây / m2)" ' Đơn vị không cần dịch
            Label46.Text = "(mm)" ' Đơn vị không cần dịch
            Label47.Text = "- Dày lớp đệm cát:" ' "Dày lớp đệm cát"
            Label48.Text = "Đường kính trục" ' "Đường kính trục"
            Label52.Text = "(mm)" ' Đơn vị không cần dịch
            Label53.Text = "(mm)" ' Đơn vị không cần dịch
            Label60.Text = "-" ' Ký tự không cần dịch
            Label62.Text = "(mm)" ' Đơn vị không cần dịch
            Label63.Text = "- Cao độ tự nhiên:" ' "Cao độ tự nhiên"
            Label66.Text = "- Fa phương Y :" ' "Fa phương Y"
            Label67.Text = "(mm)" ' Đơn vị không cần dịch
            Label70.Text = "(mm)" ' Đơn vị không cần dịch
            Label73.Text = "- Fa phương X :" ' "Fa phương X"
            Label79.Text = "f" ' Chữ cái không cần dịch
            Label82.Text = "- Đường kính thép chính :" ' "Đường kính thép chính"
            Label84.Text = "- Số lượng thép phương Cy :" ' "Số lượng thép phương Cy"
            Label85.Text = "- Số lượng thép phương Cx :" ' "Số lượng thép phương Cx"
            Label88.Text = "- Đường kính đai :" ' "Đường kính đai"

            lbl_dientich.Text = "- Tổng diện tích cốt thép đang sử dụng là : 0 cm2" ' "Tổng diện tích cốt thép đang sử dụng là"
            lbl_hamluong.Text = "- Hàm lượng cốt thép là : 0%" ' "Hàm lượng cốt thép là"
            lbl_SL.Text = "- Đang sử dụng : 0 thanh đường kính D0" ' "Đang sử dụng"

            rdo_Dung_Tam.Text = "Đúng tâm" ' "Đúng tâm"
            rdo_Lech_X.Text = "Lệch tâm phương X" ' "Lệch tâm phương X"
            rdo_Lech_Y.Text = "Lệch tâm phương Y" ' "Lệch tâm phương Y"
            rdo_Lech_X_Y.Text = "Lệch 2 phương" ' "Lệch 2 phương"

            cob_lop_duoi_x.Text = "Thép lớp dưới theo phương X" ' "Thép lớp dưới theo phương X"

            btn_add_file.Text = "Thêm" ' "Thêm"
            btn_edit_file.Text = "Sửa" ' "Sửa"
            btn_ve_nhieu_mong.Text = "Vẽ nhiều móng" ' "Vẽ nhiều móng"
            btn_del.Text = "Del" ' Không cần dịch
            btn_3D.Text = "Tạo 3D" ' "Tạo 3D"
            bt_delete_file.Text = "Xóa" ' "Xóa"
            btn_top.Text = "Top" ' Không cần dịch
            btn_view.Text = "View" ' Không cần dịch
            bt_delete_All_file.Text = "Xóa hết" ' "Xóa hết"
            btn_vemong.Text = "Vẽ MB 1 móng" ' "Vẽ MB 1 móng"
            btn_XuatMatCat.Text = "Vẽ mặt cắt" ' "Vẽ mặt cắt"
            btnGetKhoiLuong1.Text = "Lấy khối lượng" ' "Lấy khối lượng"
            bDraw3dthep.Text = "3D thép" ' "3D thép"

            grCuTram.Text = "Thông tin cừ tràm" ' "Thông tin cừ tràm"
            rdb_MongCuTram.Text = "Móng có cừ tràm" ' "Móng có cừ tràm"
            rdb_MongDemCat.Text = "Móng đệm cát" ' "Móng đệm cát"
            rdb_MongThuong.Text = "Móng thường" ' "Móng thường"

            cob_ThepDeCoNeo.Text = "Thép đế móng có móc neo" ' "Thép đế móng có móc neo"
            cob_MongNhaCongNghiep.Text = "Móng nhà công nghiệp" ' "Móng nhà công nghiệp"
            cob_ThepCotSoLe.Text = "Thép cột nối so le" ' "Thép cột nối so le"
            cob_Giang.Text = "Bố trí giằng / cao giằng" ' "Bố trí giằng / cao giằng"
            cob_HaiLopThepDe.Text = "Đế móng thép 2 lớp" ' "Đế móng thép 2 lớp"

            TabPage1.Text = "Kích thước móng - Cổ cột - Bố trí thép" ' "Kích thước móng - Cổ cột - Bố trí thép"
            Tab_tien_luong.Text = "Xuất khối lượng" ' "Xuất khối lượng"
            TabPage2.Text = "Cài đặt" ' "Cài đặt"

            tsb_zalo.Text = "Zalo" ' Không cần dịch
            tsb_facebook.Text = "Facebook" ' Không cần dịch
            tsb_youtube.Text = "Video Youtube" ' "Video Youtube"
            tsb_web.Text = "Web vallaVan" ' "Web vallaVan"
            tsb_cad.Text = "AutoCAD" ' Không cần dịch
            tsb_link_video.Text = "Link video hướng dẫn  ..." ' "Link video hướng dẫn ..."
            TS_OpenAI.Text = "Open File AI" ' Không cần dịch
            ts_Open.Text = "Open" ' Không cần dịch
            ts_Save.Text = "Save" ' Không cần dịch
        End If
    End Sub




    Private Sub bDraw3dthep_Click(sender As Object, e As EventArgs) Handles bDraw3dthep.Click
        Me.Close()
        ModelRebarFoundation.ModelRebar.ModelRebarCmd.ModelRebarCmdMethod()
    End Sub

    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter. The command is only queued and runs after this handler
        ' returns, with echo off.
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub

    Private Sub Label49_Click(sender As Object, e As EventArgs) Handles Label49.Click

    End Sub

    Private Sub btnGetKhoiLuong1_Click(sender As Object, e As EventArgs) Handles btnGetKhoiLuong1.Click
        TabControl1.SelectedTab = Tab_tien_luong
    End Sub

    Private Sub btn_VeMongDon_Click(sender As Object, e As EventArgs) Handles btn_VeMongDon.Click
        Dim Frm_KH As Active_main = New Active_main()
        ' The licence check runs first. When it fails, only the activation dialog is shown, and
        ' nothing is validated, saved or drawn.
        If Frm_KH.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(Frm_KH) : Exit Sub
        End If
        Khoi_Tao_vallavan()

        Dim CxSo As Integer
        ' Both bar counts must parse as whole numbers and be even. An odd count, or text such as
        ' "4.0" that Integer.TryParse rejects, stops here before any setting is saved. Zero and
        ' negative even values pass this check.
        If Integer.TryParse(txt_SL_Thep_Cx.Text, CxSo) Then
            If CxSo Mod 2 <> 0 Then
                NorlazoLoi("Số lượng thép Cx phải là số chẵn !")
                Exit Sub
            End If
        Else
            NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Exit Sub
        End If

        Dim CySo As Integer
        If Integer.TryParse(txt_SL_Thep_Cy.Text, CySo) Then
            If CySo Mod 2 <> 0 Then
                NorlazoLoi("Số lượng thép Cy phải là số chẵn !")
                Exit Sub
            End If
        Else
            NorlazoLoi("Giá trị nhập vào không hợp lệ!")
            Exit Sub
        End If

        ' This runs only after both counts pass, so only input that cleared the checks is
        ' persisted.
        SaveFormSertting(Me, "MONGDONNEW")



        ' The document lock is held while sys_MongDonNew is filled. The drawing command queued
        ' below starts only after this handler has returned and the lock has been released.
        Using lockObj As DocumentLock = EDs.DOC().LockDocument()
            Me.Hide()

            sys_MongDonNew.TuyenTinh_MD = If(cThepDaiShop.Checked = True, 1, 0)
            sys_MongDonNew.TenCK = txtName_md.Text
            sys_MongDonNew.SLCK = ToDouble(txtSL_md.Text, 0)


            ' Codes are 1 concentric, 2 eccentric X, 3 eccentric Y, 4 biaxial, and 0 when no
            ' option is checked.
            Dim Loai_Mong As Double = If(rdo_Dung_Tam.Checked = True, 1, If(rdo_Lech_X.Checked = True, 2, If(rdo_Lech_Y.Checked = True, 3, If(rdo_Lech_X_Y.Checked = True, 4, 0))))


            sys_MongDonNew.LoaiMong = Loai_Mong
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

            sys_MongDonNew.Giang = If(cob_Giang.Checked = True, 1, 0)
            sys_MongDonNew.CDG = ToDouble(txt_CDG.Text, 0)

            sys_MongDonNew.Hg = ToDouble(txt_Hgiang.Text, 0)

            sys_MongDonNew.btl = ToDouble(txt_btl.Text, 0)

            sys_MongDonNew.bv = ToDouble(txt_bv.Text, 0)

            sys_MongDonNew.HaiLopThep = If(cob_HaiLopThepDe.Checked = True, 1, 0)
            sys_MongDonNew.NoiThepSoLe = If(cob_ThepCotSoLe.Checked = True, 1, 0)
            sys_MongDonNew.NhaCongNghiep = If(cob_MongNhaCongNghiep.Checked = True, 1, 0)
            sys_MongDonNew.ThepDeCoNeo = If(cob_ThepDeCoNeo.Checked = True, 1, 0)
            sys_MongDonNew.ThepDuoiX = If(cob_lop_duoi_x.Checked = True, 1, 0)

            sys_MongDonNew.bvc = ToDouble(txt_bvc.Text, 0)

            sys_MongDonNew.MongCuTram = If(rdb_MongCuTram.Checked = True, 1, 0)
            sys_MongDonNew.Lcu = ToDouble(txt_Lcu.Text, 0)
            sys_MongDonNew.DKcu = ToDouble(txt_DKcu.Text, 0)
            sys_MongDonNew.MatdoCu = ToDouble(txt_MatdoCu.Text, 0)
            sys_MongDonNew.DayDemCat = ToDouble(txt_DayDemCat.Text, 0)
            sys_MongDonNew.MongDemCat = If(rdb_MongDemCat.Checked = True, 1, 0)

            ' These reread the same text boxes that passed the even-number check above.
            sys_MongDonNew.SLfaCX = ToDouble(txt_SL_Thep_Cx.Text, 0)
            sys_MongDonNew.SLfaCY = ToDouble(txt_SL_Thep_Cy.Text, 0)

            sys_MongDonNew.DKfaC = ToDouble(txt_DK_Thep.Text, 0)

            sys_MongDonNew.DKdai = ToDouble(txt_FaDai.Text, 0)
            sys_MongDonNew.Adai = ToDouble(txt_aDai.Text, 0)
            sys_MongDonNew.DKfaX = ToDouble(txt_FaX.Text, 0)
            sys_MongDonNew.DKfaY = ToDouble(txt_FaY.Text, 0)


            sys_MongDonNew.SLfaX = ToDouble(txt_a_X.Text, 0)
            sys_MongDonNew.SLfaY = ToDouble(txt_a_Y.Text, 0)


            ' In the concentric case all four sides get 50 and the lean-concrete thickness.
            ' Eccentric X zeroes side 1, eccentric Y zeroes side 3, and biaxial zeroes both 1 and
            ' 3. With code 0 no branch runs, and V1–V4 and btl1–btl4 keep the values they held
            ' before.
            If Loai_Mong = 1 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf Loai_Mong = 2 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 50
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf Loai_Mong = 3 Then
                sys_MongDonNew.V1 = 50
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50
                sys_MongDonNew.btl1 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            ElseIf Loai_Mong = 4 Then
                sys_MongDonNew.V1 = 0
                sys_MongDonNew.V2 = 50
                sys_MongDonNew.V3 = 0
                sys_MongDonNew.V4 = 50

                sys_MongDonNew.btl1 = 0
                sys_MongDonNew.btl2 = ToDouble(txt_btl.Text, 0)
                sys_MongDonNew.btl3 = 0
                sys_MongDonNew.btl4 = ToDouble(txt_btl.Text, 0)
            End If



            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            ' The drawing command is only queued here. It starts after this handler finishes, so
            ' every field set above is already in place when it runs.
            doc.SendStringToExecute("VEMONGDON_ALL_VALLAVAN ", True, False, False)


            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")

            ' Closing the form inside the Using block still disposes the lock at End Using.
            Me.Close()
        End Using

    End Sub

End Class

''' <summary>
''' Holds one footing read back from a plan outline curve. Sizes come from the curve's XData, and
''' the plan sizes are replaced by outline distances when enough points are returned. Count starts
''' at 1.
''' </summary>
Public Class RecInfo
    Public CVS As DBObjectCollection = New DBObjectCollection
    Public Curve As Curve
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
    Public Sub New(cv As Curve)

        Curve = cv
        ' rd is Nothing when the curve carries no XData for this application. In that case every
        ' size stays 0 and the outline is not measured.
        Dim rd As ResultBuffer = cv.GetXDataForApplication(APP_XDATA_MONG_DON_MB)
        If rd IsNot Nothing Then
            Dim tv() As TypedValue = rd.AsArray()
            ' Entry 0 of an XData list is the registered application name, so the values start at
            ' index 1. A list with fewer than ten entries leaves all nine fields at 0.
            If tv.Length > 9 Then
                ' Double.TryParse writes 0 when it fails, so a malformed entry yields 0. ToString
                ' and TryParse both use the current culture, so a stored number reads back the
                ' same only under the same culture settings.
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
            ' This step runs only when XData exists. When more than nine points are returned, the
            ' plan X and Y sizes are taken from the outline geometry and override the XData
            ' values.
            Dim pl = Mat_Bang_Cot.Coords.Coordinates(cv)
            If pl.Count > 9 Then
                Xmong = pl(1).DistanceTo(pl(2))
                Ymong = pl(0).DistanceTo(pl(1))
            End If
        End If


    End Sub

    Function ToMong_Don() As mdl_class_CauKien.Mong_Don
        Dim mong As mdl_class_CauKien.Mong_Don = New mdl_class_CauKien.Mong_Don("MĐ", Count, Btl, Xmong, Ymong, Hdm1, Hcm, Hcom, Xcot1, Ycot1, thep)
        mong.KL_MD()
        Return mong
    End Function
End Class
