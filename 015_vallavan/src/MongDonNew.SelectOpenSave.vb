Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class MongDonNew
  Inherits System.Windows.Forms.Form

  Private Sub lib_list_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lib_list.SelectedIndexChanged
    ' The footing is found by name with VB string equality, and the loop stops at the first match.
    ' Footings with the same name cannot be told apart, and only the first one is ever shown.
    Dim selectedMongName As String = lib_list.SelectedItem
    Dim selectedMong As VMDNew = Nothing
    For Each m_d As VMDNew In SYS_LIST_VMD_new
      If m_d.TenCK = selectedMongName Then
        selectedMong = m_d
        Exit For
      End If
    Next
    ' If no footing has the selected name, the controls keep the values of the previous selection.
    If selectedMong Is Nothing Then
      Exit Sub
    End If
    selectedMong.KL_VMD_new()
    With selectedMong
      'Đặt giá trị vào các TextBox tương ứng
      txtName_md.Text = .TenCK
      txtSL_md.Text = .SLMong
      'Đặt giá trị vào các RadioButton tương ứng
      Select Case .LoaiMong
        ' Only codes 1 to 4 are mapped. Any other value leaves the previously checked option in
        ' place.
        Case 1
          rdo_Dung_Tam.Checked = True
        Case 2
          rdo_Lech_X.Checked = True
        Case 3
          rdo_Lech_Y.Checked = True
        Case 4
          rdo_Lech_X_Y.Checked = True
      End Select
      txt_Xmong.Text = .Xm
      txt_Ymong.Text = .Ym
      txt_Xccot.Text = .Xccot
      txt_Yccot.Text = .Yccot
      txt_Xcot.Text = .Xc
      txt_Ycot.Text = .Yc
      txt_Hcom.Text = .Hcom
      txt_Hcm.Text = .Hcm
      txt_Hdm.Text = .Hdm
      txt_Xcc.Text = .Xcc
      txt_Ycc.Text = .ycc
      txt_X1.Text = .X1
      txt_Y1.Text = .Y1
      txt_CDN.Text = .CDN
      txt_CDTN.Text = .CDTN
      ' Flags are stored as numbers, and only a value of exactly 1 checks the box. Any other value
      ' clears it.
      If .Giang = 1 Then
        cob_Giang.Checked = True
      Else
        cob_Giang.Checked = False
      End If
      txt_CDG.Text = .CDG
      txt_Hgiang.Text = .Hg
      txt_btl.Text = .btl
      If .HaiLopThep = 1 Then
        cob_HaiLopThepDe.Checked = True
      Else
        cob_HaiLopThepDe.Checked = False
      End If
      If .NoiThepSoLe = 1 Then
        cob_ThepCotSoLe.Checked = True
      Else
        cob_ThepCotSoLe.Checked = False
      End If
      txt_bv.Text = .bv
      If .NhaCongNghiep = 1 Then
        cob_MongNhaCongNghiep.Checked = True
      Else
        cob_MongNhaCongNghiep.Checked = False
      End If
      If .ThepDeCoNeo = 1 Then
        cob_ThepDeCoNeo.Checked = True
      Else
        cob_ThepDeCoNeo.Checked = False
      End If
      If .ThepDuoiX = 1 Then
        cob_lop_duoi_x.Checked = True
      Else
        cob_lop_duoi_x.Checked = False
      End If
      txt_bvc.Text = .bvc
      If .MongCuTram = 1 Then
        rdb_MongCuTram.Checked = True
      Else
        rdb_MongCuTram.Checked = False
      End If
      txt_Lcu.Text = .Lcu
      txt_DKcu.Text = .DKcu
      txt_MatdoCu.Text = .MatdoCu
      txt_DayDemCat.Text = .DayDemCat
      If .MongDemCat = 1 Then
        rdb_MongDemCat.Checked = True
      Else
        rdb_MongDemCat.Checked = False
      End If


      txt_SL_Thep_Cx.Text = .SLfaCX
      txt_SL_Thep_Cy.Text = .SLfaCY
      txt_DK_Thep.Text = .DKfaC
      txt_FaDai.Text = .DKdai
      txt_aDai.Text = .Adai
      txt_FaX.Text = .DKfaX
      txt_FaY.Text = .DKfaY
      txt_a_X.Text = .SLfaX
      txt_a_Y.Text = .SLfaY
    End With
  End Sub

  Private Sub ts_Open_Click(sender As System.Object, e As System.EventArgs) Handles ts_Open.Click
    'Mở hộp thoại để lựa chọn tệp
    Dim openFileDialog As New OpenFileDialog()
    openFileDialog.Filter = "Móng đơn files (*.sxc)|*.sxc"
    openFileDialog.Multiselect = False
    'Kiểm tra nếu người dùng chọn tệp
    If openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
      ' The list is emptied after the file is read, so opening a file replaces the current
      ' footings instead of adding to them.
      Dim openedPath As String = openFileDialog.FileName
      Dim loaded As New List(Of VMDNew)
      Try
      'Đọc tất cả các dòng từ tệp vào mảng lines
      Dim lines As String() = System.IO.File.ReadAllLines(openedPath)
      For Each line As String In lines
        ' StringSplitOptions.None keeps empty fields, so each value stays at its fixed position
        ' even when a field is blank.
        Dim words = line.Split(New String() {"$"}, StringSplitOptions.None)
        ' Each line must hold at least 44 fields split on "$": the footing name, then 43 numbers
        ' read with CDbl in the current culture. Fields after the 44th are ignored. A shorter line
        ' or a non-numeric field throws here.
        Dim newObj As VMDNew = New VMDNew(words(0), CDbl(words(1)), CDbl(words(2)), CDbl(words(3)), CDbl(words(4)), CDbl(words(5)), CDbl(words(6)), CDbl(words(7)), CDbl(words(8)), CDbl(words(9)), CDbl(words(10)), CDbl(words(11)), CDbl(words(12)), CDbl(words(13)), CDbl(words(14)), CDbl(words(15)), CDbl(words(16)), CDbl(words(17)), CDbl(words(18)), CDbl(words(19)), CDbl(words(20)), CDbl(words(21)), CDbl(words(22)), CDbl(words(23)), CDbl(words(24)), CDbl(words(25)), CDbl(words(26)), CDbl(words(27)), CDbl(words(28)), CDbl(words(29)), CDbl(words(30)), CDbl(words(31)), CDbl(words(32)), CDbl(words(33)), CDbl(words(34)), CDbl(words(35)), CDbl(words(36)), CDbl(words(37)), CDbl(words(38)), CDbl(words(39)), CDbl(words(40)), CDbl(words(41)), CDbl(words(42)), CDbl(words(43)))
        ' Every loaded footing runs KL_VMD_new before it enters the list, the same call made again
        ' when it is selected.
        newObj.KL_VMD_new()
        loaded.Add(newObj)
      Next
      Catch ex As System.Exception
        MsgBox("Lỗi!" & vbLf & ex.Message)
        Exit Sub
      End Try
      SYS_LIST_VMD_new.Clear()
      For Each m_d As VMDNew In loaded
        SYS_LIST_VMD_new.Add(m_d)
      Next
      'Lưu đường dẫn tệp hiện tại
      currentFilePath = openedPath
      Me.Text = "sxCAD - Vẽ móng đơn xuất khối lượng  | www.altarix.com - " & System.IO.Path.GetFileName(currentFilePath)
      'Hiển thị danh sách đối tượng

      HienThiDanhSach_VMD()
    End If
  End Sub

  Private Sub ts_Save_Click(sender As System.Object, e As System.EventArgs) Handles ts_Save.Click
    ' An empty path means no file has been opened or saved yet, so the user must pick a location.
    If String.IsNullOrEmpty(currentFilePath) Then
      ' Nếu currentFilePath rỗng, tức là chưa được gán giá trị nào cả, nên hiển thị SaveFileDialog
      SaveMD_As()

    Else
      ' Nếu currentFilePath đã có giá trị, tức là đã được gán giá trị trước đó, nên ghi vào tệp tin này
      SaveMD(currentFilePath)
    End If
    ' If Save As was cancelled or the list was empty, the path is still empty and the title ends
    ' with no file name.
    Me.Text = "sxCAD - Vẽ móng đơn xuất khối lượng  | www.altarix.com - " & System.IO.Path.GetFileName(currentFilePath)

  End Sub
  ''' <summary>
  ''' Save As turns every footing into one line before it shows the dialog. When the list is empty
  ''' it shows a message and writes nothing. Cancelling the dialog leaves currentFilePath unchanged.
  ''' </summary>
  Public Sub SaveMD_As()

    ' Kiểm tra dữ liệu đầu vào
    If SYS_LIST_VMD_new.Count = 0 Then
      MsgBox("Bạn cần thêm móng trước khi lưu.", vbInformation, "Thông báo!")
      Exit Sub
    End If
    ' Khai báo biến mảng chứa chuỗi móng đã xuất hóa thành chuỗi
    Dim strmongs(0 To SYS_LIST_VMD_new.Count - 1) As String
    ' Duyệt qua từng móng và xuất hóa móng thành chuỗi
    For i As Integer = 0 To SYS_LIST_VMD_new.Count - 1
      Dim mong As VMDNew = SYS_LIST_VMD_new.Item(i)
      ' For the file to open again, each line must match the "$"-separated layout that
      ' ts_Open_Click reads.
      Dim strmong As String = mong.TongHopDuLieu()
      strmongs(i) = strmong
    Next
    Try
      Dim saveFileDialog As New SaveFileDialog()
      'Lọc theo tệp .sxc
      saveFileDialog.Filter = "Móng đơn files (*.sxc)|*.sxc"

      'Kiểm tra nếu người dùng chọn vị trí lưu file
      If saveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
        'Lưu đường dẫn tệp mới vào biến currentFilePath
        currentFilePath = saveFileDialog.FileName
        'Ghi toàn bộ file
        System.IO.File.WriteAllLines(currentFilePath, strmongs)
      End If
    Catch ex As System.Exception
      ' Dialog and write errors are shown to the user instead of being thrown, so the form stays
      ' open.
      MsgBox("Lỗi!" & vbLf & ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Save writes to the given path and never changes currentFilePath. WriteAllLines replaces any
  ''' existing content in that file.
  ''' </summary>
  Public Sub SaveMD(ByVal currentFilePath1 As String)

    ' Kiểm tra dữ liệu đầu vào
    If SYS_LIST_VMD_new.Count = 0 Then
      MsgBox("Bạn cần thêm móng trước khi lưu.", vbInformation, "Thông báo!")
      Exit Sub
    End If
    ' Khai báo biến mảng chứa chuỗi móng đã xuất hóa thành chuỗi
    Dim strmongs(0 To SYS_LIST_VMD_new.Count - 1) As String
    ' Duyệt qua từng móng và xuất hóa móng thành chuỗi
    For i As Integer = 0 To SYS_LIST_VMD_new.Count - 1
      Dim mong As VMDNew = SYS_LIST_VMD_new.Item(i)
      Dim strmong As String = mong.TongHopDuLieu()
      strmongs(i) = strmong
    Next
    Try
      'Ghi toàn bộ file
      System.IO.File.WriteAllLines(currentFilePath1, strmongs)
      ' Only this save shows a success message. Save As finishes without one.
      MsgBox("Lưu file thành công!", vbInformation, "Thông báo!")
    Catch ex As System.Exception
      MsgBox("Lỗi!" & vbLf & ex.Message)
    End Try
  End Sub
  Private Sub tsb_zalo_Click(sender As System.Object, e As System.EventArgs) Handles tsb_zalo.Click
    OpenBrowser(link_ZL)
  End Sub

  Private Sub tsb_facebook_Click(sender As System.Object, e As System.EventArgs) Handles tsb_facebook.Click
    OpenBrowser(link_FB)
  End Sub

  Private Sub tsb_youtube_Click(sender As System.Object, e As System.EventArgs) Handles tsb_youtube.Click
    OpenBrowser(link_YTB)
  End Sub

  Private Sub tsb_web_Click(sender As System.Object, e As System.EventArgs) Handles tsb_web.Click
    OpenBrowser(link_WB)
  End Sub
End Class
