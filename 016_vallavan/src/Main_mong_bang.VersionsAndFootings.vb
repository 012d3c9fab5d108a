Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.DocBangTongHopThep

Imports Newtonsoft.Json

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

#Region "Cac su kien"
    ''' <summary>
    ''' Whichever side is offset is locked to the edge-to-center distance, and the free side
    ''' defaults to 700. Offset on both sides locks both sides; the normal case frees both sides and
    ''' sets both to 700.
    ''' </summary>
    Public Sub Mong_bang_lech()

        If Lech_PHAI1.Checked = True Then

            txt_Trai.Text = txt_MepTraiDenTim.Text
            txt_Phai.Text = 700
            txt_Trai.Enabled = False
            txt_Phai.Enabled = True
        ElseIf Lech_TRAI1.Checked = True Then

            txt_Phai.Text = txt_MepTraiDenTim.Text
            txt_Trai.Text = 700
            txt_Phai.Enabled = False
            txt_Trai.Enabled = True

        ElseIf Lech_2_ben.Checked = True Then
            txt_Trai.Text = txt_MepTraiDenTim.Text
            txt_Phai.Text = txt_MepTraiDenTim.Text
            txt_Trai.Enabled = False
            txt_Phai.Enabled = False
        ElseIf Thong_thuong.Checked = True Then
            txt_Trai.Enabled = True
            txt_Phai.Enabled = True

            txt_Trai.Text = 700
            txt_Phai.Text = 700
        End If

    End Sub
    ''' <summary>
    ''' A radio switch raises CheckedChanged for both the button turned off and the button turned
    ''' on. Mong_bang_lech reads only the button that is currently checked, so running it twice
    ''' gives the same result.
    ''' </summary>
    Private Sub Lech_trai_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_PHAI1.CheckedChanged
        Mong_bang_lech()
        SHOW_ANH()
    End Sub

    Private Sub Thong_thuong_CheckedChanged(sender As Object, e As EventArgs) Handles Thong_thuong.CheckedChanged
        Mong_bang_lech()
        SHOW_ANH()
    End Sub

    Private Sub Lech_Phai_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_TRAI1.CheckedChanged
        Mong_bang_lech()
        SHOW_ANH()
    End Sub

    Private Sub Lech_2_ben_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_2_ben.CheckedChanged
        Mong_bang_lech()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs)
        View_AutoCAD()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs)

        Me.Close()
    End Sub


    Shared Sub customOverKill1()
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' OVERKILL runs on every object in the active drawing. Autodesk exceptions are ignored
            ' so the closing message is still written.
            doc.Editor.Command("._-OVERKILL", "_ALL", "", "")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        DOC().Editor.WriteMessage(vbLf & "sxCAD - contoso.example chúc bạn làm việc hiệu quả !")
    End Sub

    Private Sub txt_RongCotMB_TextChanged(sender As Object, e As EventArgs) Handles txt_RongCotMB.TextChanged
        Try
            Ycc.Text = txt_RongCotMB.Text
            ' The edge-to-center distance is half the column width, so 400 gives 200. The locked
            ' sides take the new half-width.
            txt_MepTraiDenTim.Text = CDbl(txt_RongCotMB.Text) / 2
            If Lech_PHAI1.Checked OrElse Lech_2_ben.Checked Then txt_Trai.Text = txt_MepTraiDenTim.Text
            If Lech_TRAI1.Checked OrElse Lech_2_ben.Checked Then txt_Phai.Text = txt_MepTraiDenTim.Text
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As InvalidCastException
        End Try
    End Sub

    Private Sub txtBD_TextChanged(sender As Object, e As EventArgs) Handles txtBD.TextChanged
        Try
            Xcc.Text = txtBD.Text
            txt_Btuong.Text = txtBD.Text
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub


    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub

    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs) Handles TS_sl_excel.Click
        OpenBrowser(link_htsale)
    End Sub

    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VMB)
    End Sub
    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

    Private Sub Main_mong_bang_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Form settings are saved under KYHIEU each time the form closes.
        SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub btn_Save_file_Click(sender As Object, e As EventArgs) Handles btn_save_file.Click
        Dim sfd_saveos = New SaveFileDialog()

        ' Set CAD-specific settings
        sfd_saveos.Filter = "sxCAD files (*.sxc)|*.sxc" ' Set file type filter
        sfd_saveos.Title = "Save sxCAD file"           ' Set dialog title
        sfd_saveos.DefaultExt = ".sxc"                 ' Set default extension
        sfd_saveos.AddExtension = True                 ' Automatically add extension

        ' Show the dialog and check if the user clicked "Save"
        If sfd_saveos.ShowDialog() = DialogResult.OK Then
            ' Access the file path the user selected
            PATH_FILE_USER_STORE = sfd_saveos.FileName

            ' Create an empty file at the selected path
            System.IO.File.WriteAllText(PATH_FILE_USER_STORE, "")

            ' WriteAllText with an empty string replaces any existing file, so versions stored in
            ' it are gone. Naming therefore restarts at 1.
            txtTenCauKien.Text = KYHIEU & "1"
        End If
    End Sub

    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Try
            ' Read the version name from the TextBox
            Dim versionName As String = txtTenCauKien.Text.Trim()

            ' Check if the version name is empty
            If String.IsNullOrEmpty(versionName) Then
                MsgBox("Bạn chưa nhập tên!", vbInformation, "Thông báo!")
                Return
            End If
            Dim result As String = SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, versionName)
            If result.Contains("OK") Then
                ' Call the module function to save and get the new counter if successful
                LoadDataToListView(PATH_FILE_USER_STORE)
                ' Success is detected by "OK" anywhere in the result. The part after the first "|"
                ' is the next counter, so "OK|2" sets the name to KYHIEU & "2".
                Dim parts() As String = result.Split("|"c) ' Split by "|"
                Dim newCounter As String = parts(1) ' "2"

                ' Set the next name as "tenmong" & new counter
                txtTenCauKien.Text = KYHIEU & newCounter
                MsgBox("Lưu xong!", vbInformation, "Thông báo!")
            Else
                System.Windows.Forms.MessageBox.Show("Thông báo: " & result, "Message")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Public Sub LoadDataToListView(fileName As String)

        Dim loaded = OpenSettingAsVersion(fileName)
        ' Check if the loaded data is valid and matches the form name
        Dim formName As String
        ' Only the first entry's FormName is checked against this form. On a mismatch the current
        ' file, its data and the list stay as they were. An empty file simply lists nothing, with
        ' no message.
        If loaded.Count > 0 Then
            formName = loaded.FirstOrDefault().FormName
            If formName <> Me.Name Then
                MsgBox("File không đúng định dạng!", MsgBoxStyle.MsgBoxHelp, "Thông báo!")
                Return
            End If
        End If
        lvVersion.Items.Clear()
        PATH_FILE_USER_STORE = fileName
        DATA_VERSION = loaded
        If DATA_VERSION.Count > 0 Then

            ' Add the Name to the first subitem of the ListViewItem
            For Each item As VerisonState In DATA_VERSION
                Dim lvItem As New System.Windows.Forms.ListViewItem(item.Name)
                lvVersion.Items.Add(lvItem)
            Next
        End If
    End Sub
    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click

        ' Any error from the dialog or the load jumps to L0 and ends the handler without a
        ' message.
        On Error GoTo L0

        ' Create the OpenFileDialog object
        Dim ofd_openos = New OpenFileDialog()


        ' Set CAD-specific settings
        ofd_openos.Filter = "sxCAD files (*.sxc)|*.sxc" ' Set file type filter
        ofd_openos.Title = "Open sxCAD file"           ' Set dialog title
        ofd_openos.DefaultExt = ".sxc"                 ' Set default extension
        ofd_openos.CheckFileExists = True              ' File must exist to open
        ofd_openos.CheckPathExists = True              ' Check if the path exists

        ' Show the dialog and check if the user clicked "Open"
        If ofd_openos.ShowDialog() = DialogResult.OK Then
            ' Access the file path the user selected
            Dim filePath As String = ofd_openos.FileName

            ' Perform further operations with the filePath here
            LoadDataToListView(filePath)
        End If

