Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The events of 014's Main_mong_don that no file handles: Closing (Load restores the settings), the
''' video link and the three pictures, the versions of the form in a .sxc file (DATA_VERSION,
''' PATH_FILE_USER_STORE, NameVersion, txtVersionName), the settings tab (colour panels, "Mặc định",
''' "Đồng ý"), "Vẽ nhiều móng" and the placement radios; with set_up_mong_lech and Lay_11Diem_DaiXY,
''' which its handlers call.
''' </summary>
Partial Public Class Main_mong_don

    Private Sub Main_mong_don_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        OpenBrowser(link_VMD)
    End Sub

    Private Sub Pic_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click, pic_youtube.Click, pic_zalo.Click
        OpenBrowser(If(sender Is Pic_facebook, link_FB, If(sender Is pic_youtube, link_YTB, link_ZL)))
    End Sub

    ''' <summary>A picture grows by a tenth under the mouse and gets its size back when it leaves.</summary>
    Private Sub Pic_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter, pic_youtube.MouseEnter, pic_zalo.MouseEnter
        Dim p As PictureBox = sender
        initialSize = p.Size
        p.Size += New Size(p.Width * 0.1, p.Height * 0.1)
    End Sub
    Private Sub Pic_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave, pic_youtube.MouseLeave, pic_zalo.MouseLeave
        CType(sender, PictureBox).Size = initialSize
    End Sub

    '----- Versions of the form in a .sxc file (mdl_new_open_save), named in txtVersionName -----
    Private Sub btn_save_file_Click(sender As Object, e As EventArgs) Handles btn_save_file.Click
        Dim d As New SaveFileDialog With {.Filter = "vallaVan files (*.sxc)|*.sxc", .DefaultExt = ".sxc", .AddExtension = True}
        If d.ShowDialog <> DialogResult.OK Then Exit Sub
        PATH_FILE_USER_STORE = d.FileName
        IO.File.WriteAllText(PATH_FILE_USER_STORE, "")
        txtVersionName.Text = KYHIEU & "1"
    End Sub

    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Dim msg = SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, txtVersionName.Text.Trim)
        If Not msg.Contains("OK") Then MessageBox.Show("Thông báo: " & msg, "Message") : Exit Sub
        ListVersions(PATH_FILE_USER_STORE)
        txtVersionName.Text = KYHIEU & msg.Split("|"c)(1)
    End Sub

    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click
        Dim d As New OpenFileDialog With {.Filter = "vallaVan files (*.sxc)|*.sxc", .CheckFileExists = True}
        If d.ShowDialog = DialogResult.OK Then ListVersions(d.FileName)
    End Sub

    ''' <summary>Lists the versions a .sxc file holds for this form (none in an empty one); PATH_FILE_USER_STORE becomes that file.</summary>
    Private Sub ListVersions(file As String)
        PATH_FILE_USER_STORE = file
        DATA_VERSION = If(OpenSettingAsVersion(file), New List(Of VerisonState)).Where(Function(v) v.FormName = Name).ToList()
        lvVersion.Items.Clear()
        DATA_VERSION.ForEach(Sub(v) lvVersion.Items.Add(v.Name))
    End Sub

    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged
        If Not e.IsSelected Then Exit Sub
        NameVersion = e.Item.Text
        RestoreSettingsToForm(Me, DATA_VERSION.First(Function(v) v.Name = NameVersion).ListVerison)
    End Sub

    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        If NameVersion = "" OrElse MessageBox.Show("Bạn có muốn xóa: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        If DeleteVerisonStateByName(PATH_FILE_USER_STORE, NameVersion) Then ListVersions(PATH_FILE_USER_STORE)
    End Sub

    '----- Settings tab: layer colours and drawing values under REGEDIT_MD -----
    ''' <summary>A panel takes the picked colour, kept as "R,G,B" under its RGB_ name (pn_BT as RGB_BT).</summary>
    Private Sub pn_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_BT.MouseClick, pn_DIM.MouseClick, pn_DUT.MouseClick,
            pn_KHAC.MouseClick, pn_MC.MouseClick, pn_TC.MouseClick, pn_TD.MouseClick, pn_TEXT.MouseClick, pn_TEXT_MC.MouseClick, pn_TRUC.MouseClick
        If ColorDialog1.ShowDialog <> DialogResult.OK Then Exit Sub
        Dim pn As Panel = sender, c = ColorDialog1.Color
        pn.BackColor = c
        Save_RGB_NAME_Regedit(pn.Name.Replace("pn_", "RGB_"), c.R & "," & c.G & "," & c.B)
    End Sub

    Private Sub btn_mac_dinh_md_Click(sender As Object, e As EventArgs) Handles btn_mac_dinh_md.Click
        Mac_Dinh_Mau()
        Open_Data_MAU()
    End Sub

    ''' <summary>"Đồng ý": the drawing values are kept under the names Open_Data_text reads, and the layers take the saved colours.</summary>
    Private Sub btn_DongY_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        For Each t In {txt_Neo_thep_MD, txt_thep_chan_Cot_MD, txt_baove_thep_MD, txt_hatch_bt_MD, txt_caochu_MD, txt_kc2dim_MD, txt_ky_hieu_rai_thep_MD}
            My.Computer.Registry.SetValue(REGEDIT_MD, t.Name.Substring(4), t.Text)
        Next
        SetLayerColor_MD()
    End Sub

    Private Sub btn_ve_nhieu_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_nhieu_mong.Click
        Chuan_Bi_Ve_MD()
        VeMbMD1()
    End Sub

    '----- Placement of the column -----
    Private Sub rdo_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Dung_Tam.CheckedChanged, rdo_Lech_X.CheckedChanged,
            rdo_Lech_Y.CheckedChanged, rdo_Lech_X_Y.CheckedChanged
        set_up_mong_lech()
    End Sub

    ''' <summary>
    ''' The column's far side from the axis (txt_X11, txt_Y11) is half the column; the axis (txt_Xcc1,
    ''' txt_Ycc1) is the footing's middle when centred, and on an offset side half the column from the
    ''' footing's edge, which puts the column against that edge (the case VeMbMD1 and XuatMongThongKe
    ''' draw when X1 = Xcc).
    ''' </summary>
    Sub set_up_mong_lech()
        txt_X11.Text = (Val(txt_Xcot1.Text) / 2).ToString
        txt_Y11.Text = (Val(txt_Ycot1.Text) / 2).ToString
        txt_Xcc1.Text = If(rdo_Lech_X.Checked Or rdo_Lech_X_Y.Checked, txt_X11.Text, (Val(txt_Xmong.Text) / 2).ToString)
        txt_Ycc1.Text = If(rdo_Lech_Y.Checked Or rdo_Lech_X_Y.Checked, txt_Y11.Text, (Val(txt_Ymong.Text) / 2).ToString)
    End Sub

    ''' <summary>
    ''' "Lấy kích thước từ autoCAD": eleven points picked on the drawn footing, as the prompts say: the
    ''' footing's and the column's lower-left and upper-right corners, the axis crossing, then the levels
    ''' (only their Y) 0.00, natural ground, neck bottom, flange, base and lean concrete bottom. Esc
    ''' leaves the boxes as they were.
    ''' </summary>
    Sub Lay_11Diem_DaiXY()
        Dim prompts() As String = {"Chọn góc dưới-trái móng", "Chọn góc trên-phải móng", "Chọn góc dưới-trái cổ cột",
            "Chọn góc trên-phải cổ cột", "Chọn giao điểm trục", "Chọn cao độ 0.00", "Chọn cao độ tự nhiên", "Chọn cao độ đáy cổ cột",
            "Chọn cao độ cánh móng", "Chọn cao độ đế móng", "Chọn cao độ đáy bê tông lót"}
        Dim p(10) As Point3d
        Me.Hide()
        For i = 0 To 10
            ChonDiemChen(Point3d.Origin, p(i), prompts(i))
            If SYS_GET_OUT2 Then Me.Show() : Exit Sub
        Next
        Dim d = Function(a As Double, b As Double) Math.Round(a - b, 0).ToString
        txt_Xmong.Text = d(p(1).X, p(0).X) : txt_Ymong.Text = d(p(1).Y, p(0).Y)
        txt_Xcot1.Text = d(p(3).X, p(2).X) : txt_Ycot1.Text = d(p(3).Y, p(2).Y)
        txt_Xcc1.Text = d(p(4).X, p(0).X) : txt_Ycc1.Text = d(p(4).Y, p(0).Y)
        txt_X11.Text = d(p(3).X, p(4).X) : txt_Y11.Text = d(p(3).Y, p(4).Y)
        txt_cao_do_tu_nhien.Text = d(p(5).Y, p(6).Y)
        txt_Hcom.Text = d(p(5).Y, p(7).Y)
        txt_Hcm.Text = d(p(7).Y, p(8).Y)
        txt_Hdm1.Text = d(p(8).Y, p(9).Y)
        txt_Btl.Text = d(p(9).Y, p(10).Y)
        Me.Show()
    End Sub
End Class
