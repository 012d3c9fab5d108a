Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    Private Sub main_thang_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        KYHIEU = "TB"
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    Private Sub main_thang_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, KYHIEU)
    End Sub

    ''' <summary>
    ''' Picks the sizes of the checked type (Loai_Thang): the routine of the same number where there is
    ''' one; type 1, two flights like type 4, takes loai4's picks (L2* follows L2), type 3, with a middle
    ''' flight (H3) like type 2, takes loai2's.
    ''' </summary>
    Private Sub Laykichthuoc_Click(sender As Object, e As EventArgs) Handles Laykichthuoc.Click
        Select Case Loai_Thang()
            Case 2, 3 : thang_loai2_DaiXY()
            Case 5 : thang_loai5_DaiXY()
            Case 6 : thang_loai6_DaiXY()
            Case Else : thang_loai4_DaiXY()
        End Select
    End Sub

    ''' <summary>
    ''' 014's thirteen picks (its main_thang.PickDimensionsVersions.vb repeats loai4-6 of the built 015 copy, so it stays
    ''' out): L1-L3, B1-B3 as loai4, L2* from P8 down to P9, H1, H2, H3 from P10 up to P13.
    ''' </summary>
    Public Sub thang_loai2_DaiXY()
        Dim ed As Editor = DOC().Editor
        Dim wcs As Matrix3d = ed.CurrentUserCoordinateSystem
        Dim p(13) As Point3d, res As PromptPointResult = Nothing
        Me.Hide()
        For i = 1 To 13
            Dim opt As New PromptPointOptions(vbLf & "Chọn điểm P" & i)
            If i > 1 Then opt.BasePoint = res.Value
            res = ed.GetPoint(opt)
            If res.Status <> PromptStatus.OK Then Me.Show() : Exit Sub
            p(i) = res.Value.TransformBy(wcs)
            ed.WriteMessage(vbLf & "P" & i & "=" & p(i).ToString)
        Next
        Thang_L1.Text = Math.Round(p(2).Y - p(1).Y, 0).ToString
        Thang_L2.Text = Math.Round(p(3).Y - p(2).Y, 0).ToString
        Thang_L3.Text = Math.Round(p(4).Y - p(3).Y, 0).ToString
        Thang_B1.Text = Math.Round(p(5).X - p(4).X, 0).ToString
        Thang_B2.Text = Math.Round(p(6).X - p(5).X, 0).ToString
        Thang_B3.Text = Math.Round(p(7).X - p(6).X, 0).ToString
        Thang_L22.Text = Math.Round(p(8).Y - p(9).Y, 0).ToString
        Thang_H1.Text = Math.Round(p(11).Y - p(10).Y, 0).ToString
        Thang_H2.Text = Math.Round(p(12).Y - p(11).Y, 0).ToString
        Thang_H3.Text = Math.Round(p(13).Y - p(12).Y, 0).ToString
        Me.Show()
    End Sub

    '----------------------------- Versions of the form in a .sxc file (mdl_new_open_save) -----------------------------
    Private Sub btn_save_file_Click(sender As Object, e As EventArgs) Handles btn_save_file.Click
        Dim dialog As New SaveFileDialog With {.Filter = "vallaVan files (*.sxc)|*.sxc", .Title = "Save vallaVan file", .DefaultExt = ".sxc", .AddExtension = True}
        If dialog.ShowDialog = DialogResult.OK Then
            PATH_FILE_USER_STORE = dialog.FileName
            System.IO.File.WriteAllText(PATH_FILE_USER_STORE, "")
            Ten_Thang.Text = KYHIEU & "1"
        End If
    End Sub

    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Dim name As String = Ten_Thang.Text.Trim
        If String.IsNullOrEmpty(name) Then
            MsgBox("Bạn chưa nhập tên!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If
        Dim msg = SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, name)
        If msg.Contains("OK") Then
            LoadDataToListView(PATH_FILE_USER_STORE)
            Ten_Thang.Text = KYHIEU & msg.Split("|"c)(1)
            MsgBox("Lưu xong!", MsgBoxStyle.Information, "Thông báo!")
        Else
            MessageBox.Show("Thông báo: " & msg, "Message")
        End If
    End Sub

    Public Sub LoadDataToListView(fileName As String)
        lvVersion.Items.Clear()
        PATH_FILE_USER_STORE = fileName
        DATA_VERSION = OpenSettingAsVersion(fileName)
        If DATA_VERSION.Count = 0 Then Exit Sub
        If DATA_VERSION(0).FormName <> Me.Name Then
            MsgBox("File không đúng định dạng!", MsgBoxStyle.MsgBoxHelp, "Thông báo!")
            Exit Sub
        End If
        For Each state In DATA_VERSION
            lvVersion.Items.Add(state.Name)
        Next
    End Sub

    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click
        Dim dialog As New OpenFileDialog With {.Filter = "vallaVan files (*.sxc)|*.sxc", .Title = "Open vallaVan file", .DefaultExt = ".sxc", .CheckFileExists = True, .CheckPathExists = True}
        If dialog.ShowDialog = DialogResult.OK Then LoadDataToListView(dialog.FileName)
    End Sub

    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged
        If lvVersion.SelectedItems.Count = 0 Then Exit Sub
        NameVersion = lvVersion.SelectedItems(0).Text
        RestoreSettingsToForm(Me, DATA_VERSION.First(Function(x) x.Name = NameVersion).ListVerison)
    End Sub

    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        If String.IsNullOrEmpty(NameVersion) Then Exit Sub
        If MessageBox.Show("Bạn có muốn xóa: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        If DeleteVerisonStateByName(PATH_FILE_USER_STORE, NameVersion) Then
            MsgBox("Xóa thành công!", MsgBoxStyle.Information, "Thông báo!")
            LoadDataToListView(PATH_FILE_USER_STORE)
        Else
            MsgBox("Xóa thất bại!", MsgBoxStyle.Information, "Thông báo!")
        End If
    End Sub
End Class