L0:
    End Sub

    ''' <summary>
    ''' NameVersion is set here only when an item is selected, and clearing the selection does not
    ''' reset it. Delete and edit act on the last name that was selected.
    ''' </summary>
    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged
        ' Get the index of the selected item in the ListView
        If lvVersion.SelectedItems.Count > 0 Then
            ' Retrieve the selected item
            Dim selectedItem As ListViewItem = lvVersion.SelectedItems(0)

            ' Get the name from the selected item
            NameVersion = selectedItem.SubItems(0).Text

            ' Find the corresponding state in DATA_VERSION
            Dim selectedState = DATA_VERSION.Where(Function(x) x.Name = NameVersion).FirstOrDefault()

            ' Restore settings to the form controls
            RestoreSettingsToForm(Me, selectedState.ListVerison)
        End If
    End Sub

    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click

        ' Check if an item is selected
        If lvVersion.SelectedItems.Count > 0 AndAlso Not String.IsNullOrEmpty(NameVersion) Then
            ' Show a confirmation messagebox
            Dim result As DialogResult = MessageBox.Show("Bạn có muốn xóa: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)

            ' Check the response from the user
            If result = DialogResult.Yes Then
                Dim isDeleted As Boolean = DeleteVerisonStateByName(PATH_FILE_USER_STORE, NameVersion)
                If isDeleted Then
                    MsgBox("Xóa thành công!", vbInformation, "Thông báo!")
                    LoadDataToListView(PATH_FILE_USER_STORE)
                Else
                    MsgBox("Xóa thất bại!", vbInformation, "Thông báo!")
                End If
            End If
        End If

    End Sub

    Private Sub Butsua_Click(sender As Object, e As EventArgs)
        If Not String.IsNullOrEmpty(NameVersion) Then
            ' Show a confirmation messagebox
            Dim result As DialogResult = MessageBox.Show("Bạn có muốn chỉnh sửa version tên: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)

            ' Check the response from the user
            If result = DialogResult.Yes Then
                Dim resultUpdate As String = UpdateSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, NameVersion)
                If resultUpdate.Contains("OK") Then
                    ' Reload data after updating the version
                    DATA_VERSION = OpenSettingAsVersion(PATH_FILE_USER_STORE)
                    MessageBox.Show("Cập nhật thành công")
                Else
                    MessageBox.Show("Cập nhật thất bại")
                End If
            End If
        End If
    End Sub

    Public Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim lmongs As List(Of MongBang) = TongHopMongs.TongHopMong(False)
        ' When no footing is found, the list box keeps its previous contents.
        If lmongs.Any Then
            TongHopMongs.Extent_Giang_mong(lmongs)
            lb_MB.DataSource = lmongs
            lb_MB.DisplayMember = "Name"
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lb_MB.SelectedIndexChanged
        If lb_MB.DataSource Is Nothing OrElse lb_MB.SelectedItem Is Nothing Then Exit Sub
        Dim ls = TryCast(lb_MB.SelectedItem, MongBang)
        If ls Is Nothing Then Exit Sub

        Dim tongDim As Double = 0
        ' Add to ListView
        Liv_MB.Items.Clear()
        ' Row 1 is the footing start at distance 0. Each later row adds its segment to a running
        ' total, so the last row's third column is the full length. For example, segments 3000 and
        ' 4500 give rows 0, 3000 and 7500, and Lm becomes 7500.
        Liv_MB.Items.Add(New ListViewItem(New String() {"1", "0", "0", (ls.B * 1000).ToString("0.##"), (ls.Dx * 1000).ToString("0.##")}))

        ' Duyệt qua BMS
        For Each md As MongBang In ls.BMS
            tongDim += md.RD.Measurement
            Liv_MB.Items.Add(New ListViewItem(New String() {ls.BMS.IndexOf(md) + 2, md.RD.Measurement.ToString("0.##"), tongDim.ToString("0.##"), (ls.B * 1000).ToString("0.##"), (ls.Dx * 1000).ToString("0.##")}))
        Next

        txtBD.Text = (1000 * ls.B).ToString("0.##")
        txtB.Text = (1000 * ls.W).ToString("0.##")
        txt_B1.Text = (1000 * ls.DWx).ToString("0.##")
        txtH1.Text = MyCommands._TaoMBWPF.tbH1.Text
        txtH2.Text = MyCommands._TaoMBWPF.tbH2.Text
        txtHD.Text = MyCommands._TaoMBWPF.tbHd.Text
        ' The minus sign converts the text to a number and negates it, so "1500" becomes -1500.
        ' Text that is not numeric throws here.
        txtCDM.Text = -MyCommands._TaoMBWPF.tbHdm.Text
        txt_Trai.Text = (1000 * ls.GetBT).ToString("0.##")
        txt_Phai.Text = (1000 * ls.GetBP).ToString("0.##")
        txtTenCauKien.Text = ls.Name
        txtSoLuong.Text = ls.Count
        ' Delta is shown as stored, without the ×1000 scaling applied to the other values.
        txt_MepTraiDenTim.Text = ls.Delta.ToString("0.##")


        SHOW_ANH()
    End Sub

    Private Sub btn_ve_toan_bo_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_toan_bo_mong.Click
        Khoi_Tao_sxcad()

        If lb_MB.Items.Count = 0 Then NorlazoLoi("Chưa có thông tin nhiều móng") : Exit Sub
        Dim Active = New Active_main()
        ' Nothing is drawn unless Kiem_Tra_Ban_Quyen99 passes; otherwise the Active_main dialog is
        ' shown instead.
        If Not Active.Kiem_Tra_Ban_Quyen99 Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Active) : Exit Sub
        Dim lanDauTien As Boolean = True
        ' Setting SelectedItem fires ListBox1_SelectedIndexChanged, which refills Liv_MB and the
        ' text boxes for this footing. That must happen before the last row is read as Lm and
        ' before the sections are drawn.
        For Each md As MongBang In lb_MB.DataSource
            lb_MB.SelectedItem = md
            If Liv_MB.Items.Count > 0 Then
                ' The text was written with the "0.##" format in the current culture, so
                ' Double.Parse reads it back in that same culture.
                Lm = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString())
                txtL.Text = Lm
            Else
                ' This footing has no length, so it is not drawn.
                MsgBox("Chưa có thông tin chiều dài móng!", MsgBoxStyle.ApplicationModal, "Thông báo")
                Continue For
            End If
            Me.Hide()
            If lanDauTien Then
                ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt móng băng ..."})
                lanDauTien = False
            Else
                ' Only the first footing asks for an insertion point. Each later footing is placed
                ' 10000 units below the previous one.
                pt = New Point3d(pt.X, pt.Y - 10000, 0)
            End If

            ' SYS_GET_OUT2 is checked after the point step; when it is set, the form comes back
            ' and the remaining footings are not drawn.
            If SYS_GET_OUT2 Then Me.Show() : Exit Sub
            MAT_CAT_NGANG()
            MAT_CAT_DOC_MB()


        Next

    End Sub

    Private Sub btn_lay_khoi_luong_Click(sender As Object, e As EventArgs) Handles btn_lay_khoi_luong.Click
        Dim SoLuong = 0
        MBS = TongHopMongs.TongHopMong(intersections_top, intersections_bot, SoLuong, False)
        If MBS.Any Then

            ' Only Yes reads the steel table. No and Cancel both skip it, and ThepSan keeps any
            ' value from an earlier run.
            If System.Windows.Forms.MessageBox.Show("Bạn có muốn đọc bảng thống kê thép hay không?", "Thông báo", MessageBoxButtons.YesNoCancel) = DialogResult.Yes Then
                'Khởi tạo danh sách thép
                ThepSan = DocBangTongHopThep.DocBangTH(Curs.Editor, "Bang tong hop Cot thep mong bang")
            End If
            Lay_khoi_luong_MB(MBS, intersections_top, intersections_bot, ThepSan, SoLuong)
        End If
    End Sub
    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        ' An empty DKL runs the quantity step first, before asking where to save.
        If DKL.Count = 0 Then btn_lay_khoi_luong_Click(Nothing, Nothing)
        Debug.Print(DKL.Count)
        Dim FileEsProPath = DuToan.Files.GetSavePath(Me.GetType.FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)
        ' A cancelled dialog gives Nothing or an empty path, and nothing is written.
        If FileEsProPath Is Nothing OrElse FileEsProPath = "" Then Exit Sub
        ' Check if the file exists
        If IO.File.Exists(FileEsProPath) Then
            ' Delete the file
            IO.File.Delete(FileEsProPath)
        End If
        If Not IO.File.Exists(FileEsProPath) Then
            ' DKL is written as a JSON array, replacing the file that was deleted just above.
            IO.File.WriteAllText(FileEsProPath, JsonConvert.SerializeObject(DKL))
        End If
    End Sub
#End Region

End Class
