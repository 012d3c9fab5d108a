' Loads, shows and saves the list of single footings kept in SYS_LIST_VMD_new, and opens external
' links from the toolbar. Opening a .sxc file parses each line into a VMDNew, calls KL_VMD_new on
' it and swaps the whole list in at once. Saving turns each item into one line through
' TongHopDuLieu and writes them in list order. Picking a name in lib_list copies the first footing
' with that name into the form's inputs. currentFilePath is shared state: open and Save As set it,
' and plain Save reuses it.
Imports System.IO

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    Private Sub lib_list_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lib_list.SelectedIndexChanged

        ' SelectedItem is turned into a String, so the lookup below matches on the text shown in
        ' the list.
        Dim selected_CK_Name As String = lib_list.SelectedItem

        ' Tìm đối tượng CauKien trong danh sách
        Dim found_VMD As VMDNew = Nothing
        ' This is a linear search that stops at the first match, so when two footings share a
        ' TenCK the later one can never be shown from the list.
        For Each item_VMD As VMDNew In SYS_LIST_VMD_new
            If item_VMD.TenCK = selected_CK_Name Then
                found_VMD = item_VMD
                Exit For
            End If
        Next

        ' Kiểm tra nếu không tìm thấy đối tượng nào
        If found_VMD Is Nothing Then
            ' Thoát khỏi chương trình con nếu không tìm thấy đối tượng
            Return
        End If

        ' KL_VMD_new is called before the fields are copied, which is the same step ts_Open_Click
        ' runs on every loaded item.
        found_VMD.KL_VMD_new()

        ' Tiến hành tải các thuộc tính của đối tượng CauKien vào Form
        With found_VMD
            '***********************************************************************************
            txtName_md.Text = .TenCK
            txtSL_md.Text = .SLMong
            '********************************************************************************************************
            Select Case .LoaiMong
                ' LoaiMong values 1 to 4 each check one radio button. Any other value checks none
                ' of them, and the radio buttons keep whatever state they already had.
                Case 1
                    rdo_Dung_Tam.Checked = True
                Case 2
                    rdo_Lech_X.Checked = True
                Case 3
                    rdo_Lech_Y.Checked = True
                Case 4
                    rdo_Lech_X_Y.Checked = True
            End Select
            '******************************************************************************************************
            txt_Xmong.Text = .Xm
            txt_Ymong.Text = .Ym
            '********************************************************************************************************
            txt_Xccot.Text = .Xccot
            txt_Yccot.Text = .Yccot
            txt_Xcot.Text = .Xc
            txt_Ycot.Text = .Yc
            txt_Hcom.Text = .Hcom
            txt_Hcm.Text = .Hcm
            txt_Hdm.Text = .Hdm
            '***********************************************************************************
            txt_Xcc.Text = .Xcc
            txt_Ycc.Text = .ycc
            txt_X1.Text = .X1
            txt_Y1.Text = .Y1
            '***********************************************************************************************************
            txt_CDN.Text = .CDN
            txt_CDTN.Text = .CDTN
            ' Each flag counts as on only when it equals 1. For example, Giang = 0 or Giang = 2
            ' both clear the box.
            If .Giang = 1 Then
                cob_Giang.Checked = True
            Else
                cob_Giang.Checked = False
            End If
            txt_CDG.Text = .CDG
            txt_Hgiang.Text = .Hg
            txt_btl.Text = .btl
            '****************************************************************************************************************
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
            '*************************************************************************************************************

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
            '****************************************************************************************************************
            txt_SL_Thep_Cx.Text = .SLfaCX
            txt_SL_Thep_Cy.Text = .SLfaCY
            txt_DK_Thep.Text = .DKfaC
            '*********************************************************************************************
            txt_FaDai.Text = .DKdai
            txt_aDai.Text = .Adai
            txt_FaX.Text = .DKfaX
            txt_FaY.Text = .DKfaY
            txt_a_X.Text = .SLfaX
            txt_a_Y.Text = .SLfaY
        End With

    End Sub


    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Dim openFileDiaLogModel As New OpenFileDialog With {
            .Filter = "Móng đơn files (*.sxc)|*.sxc",
            .Multiselect = False
        }
        ' Cancelling the dialog leaves the list, the path and the title unchanged.
        If openFileDiaLogModel.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The list is emptied after every line is read, so opening replaces the project rather than
        ' appending to it. If a line fails to parse, the list and the path stay as they were.
        Dim loaded As New List(Of VMDNew)
        Try
        Dim linesRead = File.ReadAllLines(openFileDiaLogModel.FileName)

        For Each lineRead In linesRead
            ' A line needs at least 44 "$"-separated fields: a name in x(0) and 43 numbers in x(1)
            ' to x(43). Fields past x(43) are ignored. A short or blank line throws
            ' IndexOutOfRangeException, which the Catch below reports.
            Dim x() As String = lineRead.Split(New String() {"$"}, StringSplitOptions.None)
            ' CDbl uses the current culture's number format, so the decimal separator in the file
            ' must match the machine that reads it.
            Dim VMDNew As New VMDNew(x(0), CDbl(x(1)), CDbl(x(2)), CDbl(x(3)), CDbl(x(4)), CDbl(x(5)), CDbl(x(6)), CDbl(x(7)), CDbl(x(8)), CDbl(x(9)), CDbl(x(10)), CDbl(x(11)), CDbl(x(12)), CDbl(x(13)), CDbl(x(14)), CDbl(x(15)), CDbl(x(16)), CDbl(x(17)), CDbl(x(18)), CDbl(x(19)), CDbl(x(20)), CDbl(x(21)), CDbl(x(22)), CDbl(x(23)), CDbl(x(24)), CDbl(x(25)), CDbl(x(26)), CDbl(x(27)), CDbl(x(28)), CDbl(x(29)), CDbl(x(30)), CDbl(x(31)), CDbl(x(32)), CDbl(x(33)), CDbl(x(34)), CDbl(x(35)), CDbl(x(36)), CDbl(x(37)), CDbl(x(38)), CDbl(x(39)), CDbl(x(40)), CDbl(x(41)), CDbl(x(42)), CDbl(x(43)))
            VMDNew.KL_VMD_new()
            loaded.Add(VMDNew)

        Next
        Catch ex As System.Exception
            ' The first bad line stops the whole load, and none of the lines before it are kept.
            MsgBox("Lỗi!" & vbLf & ex.Message)
            Exit Sub
        End Try
        ' An empty file gets here with nothing loaded, so it clears the current list.
        SYS_LIST_VMD_new.Clear()
        SYS_LIST_VMD_new.AddRange(loaded)
        currentFilePath = openFileDiaLogModel.FileName


        ' The title shows only the file name part of the path.
        Me.Text = "sxCAD - Vẽ móng đơn xuất khối lượng  | www.cadtools.example - " & Path.GetFileName(currentFilePath)
        HienThiDanhSach_VMD()

    End Sub


    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        ' Save As is used only when no file has been opened or saved yet. After that, Save writes
        ' straight to the remembered path and does not ask.
        If String.IsNullOrEmpty(currentFilePath) Then
            SaveMD_As()
        Else
            SaveMD(currentFilePath)
        End If
        ' This runs even when Save As was cancelled or the list was empty. If no path exists yet,
        ' Path.GetFileName returns Nothing and the title ends at the dash.
        Me.Text = "sxCAD - Vẽ móng đơn xuất khối lượng  | www.cadtools.example - " & Path.GetFileName(currentFilePath)
    End Sub


    ''' <summary>
    ''' Builds one line per footing through TongHopDuLieu, then asks for a file. ts_Open_Click reads
    ''' each line back as "$"-separated fields in the same order.
    ''' </summary>
    Public Sub SaveMD_As()

        If SYS_LIST_VMD_new.Count = 0 Then
            MsgBox("Bạn cần thêm móng trước khi lưu.", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        ' The lines are built before the dialog opens, so cancelling discards work that has
        ' already been done.
        Dim outputData(SYS_LIST_VMD_new.Count - 1) As String
        For i As Integer = 0 To SYS_LIST_VMD_new.Count - 1
            Dim VMDNew As VMDNew = SYS_LIST_VMD_new(i)
            Dim LineInput = VMDNew.TongHopDuLieu
            outputData(i) = LineInput
        Next


        Try
            Dim sfd As New SaveFileDialog With {
                .Filter = "Móng đơn files (*.sxc)|*.sxc"
            }
            If sfd.ShowDialog <> DialogResult.OK Then Exit Sub

            ' The path is set before the write, so if WriteAllLines fails, Save will later target
            ' the new file anyway.
            currentFilePath = sfd.FileName
            ' WriteAllLines replaces an existing file. Unlike SaveMD, no success message is shown
            ' here.
            File.WriteAllLines(currentFilePath, outputData)

        Catch ex As System.Exception
            MsgBox("Lỗi!" & vbLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Writes to the path that is passed in and leaves currentFilePath as it is. An empty list
    ''' stops here with a message and leaves the file untouched.
    ''' </summary>
    Public Sub SaveMD(currentFilePath1 As String)

        If SYS_LIST_VMD_new.Count = 0 Then
            MsgBox("Bạn cần thêm móng trước khi lưu.", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        Dim outputData(SYS_LIST_VMD_new.Count - 1) As String
        For i As Integer = 0 To SYS_LIST_VMD_new.Count - 1
            Dim VMDNew As VMDNew = SYS_LIST_VMD_new(i)
            Dim LineInput = VMDNew.TongHopDuLieu
            outputData(i) = LineInput
        Next


        Try
            File.WriteAllLines(currentFilePath1, outputData)
            MsgBox("Lưu file thành công!", MsgBoxStyle.Information, "Thông báo!")

        Catch ex As System.Exception
            MsgBox("Lỗi!" & vbLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each of these toolbar buttons only passes its stored link variable to OpenBrowser.
    ''' </summary>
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

End Class
