Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    Private Sub Thang_L2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Thang_L2.TextChanged
        Thang_L22.Text = Thang_L2.Text
    End Sub


    '1. doan hien thi,an thang dung,thang xoan,thang chu U,thang zic zac

    Public Sub hinh_anh_thang()
        If thang_loai1.Checked = True Then
            thang_loai_1.Visible = True
            thang_loai_2.Visible = False
            thang_loai_3.Visible = False
            thang_loai_4.Visible = False
            loai_zic_1.Visible = False
            loai_zic_2.Visible = False

        ElseIf thang_loai2.Checked = True Then
            thang_loai_1.Visible = False
            thang_loai_2.Visible = True
            thang_loai_3.Visible = False
            thang_loai_4.Visible = False
            loai_zic_1.Visible = False
            loai_zic_2.Visible = False

        ElseIf thang_loai3.Checked = True Then
            thang_loai_1.Visible = False
            thang_loai_2.Visible = False
            thang_loai_3.Visible = True
            thang_loai_4.Visible = False
            loai_zic_1.Visible = False
            loai_zic_2.Visible = False

        ElseIf thang_loai4.Checked = True Then
            thang_loai_1.Visible = False
            thang_loai_2.Visible = False
            thang_loai_3.Visible = False
            thang_loai_4.Visible = True
            loai_zic_1.Visible = False
            loai_zic_2.Visible = False
        ElseIf Ziczac1.Checked = True Then
            thang_loai_1.Visible = False
            thang_loai_2.Visible = False
            thang_loai_3.Visible = False
            thang_loai_4.Visible = False
            loai_zic_1.Visible = True
            loai_zic_2.Visible = False
        ElseIf Ziczac2.Checked = True Then
            thang_loai_1.Visible = False
            thang_loai_2.Visible = False
            thang_loai_3.Visible = False
            thang_loai_4.Visible = False
            loai_zic_1.Visible = False
            loai_zic_2.Visible = True
        End If
    End Sub


    Private Sub thang_loai1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thang_loai1.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub thang_loai2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thang_loai2.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub thang_loai3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thang_loai3.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub thang_loai4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thang_loai4.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub Ziczac1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ziczac1.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub Ziczac2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ziczac2.CheckedChanged
        hinh_anh_thang()
    End Sub



    ' 11. click video youtube

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
