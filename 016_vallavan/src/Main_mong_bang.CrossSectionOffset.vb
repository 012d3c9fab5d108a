' Handles a foundation cross-section choice among normal, offset-left and offset-right: each
' option change recalculates txt_B1 through mong_lech_can, then calls An_hien_MC_mong. VeDoanThang
' adds a line shifted by an origin.
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Public Sub VeDoanThang(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal la As String, ByVal Xo As Integer, ByVal Yo As Integer)


        ' Both endpoints shift by (Xo, Yo); for example X1=10 with Xo=100 plots at 110.
        mdl_ve.Addline(Xo + X1, Yo + Y1, Xo + X2, Yo + Y2, la)


    End Sub
    Private Sub cob_thep_bo_sung_CheckedChanged(sender As Object, e As EventArgs) Handles cob_thep_bo_sung.CheckedChanged

    End Sub

    Private Sub mc_thuong_CheckedChanged(sender As Object, e As EventArgs) Handles mc_thuong.CheckedChanged
        ' This runs before An_hien_MC_mong, so that call sees the updated txt_B1.
        mong_lech_can()
        An_hien_MC_mong()
    End Sub

    Private Sub mc_lech_trai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_trai.CheckedChanged
        mong_lech_can()
        An_hien_MC_mong()
    End Sub

    Private Sub mc_lech_phai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_phai.CheckedChanged
        mong_lech_can()
        An_hien_MC_mong()
    End Sub

    Sub mong_lech_can()

        ' Right offset is tested first and wins if several are checked: right copies txtB and
        ' locks, left forces 0 and locks, otherwise 700 stays editable.
        If mc_lech_phai.Checked Then
            txt_B1.Text = txtB.Text
            txt_B1.Enabled = False
        ElseIf (mc_lech_trai.Checked) Then

            txt_B1.Text = 0
            txt_B1.Enabled = False
        Else
            txt_B1.Text = 700
            txt_B1.Enabled = True
        End If

    End Sub

End Class
