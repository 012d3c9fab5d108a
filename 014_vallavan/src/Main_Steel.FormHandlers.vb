' Computes steel piece lengths and weights from text boxes, keeps the rows in ListView1, and
' saves, loads and draws that table. The TextChanged handlers form a chain: the built-up and
' other-steel calculators write a per-unit weight into txtTrongLuongM, whose own handler
' recomputes the piece weight. Length and count changes rebuild txtTongChieuDai before the piece
' weight that reads it. Combo box changes and tab Layout events switch which pictures and input
' panels are visible and copy the section name into CobQuyCach, which btnAdd requires. Rows are
' edited, deleted and reloaded into the boxes by selection, exported as '-'-joined lines to a .tha
' file and imported by splitting on '-'.
Imports System.IO

Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

    'TinhChieuDai
    Public Sub TinhTongChieuDaiThanh()
        ' Val reads only the leading number and gives 0 for empty or non-numeric text, so a blank
        ' count makes the total 0.
        ChieuDaiThanhH = Val(txtChieuDaiThanh.Text)
        SoLuongThanhH = Val(txtSoLuongThanh.Text)
        SoLuongCauKienN = Val(txtSoLuongCauKien.Text)
        ' Length divided by 1000, times bars, times parts, rounded to 2 places; for example 6000,
        ' 2 and 3 give 6000/1000*2*3 = 36.
        txtTongChieuDai.Text = Math.Round(ChieuDaiThanhH / 1000 * SoLuongThanhH * SoLuongCauKienN, 2)

    End Sub

    'TinhTrongLuongM
    Public Sub TinhTrongLuongCK()
        ' Both boxes hold numbers written in the current culture, so a decimal comma is read as
        ' the point Val expects.
        TrongLuongMM = Val(txtTrongLuongM.Text.Replace(",", "."))
        TongChieuDaiI = Val(txtTongChieuDai.Text.Replace(",", "."))
        ' Per-unit weight times total length, rounded to 2 places: 12.5 and 36 give 450. It reads
        ' the total back from txtTongChieuDai, so TinhTongChieuDaiThanh must run first whenever a
        ' length or count changes.
        txtTrongLuongCK.Text = Math.Round(TrongLuongMM * TongChieuDaiI, 2)
    End Sub

    Private Sub txtTrongLuongM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrongLuongM.TextChanged
        ' Every calculator that writes a new per-unit weight into txtTrongLuongM lands here, so
        ' the piece weight follows it automatically.
        TinhTrongLuongCK()
    End Sub

    Private Sub txtChieuDaiThanh_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChieuDaiThanh.TextChanged
        ' The total length is rebuilt first because TinhTrongLuongCK reads it back from
        ' txtTongChieuDai.
        TinhTongChieuDaiThanh()
        TinhTrongLuongCK()
    End Sub

    Private Sub txtSoLuongThanh_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSoLuongThanh.TextChanged
        TinhTongChieuDaiThanh()
        TinhTrongLuongCK()
    End Sub

    Private Sub txtSoLuongCauKien_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSoLuongCauKien.TextChanged
        TinhTongChieuDaiThanh()
        TinhTrongLuongCK()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' CobQuyCach gets the section name from the tab and combo handlers, so a row can only be
        ' added after a section has been chosen.
        If CobQuyCach.Text = "" Then
            MsgBox("Vui lòng chọn quy cách thép", MsgBoxStyle.Exclamation, "Thông báo.")
        Else
            AddList()
            ' After the row is added, the part number advances so the next row starts from the
            ' following number.
            TangTextbox()
        End If
    End Sub

    Private Sub Main_Steel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Create_Dim_Style_Sub()
        ' Details view with full-row select lets a click anywhere on a row select it, and the
        ' edit, delete and MouseClick handlers all work from SelectedItems.
        Me.ListView1.View = View.Details
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If ListView1.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.OkOnly, "Thông báo!")
            Exit Sub
        End If

        If ListView1.SelectedItems.Count <= 0 Then
            MsgBox("Chọn dòng cần sửa.", MsgBoxStyle.OkOnly, "Thông báo")
            Exit Sub
        End If

        ' Columns 0 to 6 of the first selected row are overwritten in the same order
        ' ListView1_MouseClick reads them. Columns 7 and 8, which the export also writes, are left
        ' as they were.
        ListView1.SelectedItems(0).Text = txtSoHieu.Text
        ListView1.SelectedItems(0).SubItems(1).Text = CobQuyCach.Text
        ListView1.SelectedItems(0).SubItems(2).Text = txtChieuDaiThanh.Text
        ListView1.SelectedItems(0).SubItems(3).Text = txtSoLuongThanh.Text
        ListView1.SelectedItems(0).SubItems(4).Text = txtSoLuongCauKien.Text
        ListView1.SelectedItems(0).SubItems(5).Text = txtTongChieuDai.Text
        ListView1.SelectedItems(0).SubItems(6).Text = txtTrongLuongCK.Text


    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If ListView1.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.OkOnly, "Thông báo!")
            Exit Sub
        End If
        If ListView1.SelectedItems.Count <= 0 Then
            MsgBox("Chọn dòng cần xóa.", MsgBoxStyle.OkOnly, "Thông báo")
            Exit Sub
        End If
        ' Only the first selected row is removed, even when several are selected.
        ListView1.Items.RemoveAt(ListView1.SelectedIndices(0))
        n -= 1
    End Sub

    Private Sub ListView1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick

        ' If several rows are selected, each one overwrites the boxes in turn and the last one
        ' wins. Setting the length and count boxes fires their handlers, which recompute the total
        ' and the weight. The stored total and weight are written last, so the row's own values
        ' are the ones left showing.
        For Each itm As ListViewItem In ListView1.SelectedItems
            txtSoHieu.Text = itm.SubItems(0).Text
            CobQuyCach.Text = itm.SubItems(1).Text
            txtChieuDaiThanh.Text = itm.SubItems(2).Text
            txtSoLuongThanh.Text = itm.SubItems(3).Text
            txtSoLuongCauKien.Text = itm.SubItems(4).Text
            txtTongChieuDai.Text = itm.SubItems(5).Text
            txtTrongLuongCK.Text = itm.SubItems(6).Text
        Next
    End Sub

    Public Sub TangTextbox()
        Dim sothutu As Single
        Dim a As Integer
        ' Val reads the number in txtSoHieu, and empty or non-numeric text counts as 0.
        ' Example: "5" becomes "6".
        sothutu = Val(txtSoHieu.Text)
        a = 1
        sothutu = sothutu + a
        txtSoHieu.Text = sothutu

    End Sub
    Private Sub txtDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TinhTongChieuDaiThanh()
        TinhTrongLuongCK()
    End Sub

    Private Sub txtDienTich_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TinhTongChieuDaiThanh()
        TinhTrongLuongCK()
    End Sub

    ''' <summary>
    ''' This hides the composite and other-steel pictures and shows only the picture for the checked section. If no
    ''' section is checked, the rolled pictures keep their current visibility.
    ''' </summary>
    Public Sub HienImg()
        Picth_L.Visible = False
        Picth_H.Visible = False
        Picth_T.Visible = False
        Picth_CU.Visible = False
        Picth_Hop.Visible = False
        PicThepOng.Visible = False
        PicThepBan.Visible = False
        PicThepTron.Visible = False
        If L.Checked = True Then
            PicL.Visible = True
            PicU.Visible = False
            PicI.Visible = False
            PicH.Visible = False

        ElseIf U.Checked = True Then
            PicL.Visible = False
            PicU.Visible = True
            PicI.Visible = False
            PicH.Visible = False

        ElseIf I.Checked = True Then
            PicL.Visible = False
            PicU.Visible = False
            PicI.Visible = True
            PicH.Visible = False
        ElseIf H.Checked = True Then
            PicL.Visible = False
            PicU.Visible = False
            PicI.Visible = False
            PicH.Visible = True
        Else

        End If
    End Sub


    Private Sub TabPage1_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles TabPage1.Layout
        ' Layout fires whenever this page lays out its controls, so each time it runs, the spec
        ' list is emptied and the built-up section name becomes the spec text.
        CobQuyCach.Items.Clear()
        CobQuyCach.Text = Cob_LoaiToHop.Text
        anh_2()
    End Sub

    Private Sub Cob_LoaiToHop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cob_LoaiToHop.TextChanged
        CobQuyCach.Text = Cob_LoaiToHop.Text
        anh_2()
        ' The name is copied before the weight is recomputed, so CobQuyCach matches the newly
        ' chosen shape.
        Tinh_Trong_Luong_Thep_To_Hop()

    End Sub

    ''' <summary>
    ''' Hides every rolled and other-steel picture, then shows only the built-up picture whose name
    ''' exactly matches Cob_LoaiToHop. Text matching none of the five names leaves the built-up
    ''' pictures as they were.
    ''' </summary>
    Public Sub anh_2()

        PicL.Visible = False
        PicU.Visible = False
        PicI.Visible = False
        PicH.Visible = False
        PicThepOng.Visible = False
        PicThepBan.Visible = False
        PicThepTron.Visible = False
        If Cob_LoaiToHop.Text = "Tổ hợp chữ L" Then
            Picth_L.Visible = True
            Picth_H.Visible = False
            Picth_T.Visible = False
            Picth_CU.Visible = False
            Picth_Hop.Visible = False
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ H" Then
            Picth_L.Visible = False
            Picth_H.Visible = True
            Picth_T.Visible = False
            Picth_CU.Visible = False
            Picth_Hop.Visible = False
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ T" Then
            Picth_L.Visible = False
            Picth_H.Visible = False
            Picth_T.Visible = True
            Picth_CU.Visible = False
            Picth_Hop.Visible = False
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ C/U" Then
            Picth_L.Visible = False
            Picth_H.Visible = False
            Picth_T.Visible = False
            Picth_CU.Visible = True
            Picth_Hop.Visible = False
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp hộp" Then
            Picth_L.Visible = False
            Picth_H.Visible = False
            Picth_T.Visible = False
            Picth_CU.Visible = False
            Picth_Hop.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Hides all rolled and built-up pictures, then shows the picture and input panel for the
    ''' chosen other-steel type, so only that type's dimension boxes are visible. Unmatched text
    ''' leaves those pictures and panels unchanged.
    ''' </summary>
    Public Sub HienAnh_3()
        PicL.Visible = False
        PicU.Visible = False
        PicI.Visible = False
        PicH.Visible = False
        Picth_L.Visible = False
        Picth_H.Visible = False
        Picth_T.Visible = False
        Picth_CU.Visible = False
        Picth_Hop.Visible = False


        If Cob_ThepKhac.Text = "Thép ống" Then
            PicThepOng.Visible = True
            PicThepBan.Visible = False
            PicThepTron.Visible = False
            Panel_ThepOng.Visible = True
            Panel_ThepBan.Visible = False
            Panel_ThepTron.Visible = False
        ElseIf Cob_ThepKhac.Text = "Thép bản" Then
            PicThepOng.Visible = False
            PicThepBan.Visible = True
            PicThepTron.Visible = False
            Panel_ThepOng.Visible = False
            Panel_ThepBan.Visible = True
            Panel_ThepTron.Visible = False
        ElseIf Cob_ThepKhac.Text = "Thép tròn" Then
            PicThepOng.Visible = False
            PicThepBan.Visible = False
            PicThepTron.Visible = True
            Panel_ThepOng.Visible = False
            Panel_ThepBan.Visible = False
            Panel_ThepTron.Visible = True
        End If
    End Sub

    Private Sub TabPage10_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles TabPage10.Layout
        ' This brings the rolled-section pictures back in line with the checked option on every
        ' layout pass of the page.
        HienImg()
    End Sub

    Private Sub TabPage2_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles TabPage2.Layout
        HienAnh_3()
        CobQuyCach.Items.Clear()
        CobQuyCach.Text = Cob_ThepKhac.Text

    End Sub

    Private Sub Cob_ThepKhac_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cob_ThepKhac.TextChanged
        HienAnh_3()
        CobQuyCach.Text = Cob_ThepKhac.Text
        ' Recomputes the per-unit weight for the chosen type. Choosing a plate also overwrites the
        ' bar length box, which sets off its own recalculation.
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    'tinhtrongluongM_tohop
    Public Sub Tinh_Trong_Luong_Thep_To_Hop()
        ' Each dimension is divided by 1000 inside the formulas, and the section area is
        ' multiplied by 7850 and rounded to 2 places. Text matching none of the five names leaves
        ' txtTrongLuongM unchanged.
        Dim B As Decimal = Val(txtth_B.Text)
        Dim H As Decimal = Val(txtth_H.Text)

        Dim TF As Decimal = Val(txtth_TF.Text)
        Dim TW As Decimal = Val(txtth_TW.Text)
        'Tinh trọng lượng m
        If Cob_LoaiToHop.Text = "Tổ hợp chữ L" Then
            ' L shape: one flange B×TF plus a web of height H−TF and thickness TW. Example with
            ' B=100, H=200, TF=10, TW=8: 0.1×0.01 + 0.19×0.008 = 0.00252, times 7850 is 19.782,
            ' shown as 19.78.
            Dim V = B / 1000 * TF / 1000 + (H / 1000 - TF / 1000) * TW / 1000
            Dim trongluongM_tohop = Math.Round(V * 7850, 2)
            txtTrongLuongM.Text = trongluongM_tohop.ToString
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ H" Then
            ' H shape: two flanges of B×TF plus a web of height H−2·TF between them. The C/U
            ' branch below uses the same formula.
            Dim V = (2 * B / 1000) * TF / 1000 + (H / 1000 - 2 * TF / 1000) * TW / 1000
            Dim trongluongM_tohop = Math.Round(V * 7850, 2)
            txtTrongLuongM.Text = trongluongM_tohop.ToString
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ T" Then
            Dim V = (B / 1000) * TF / 1000 + (H / 1000 - TF / 1000) * TW / 1000
            Dim trongluongM_tohop = Math.Round(V * 7850, 2)
            txtTrongLuongM.Text = trongluongM_tohop.ToString
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp chữ C/U" Then
            Dim V = (2 * B / 1000) * TF / 1000 + (H / 1000 - 2 * TF / 1000) * TW / 1000
            Dim trongluongM_tohop = Math.Round(V * 7850, 2)
            txtTrongLuongM.Text = trongluongM_tohop.ToString
        ElseIf Cob_LoaiToHop.Text = "Tổ hợp hộp" Then
            ' Box shape: two flanges plus two webs, each web of height H−2·TF and thickness TW.
            Dim V = (2 * B / 1000) * TF / 1000 + (2 * ((H / 1000 - 2 * TF / 1000) * TW / 1000))
            Dim trongluongM_tohop = Math.Round(V * 7850, 2)
            txtTrongLuongM.Text = trongluongM_tohop.ToString
        End If

    End Sub

    Private Sub txtth_B_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtth_B.TextChanged
        ' Any of the four dimension boxes reruns the calculation, and the new txtTrongLuongM value
        ' then flows on into the piece weight.
        Tinh_Trong_Luong_Thep_To_Hop()
    End Sub

    Private Sub txtth_H_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtth_H.TextChanged
        Tinh_Trong_Luong_Thep_To_Hop()
    End Sub

    Private Sub txtth_TF_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtth_TF.TextChanged
        Tinh_Trong_Luong_Thep_To_Hop()
    End Sub

    Private Sub txtth_TW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtth_TW.TextChanged
        Tinh_Trong_Luong_Thep_To_Hop()
    End Sub

    'Tinhtrongluongm_to khac
    Public Sub Tinh_Trong_Luong_Thep_To_Khac()
        ' All six dimensions are divided by 1000 up front, whichever type is chosen, and each
        ' branch then uses only its own.
        Dim Dkong As Decimal = Val(txtDKOng.Text) / 1000
        Dim Dayong As Decimal = Val(txtDayOng.Text) / 1000
        Dim Rongban As Decimal = Val(txt_RongBan.Text) / 1000
        Dim Daiban As Decimal = Val(txt_daiBan.Text) / 1000
        Dim Dayban As Decimal = Val(txt_DayBan.Text) / 1000
        Dim Dktron As Decimal = Val(txtDkTron.Text) / 1000
        If Cob_ThepKhac.Text = "Thép ống" Then
            ' Tube: the outer circle's area minus the inner circle of diameter D−2t. Example with
            ' D=100, t=5: π/4 × (0.01 − 0.0081) ≈ 0.0014923, times 7850 ≈ 11.71.
            Dim v As Decimal = (Math.PI * Dkong * Dkong / 4) - (Math.PI * (Dkong - 2 * Dayong) * (Dkong - 2 * Dayong) / 4)
            Dim trongluongM As Decimal = Math.Round(v * 7850, 2)
            txtTrongLuongM.Text = trongluongM
        ElseIf Cob_ThepKhac.Text = "Thép bản" Then
            ' Plate: width × thickness; 200 and 10 give 0.002, and 0.002 × 7850 = 15.7.
            Dim v = (Rongban * Dayban)
            Dim trongluongM As Decimal = Math.Round(v * 7850, 2)
            ' The plate length becomes the bar length before the per-unit weight is set. That
            ' fires the length handler first, and the later txtTrongLuongM change then recomputes
            ' the piece weight with both values in place.
            txtChieuDaiThanh.Text = Val(txt_daiBan.Text)
            txtTrongLuongM.Text = trongluongM.ToString
        ElseIf Cob_ThepKhac.Text = "Thép tròn" Then
            Dim v As Decimal = (Math.PI * Dktron * Dktron / 4)
            ' Round bar keeps 3 decimals: diameter 20 gives π/4 × 0.0004 ≈ 0.000314, times 7850 ≈
            ' 2.466.
            Dim trongluongM = Math.Round(v * 7850, 3)
            txtTrongLuongM.Text = trongluongM.ToString
        End If

    End Sub

    Private Sub txtDKOng_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDKOng.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    Private Sub txtDayOng_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDayOng.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    Private Sub txt_RongBan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_RongBan.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    Private Sub txt_daiBan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_daiBan.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    Private Sub txt_DayBan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DayBan.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDkTron.TextChanged
        Tinh_Trong_Luong_Thep_To_Khac()
    End Sub


    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim saveFile As New SaveFileDialog
        saveFile.Title = "Save file"
        ' The suggested file name is the part name in lower case.
        saveFile.FileName = txtTenCauKien.Text.ToLower
        saveFile.Filter = "File thống kê thép |*.tha"
        If saveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' False overwrites any existing file. The Finally block closes the writer even if
            ' writing a row throws.
            Dim sw As New IO.StreamWriter(saveFile.FileName, False)
            Try

            ' Each row becomes one line of nine cells joined by '-'. btnImport splits on the same
            ' character, so a saved row comes back with the same columns only while no cell text
            ' contains '-'.
            For Each itm As ListViewItem In ListView1.Items
                sw.Write(itm.SubItems(0).Text + "-")
                sw.Write(itm.SubItems(1).Text + "-")
                sw.Write(itm.SubItems(2).Text + "-")
                sw.Write(itm.SubItems(3).Text + "-")
                sw.Write(itm.SubItems(4).Text + "-")
                sw.Write(itm.SubItems(5).Text + "-")
                sw.Write(itm.SubItems(6).Text + "-")
                sw.Write(itm.SubItems(7).Text + "-")
                sw.Write(itm.SubItems(8).Text)
                sw.WriteLine()
            Next
            MsgBox("Export success", MsgBoxStyle.Information, "Thông báo")

            Finally
                sw.Close()
            End Try
        Else
            ' Cancelling the dialog reports failure, and nothing is written.
            MsgBox("Export not success", MsgBoxStyle.Exclamation, "Thông báo")

        End If
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim open As New OpenFileDialog
        open.Title = "Open file"
        open.FileName = ""
        open.Filter = "File thống kê thép |*.tha"
        If open.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim strdata() As String
            ' All lines are read at once and added after any rows already in the list, without
            ' clearing it.
            strdata = IO.File.ReadAllLines(open.FileName)
            For Each str As String In strdata
                Dim arrStr() As String
                arrStr = str.Split("-")
                ' The first piece becomes the row text and the rest become its sub-items in order.
                ' A line with fewer pieces gives a row with fewer columns, and an empty line gives
                ' a row with empty text.
                Dim line As New ListViewItem(arrStr)
                ListView1.Items.Add(line)
            Next
            MsgBox("Import success", MsgBoxStyle.Information, "Thông báo")
        Else
            MsgBox("Import not success", MsgBoxStyle.Exclamation, "Thông báo")

        End If
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' Process.Start passes the address to the system's default handler.
        System.Diagnostics.Process.Start("http://steeltools.example/sxcad.html")
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnVe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVe.Click
        Dim ACtive_main3 As New Active_main

        ' Drawing goes ahead only when Kiem_Tra_Ban_Quyen99 returns True. Otherwise a new
        ' Active_main form is shown modally through AutoCAD.
        Dim coBanQuyen = ACtive_main3.Kiem_Tra_Ban_Quyen99()
        If coBanQuyen = True Then

            ' From here on, any runtime error is skipped and the next line runs, so the form still
            ' closes even if picking or drawing fails.
            On Error Resume Next
            ' The form is hidden before ChonDiemChen prompts in AutoCAD and Steel_Statistics runs.
            Me.Hide()
            ChonDiemChen(Autodesk.AutoCAD.Geometry.Point3d.Origin, pt, "Chọn vị trí đặt bảng thống kê thép hình...")
            Steel_Statistics()

            Dim ed As Autodesk.AutoCAD.EditorInput.Editor
            ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' The message goes to the active document's command line, after the drawing step.
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")

            SetLayerColor_SETUP()
            Me.Close()
        Else
            Dim ACtive_main As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ACtive_main)

        End If
    End Sub
End Class
