''' <summary>
''' Settings dialog for the beam tools. Each text box is checked as it changes and falls back to its
''' SYS_ value. OK copies the boxes into the SYS_ values and the registry. Mặc định writes the
''' factory defaults and saves them at once.
''' </summary>
Public Class frmConfig_san
    Private Sub txtLov_top_TextChanged(sender As Object, e As EventArgs) Handles txtLov_top.TextChanged
        ' While SYS_Load_File_Status is True the check is skipped, so text filled in under that
        ' flag never raises the message. Every TextChanged handler below starts with this same
        ' guard.
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLov_top
            ' Val reads only the leading number, and CInt rounds half to even. "12abc" gives 12,
            ' "abc" and "" give 0, and "-0.5" gives 0. So empty or non-numeric text passes this >=
            ' 0 rule, and only a value rounding below zero is rejected.
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                ' Putting the last saved SYS_ value back raises TextChanged again, so the restored
                ' text goes through this same check. SelectAll makes the next keystroke replace
                ' it.
                .Text = SYS_Bar_Lov_Top
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtLov_Bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLov_Bottom.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLov_Bottom
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lov_Bottom
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtLoc_top_TextChanged(sender As Object, e As EventArgs) Handles txtLoc_top.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLoc_top
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Top
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtLoc_bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLoc_bottom.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLoc_bottom
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Bottom
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtLod_top_TextChanged(sender As Object, e As EventArgs) Handles txtLod_top.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLod_top
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Top
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtLod_bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLod_bottom.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLod_bottom
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Bottom
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtL_Add_TextChanged(sender As Object, e As EventArgs) Handles txtLo_Add.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtLo_Add
            If CInt(Val(.Text)) < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lo_Add
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Conke_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Conke_Fi.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Conke_Fi
            ' From here on the rule is > 0, so clearing the box or typing "0.5" (CInt gives 0) is
            ' rejected at once. Only the anchorage boxes above accept zero.
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_Fi
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Conke_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Conke_A.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Conke_A
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_A1
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Top_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Top_Fi.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Top_Fi
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Fi
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Top_Len_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Top_Len.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Top_Len
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Len
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Mid_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Fi.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Mid_Fi
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Fi
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Mid_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_A.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Mid_A
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_A
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Mid_Len_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Len.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Mid_Len
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Len
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Mid_Stirrup_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Stirrup_Fi.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Mid_Stirrup_Fi
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_Fi
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_Bar_Mid_Stirrup_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Stirrup_A.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Mid_Stirrup_A
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_A
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_STI_Sub_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_STI_Sub_Fi.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_STI_Sub_Fi
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_Fi
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_STI_Sub_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_STI_Sub_A.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_STI_Sub_A
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_A
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub


    Private Sub txtTypical_Bar_Bottom_Div_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Bottom_Div.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_Bar_Bottom_Div
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Div_Bottom
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtTypical_HoopL_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_HoopL.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTypical_HoopL
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Hoop_Lenght_Min
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub
    Private Sub txtTK_Chieu_dai_noi_chong_TextChanged(sender As Object, e As EventArgs) Handles txtTK_Chieu_dai_noi_chong.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtTK_Chieu_dai_noi_chong
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_TK_Chieu_dai_noi_chong
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtMISC_ASymbol_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_ASymbol.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtMISC_ASymbol
            ' Only empty text is rejected here. Any other length passes this check.
            If Len(.Text) = 0 Then
                MsgBox("Ký hiệu khoảng cách phải là 1 ký tự!", vbCritical, "Thông báo!")
                .Text = SYS_MISC_ASymbol
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    Private Sub txtMISC_Draw_Scale_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_Draw_Scale.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtMISC_Draw_Scale
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Draw_Scale
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The boxes are checked first, and on empty or non-numeric text nothing is assigned or saved.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        For Each t As TextBox In {txtLov_top, txtLov_Bottom, txtLoc_top, txtLoc_bottom, txtLod_top, txtLod_bottom, txtLo_Add, txtTypical_Conke_Fi, txtTypical_Conke_A, txtTypical_Bar_Top_Fi, txtTypical_Bar_Top_Len, txtTypical_Bar_Mid_Fi, txtTypical_Bar_Mid_A, txtTypical_Bar_Mid_Len, txtTypical_Bar_Mid_Stirrup_Fi, txtTypical_Bar_Mid_Stirrup_A, txtTypical_STI_Sub_Fi, txtTypical_STI_Sub_A, txtTypical_Bar_Bottom_Div, txtTypical_Bar_Div_Top_1, txtTypical_Bar_Div_Top_2, txtTypical_Bar_Div_Top_3, txtTypical_HoopL, txtTK_Chieu_dai_noi_chong, txtMISC_Draw_Scale, txtMISC_Ao, txtTypical_Bar_Mid_H}
            If Not IsNumeric(t.Text) Then
                MsgBox("Giá trị nhập cần là số", vbCritical, "Thông báo!")
                t.SelectAll()
                t.Focus()
                Exit Sub
            End If
        Next
        'lưu thông tin cấu hình và thoát
        SYS_Bar_Lov_Top = txtLov_top.Text
        SYS_Bar_Lov_Bottom = txtLov_Bottom.Text
        SYS_Bar_Loc_Top = txtLoc_top.Text
        SYS_Bar_Loc_Bottom = txtLoc_bottom.Text
        SYS_Bar_Lod_Top = txtLod_top.Text
        SYS_Bar_Lod_Bottom = txtLod_bottom.Text
        SYS_Bar_Lo_Add = txtLo_Add.Text

        ' 1 means the checkbox is ticked and 2 means it is not. Mặc định stores 2 and unticks it,
        ' so the two paths agree.
        If chkCachTinhNeo.Checked = True Then
            SYS_CACH_TINH_NEO = 1
        Else
            SYS_CACH_TINH_NEO = 2
        End If

        SYS_CONKE_Fi = txtTypical_Conke_Fi.Text
        SYS_CONKE_A1 = txtTypical_Conke_A.Text
        SYS_CONKE_ENABLE = cConKe.Checked

        SYS_Bar_Typical_Top_Fi = txtTypical_Bar_Top_Fi.Text
        SYS_Bar_Typical_Top_Len = txtTypical_Bar_Top_Len.Text

        SYS_Bar_Typical_Mid_Fi = txtTypical_Bar_Mid_Fi.Text
        SYS_Bar_Typical_Mid_A = txtTypical_Bar_Mid_A.Text
        SYS_Bar_Typical_Mid_Len = txtTypical_Bar_Mid_Len.Text
        SYS_Bar_Typical_Mid_Stirrup_Fi = txtTypical_Bar_Mid_Stirrup_Fi.Text
        SYS_Bar_Typical_Mid_Stirrup_A = txtTypical_Bar_Mid_Stirrup_A.Text
        SYS_STIRRUP_SUB_Fi = txtTypical_STI_Sub_Fi.Text
        SYS_STIRRUP_SUB_A = txtTypical_STI_Sub_A.Text

        SYS_Bar_Div_Bottom = txtTypical_Bar_Bottom_Div.Text
        SYS_Bar_Div_Top_1 = txtTypical_Bar_Div_Top_1.Text
        SYS_Bar_Div_Top_2 = txtTypical_Bar_Div_Top_2.Text
        SYS_Bar_Div_Top_3 = txtTypical_Bar_Div_Top_3.Text
        SYS_Hoop_Lenght_Min = txtTypical_HoopL.Text

        SYS_TK_Chieu_dai_noi_chong = txtTK_Chieu_dai_noi_chong.Text
        SYS_TK_Tru_BT_San = chkTK_Tru_BT_San.Checked

        SYS_Draw_Scale = txtMISC_Draw_Scale.Text
        SYS_MISC_ASymbol = txtMISC_ASymbol.Text
        SYS_Bar_Ao = txtMISC_Ao.Text
        SYS_Bar_Typical_Mid_H = txtTypical_Bar_Mid_H.Text
        ' Every SYS_ assignment above must stay before this call, and Mặc định follows the same
        ' order. The stirrup note, bulge-bar and dim settings that follow are written to the
        ' registry under REGEDIT_MD, separate from this call.
        Save_Config_Info()
        ' The four radio buttons share TabPage2, so at most one is checked. If none is checked,
        ' ghi_chu_the_dai_dam keeps its old registry value. The stored codes are exactly TREN,
        ' TREN2, DUOI and DUOI2.
        If chb_dai_tren_PA1.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "TREN")
        ElseIf chb_dai_tren_PA2.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "TREN2")
        ElseIf chb_dai_duoi_PA1.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI")
        ElseIf chb_dai_duoi_PA2.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI2")
        End If
        If cob_chong_phinh.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "YES")
        Else
            My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "NO")
        End If
        ' This is the only setting here kept both in a SYS_ value and in the registry, as the
        ' strings YES or NO.
        SYS_Dim_Add_Bottom = cob_dim_add_bottom.Checked
        My.Computer.Registry.SetValue(REGEDIT_MD, "dim_add_bottom", If(cob_dim_add_bottom.Checked, "YES", "NO"))
        ' Closing raises FormClosing, so the form layout is saved on this path too.
        Me.Close()
    End Sub

    ''' <summary>
    ''' No SYS_ value or registry entry is written on this path. Edits are dropped with the form.
    ''' </summary>
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub txtMISC_Ao_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_Ao.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With txtMISC_Ao
            If CInt(Val(.Text)) <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Ao
                .SelectAll()
                .Focus()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every default here passes its box's check, so no handler restores an old SYS_ value while
    ''' the boxes are being filled. The text boxes are set first, then the SYS_ values, then
    ''' everything is saved and the form closes without waiting for OK.
    ''' </summary>
    Private Sub bMacDinh_Click(sender As Object, e As EventArgs) Handles bMacDinh.Click
        'Gán giá trị mặc định và ghi vào file
        txtLov_top.Text = 30
        txtLov_Bottom.Text = 30
        txtLoc_top.Text = 30
        txtLoc_bottom.Text = 20
        txtLod_top.Text = 30
        txtLod_bottom.Text = 20
        txtLo_Add.Text = 10
        chkCachTinhNeo.Checked = False

        'Con kê
        txtTypical_Conke_Fi.Text = 25
        txtTypical_Conke_A.Text = 2000
        SYS_CONKE_ENABLE = True
        cConKe.Checked = True

        'Các thanh thép giữa dầm
        txtTypical_Bar_Top_Fi.Text = 14
        txtTypical_Bar_Top_Len.Text = 400

        txtTypical_Bar_Mid_Fi.Text = 14
        txtTypical_Bar_Mid_A.Text = 400
        txtTypical_Bar_Mid_Len.Text = 100

        txtTypical_Bar_Mid_Stirrup_Fi.Text = 8
        txtTypical_Bar_Mid_Stirrup_A.Text = 600

        txtTypical_STI_Sub_Fi.Text = 8
        txtTypical_STI_Sub_A.Text = 600

        txtTypical_Bar_Bottom_Div.Text = 8
        txtTypical_Bar_Div_Top_1.Text = 3
        txtTypical_Bar_Div_Top_2.Text = 4
        txtTypical_Bar_Div_Top_3.Text = 5
        txtTypical_HoopL.Text = 150

        txtTK_Chieu_dai_noi_chong.Text = 30
        chkTK_Tru_BT_San.Checked = True

        txtMISC_Draw_Scale.Text = 25
        txtMISC_ASymbol.Text = "a"
        txtMISC_Ao.Text = 25
        txtTypical_Bar_Mid_H.Text = 600
        ' Checking this radio button clears the other three in TabPage2. The matching DUOI2 is
        ' written to the registry below.
        chb_dai_duoi_PA2.Checked = True
        cob_chong_phinh.Checked = False
        SYS_Bar_Lov_Top = 30
        SYS_Bar_Lov_Bottom = 30
        SYS_Bar_Loc_Top = 30
        SYS_Bar_Loc_Bottom = 20
        SYS_Bar_Lod_Top = 30
        SYS_Bar_Lod_Bottom = 20
        SYS_Bar_Lo_Add = 10
        SYS_CACH_TINH_NEO = 2
        SYS_CONKE_Fi = 25
        SYS_CONKE_A1 = 2000

        SYS_Bar_Typical_Top_Fi = 14
        SYS_Bar_Typical_Top_Len = 400

        SYS_Bar_Typical_Mid_Fi = 14
        SYS_Bar_Typical_Mid_A = 400
        SYS_Bar_Typical_Mid_Len = 100
        SYS_Bar_Typical_Mid_Stirrup_Fi = 8
        SYS_Bar_Typical_Mid_Stirrup_A = 600

        SYS_STIRRUP_SUB_Fi = 8
        SYS_STIRRUP_SUB_A = 600

        SYS_Bar_Div_Bottom = 8
        SYS_Bar_Div_Top_1 = 3
        SYS_Bar_Div_Top_2 = 4
        SYS_Bar_Div_Top_3 = 5
        SYS_Hoop_Lenght_Min = 150
        SYS_TK_Chieu_dai_noi_chong = 30
        SYS_TK_Tru_BT_San = True

        SYS_Draw_Scale = 25
        SYS_MISC_ASymbol = "a"
        SYS_Bar_Ao = 25

        SYS_Bar_Typical_Mid_H = 600

        ' The defaults are saved here without OK being pressed, so closing after Mặc định cannot
        ' undo them.
        Save_Config_Info()
        My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI2")
        My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "NO")
        cob_dim_add_bottom.Checked = True
        SYS_Dim_Add_Bottom = True
        My.Computer.Registry.SetValue(REGEDIT_MD, "dim_add_bottom", "YES")
        Me.Close()
    End Sub

    Private Sub pic_sxCAD_Click(sender As Object, e As EventArgs) Handles pic_sxCAD.Click
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub
    ''' <summary>
    ''' One field is shared by all four logo pictures. Each MouseLeave restores whatever the latest
    ''' MouseEnter stored.
    ''' </summary>
    Private initialSize As Size

    Private Sub pic_sxCAD_MouseEnter(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseEnter
        initialSize = pic_sxCAD.Size ' Lưu kích thước ban đầu
        pic_sxCAD.Size += New Size(pic_sxCAD.Width * 0.1, pic_sxCAD.Height * 0.1) ' Tăng 10%
    End Sub

    Private Sub pic_sxCAD_MouseLeave(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseLeave
        pic_sxCAD.Size = initialSize ' Khôi phục kích thước ban đầu
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size ' Lưu kích thước ban đầu
        ' Each side grows by a tenth, converted to Integer. A 50 x 50 picture becomes 55 x 55. The
        ' size is taken before growing, so MouseLeave goes back to 50 x 50.
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1) ' Tăng 10%
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize ' Khôi phục kích thước ban đầu
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size ' Lưu kích thước ban đầu
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1) ' Tăng 10%
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize ' Khôi phục kích thước ban đầu
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size ' Lưu kích thước ban đầu
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1) ' Tăng 10%
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize ' Khôi phục kích thước ban đầu
    End Sub

    Private Sub frmConfig_san_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The saved layout is applied when the form loads. Its counterpart is written in
        ' FormClosing under SETUP_DAM.
        RestoreFormSetting(Me)
    End Sub

    Private Sub Main_mong_doi_FormClosing(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' This runs on every close path, including OK, Cancel and Mặc định, since each one calls
        ' Me.Close.
        SaveFormSertting(Me, "SETUP_DAM")
    End Sub

End Class
