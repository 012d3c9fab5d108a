' Handles the form's side-offset options and its named saved versions. The four offset radio
' buttons drive Mong_bang_lech, which fills the left and right side values from the half-width in
' txt_MepTraiDenTim, and that half-width is derived from the column width textbox. Versions are
' kept in the file at PATH_FILE_USER_STORE: creating a file empties it, and adding or updating
' writes the current form state under a name. LoadDataToListView reads the file into DATA_VERSION
' and rebuilds lvVersion. Selecting a row sets NameVersion, which delete and update then act on,
' and restores that version's values into the form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Windows.Forms

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

#Region "Help-other"

    ''' <summary>
    ''' Sets the side values from whichever offset radio button is checked. A locked side takes the
    ''' half-width from txt_MepTraiDenTim, and a free side gets 700 and stays editable. For example,
    ''' with half-width 200 and Lech_PHAI1 checked, txt_Trai shows 200 locked and txt_Phai shows 700
    ''' editable; Lech_2_ben locks both sides at 200. If no button is checked, nothing changes.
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
        ElseIf (Thong_thuong.Checked = True) Then
            txt_Trai.Enabled = True
            txt_Phai.Enabled = True
            txt_Trai.Text = 700
            txt_Phai.Text = 700
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the side values first and the preview picture second, so the picture is drawn for
    ''' the values just set.
    ''' </summary>
    Private Sub Lech_trai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_PHAI1.CheckedChanged
        Mong_bang_lech()
        SHOW_ANH()
    End Sub

    Private Sub Thong_thuong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Thong_thuong.CheckedChanged
        Mong_bang_lech()


        SHOW_ANH()
    End Sub

    Private Sub Lech_Phai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_TRAI1.CheckedChanged
        Mong_bang_lech()

        SHOW_ANH()

    End Sub

    Private Sub Lech_2_ben_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_2_ben.CheckedChanged
        Mong_bang_lech()

    End Sub

    ''' <summary>
    ''' Hands control to View_AutoCAD.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Call View_AutoCAD()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the command-line form of OVERKILL on every object in the active drawing. The two empty
    ''' strings answer the remaining prompts with Enter, ending the selection and accepting the
    ''' option defaults.
    ''' </summary>
    Public Shared Sub customOverKill1()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Call doc.Editor.CommandOld("._-OVERKILL", "_ALL", "", "")
        doc.Editor.WriteMessage(vbLf & "vallaVan - cadtools.example chúc bạn làm việc hiệu quả !")
    End Sub

    ''' <summary>
    ''' Editing the width later does not call Mong_bang_lech, but the locked sides are refreshed
    ''' here with the new half-width.
    ''' </summary>
    Private Sub txt_RongCotMB_TextChanged(sender As Object, e As EventArgs) Handles txt_RongCotMB.TextChanged
        ' For example, a width of 400 gives a half-width of 200, which is copied into each side
        ' that the current offset option keeps locked. Text that is not a number makes CDbl throw.
        ' Ycc has already taken the new text by then, but the half-width and side values keep
        ' their old contents.
        Try
            Ycc.Text = txt_RongCotMB.Text
            txt_MepTraiDenTim.Text = CStr(CDbl(txt_RongCotMB.Text) / 2)
            If Lech_PHAI1.Checked OrElse Lech_2_ben.Checked Then txt_Trai.Text = txt_MepTraiDenTim.Text
            If Lech_TRAI1.Checked OrElse Lech_2_ben.Checked Then txt_Phai.Text = txt_MepTraiDenTim.Text
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Mirrors one input into two other fields so they stay equal to txtBD.
    ''' </summary>
    Private Sub txtBD_TextChanged(sender As Object, e As EventArgs) Handles txtBD.TextChanged
        Try

            Xcc.Text = txtBD.Text
            txt_Btuong.Text = txtBD.Text
        Catch ex As Exception

        End Try
    End Sub


    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub

    ''' <summary>
    ''' Saves the current size and grows the picture by a tenth of its width and height, so a 40 x
    ''' 40 box becomes 44 x 44. initialSize is shared by all four pictures, and each enter
    ''' overwrites it.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter

        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_vallaVan.Size
        ' Tăng kích thước của PictureBox
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    ''' <summary>
    ''' Restores the size saved by the most recent enter.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_vallaVan.Size = initialSize
    End Sub


    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_zalo.Size
        ' Tăng kích thước của PictureBox
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_youtube.Size
        ' Tăng kích thước của PictureBox
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = Pic_facebook.Size
        ' Tăng kích thước của PictureBox
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        Pic_facebook.Size = initialSize
    End Sub

#End Region

    ''' <summary>
    ''' Persists the form's control values under KYHIEU each time the form closes.
    ''' </summary>
    Private Sub Main_mong_bang_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub btn_Save_file_Click(sender As Object, e As EventArgs) Handles btn_save_file.Click
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "vallaVan files (*.sxc)|*.sxc"
        saveFileDialog1.Title = "Save vallaVan file"
        saveFileDialog1.DefaultExt = ".sxc"
        saveFileDialog1.AddExtension = True
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            PATH_FILE_USER_STORE = saveFileDialog1.FileName
            ' WriteAllText creates the chosen file, or replaces its contents if it already exists,
            ' so the new store starts with no versions. The suggested version name restarts at
            ' KYHIEU followed by 1.
            File.WriteAllText(PATH_FILE_USER_STORE, "")
            txtTenCauKien.Text = KYHIEU & "1"

        End If
    End Sub

    Public Sub LoadDataToListView(fileName As String)
        Dim FormName As String
        ' The path and DATA_VERSION are replaced only after the format check. A rejected file
        ' leaves the current file, its data and the list as they were.
        Dim loaded = OpenSettingAsVersion(fileName)
        ' Only the first entry's FormName is compared with this form's name. An empty result skips
        ' the check, so an empty file is still adopted, and the list is cleared.
        If loaded.Count > 0 Then
            FormName = loaded.FirstOrDefault.FormName
            If Not FormName = Me.Name Then
                MsgBox("File không đúng định dạng!", MsgBoxStyle.MsgBoxHelp, "Thông báo!")
                Exit Sub
            End If
        End If
        ' Past the check, the list, the store path and DATA_VERSION are all replaced together, so
        ' the list rows match DATA_VERSION one to one by name.
        lvVersion.Items.Clear()
        PATH_FILE_USER_STORE = fileName
        DATA_VERSION = loaded
        For Each chkbox In DATA_VERSION
            Dim I As New ListViewItem(chkbox.Name)
            lvVersion.Items.Add(I)
        Next
    End Sub

    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Try
            ' Trimming means a name made only of spaces is rejected like an empty one.
            Dim nameVersion = txtTenCauKien.Text.Trim()
            If String.IsNullOrEmpty(nameVersion) Then
                MsgBox("Bạn chưa nhập tên!", vbOKOnly + vbInformation, "Thông báo!")
                Exit Sub
            End If
            ' Saves the whole form state under the given name in the current store file. A result
            ' containing OK counts as success; any other text is shown as the error.
            Dim Error_Save = SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, nameVersion)
            If Error_Save.Contains("OK") Then
                ' Reloads from the file so the new version appears in the list and in
                ' DATA_VERSION.
                Call LoadDataToListView(PATH_FILE_USER_STORE)
                ' Takes the text after the first pipe as the next name suffix. For example, a
                ' result of OK|3 sets the name box to KYHIEU followed by 3.
                Dim the_sau As String = Error_Save.Split("|")(1)
                txtTenCauKien.Text = KYHIEU & the_sau
                MsgBox("Lưu xong!", vbOKOnly + vbInformation, "Thông báo!")
            Else
                MessageBox.Show("Thông báo: " & Error_Save, "Message")
            End If
        Catch ax As Exception

        End Try
    End Sub

    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "vallaVan files (*.sxc)|*.sxc"
        ofd.Title = "Open vallaVan file"
        ofd.DefaultExt = ".sxc"
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True
        If ofd.ShowDialog() = DialogResult.OK Then
            Dim fileName As String = ofd.FileName
            ' Load data to listview with fileName
            LoadDataToListView(fileName)
        End If
    End Sub

    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged
        If lvVersion.SelectedItems.Count > 0 Then
            Dim selected_item = lvVersion.SelectedItems(0)
            ' The first column holds the version name. NameVersion stays set after the selection
            ' is cleared, which is why delete also checks for a selected row.
            NameVersion = selected_item.SubItems(0).Text
            ' If names repeat, the first matching entry in DATA_VERSION is the one restored.
            Dim version = DATA_VERSION.Where(Function(x) x.Name = NameVersion).FirstOrDefault
            RestoreSettingsToForm(Me, version.ListVerison)
        End If

    End Sub

    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        ' Requires both a selected row and a remembered name before asking for confirmation.
        If lvVersion.SelectedItems.Count > 0 AndAlso Not String.IsNullOrEmpty(NameVersion) Then
            ' Ask to user
            Dim Result_Ask = MessageBox.Show("Bạn có muốn xóa: " & NameVersion & "?",
                                             "Thông báo", MessageBoxButtons.YesNo)
            If Result_Ask = DialogResult.Yes Then
                Dim result = DeleteVerisonStateByName(PATH_FILE_USER_STORE, NameVersion)
                If result Then
                    MsgBox("Xóa thành công!", vbOKOnly + vbInformation, "Thông báo!")
                    ' Rebuilds the list and DATA_VERSION from the file, so the deleted name
                    ' disappears from both.
                    LoadDataToListView(PATH_FILE_USER_STORE)
                Else
                    MsgBox("Xóa thất bại!", vbOKOnly + vbInformation, "Thông báo!")

                End If
            End If
        End If
    End Sub

    Private Sub Butsua_Click(sender As Object, e As EventArgs)
        If Not String.IsNullOrEmpty(NameVersion) Then
            ' Ask to user
            Dim Result_Ask = MessageBox.Show("Bạn có muốn chỉnh sửa version tên: " & NameVersion & "?",
                                             "Thông báo", MessageBoxButtons.YesNo)
            If Result_Ask = DialogResult.Yes Then
                ' Overwrites the stored state of the version named NameVersion with the form's
                ' current values.
                Dim Error_Save = UpdateSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, NameVersion)
                If Error_Save.Contains("OK") Then
                    ' Rereads the file so that selecting this version again restores the updated
                    ' values. The list itself is not rebuilt because the names are unchanged.
                    DATA_VERSION = OpenSettingAsVersion(PATH_FILE_USER_STORE)
                    MessageBox.Show("Cập nhật thành công")
                Else
                    MessageBox.Show("Cập nhật thất bại")
                End If
            End If
        End If
    End Sub
End Class
