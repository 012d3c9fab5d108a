' Copies the body-section inputs into the matching tip-section controls and derives dependent
' sizes as the user edits. It also opens external pages or the CAD view from toolbar items,
' restores form settings and initialises CAD on load, and saves settings on closing.
Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

#Region "VAR"
#End Region
#Region "Event TXT"

    'vách chắn
    Private Sub txt_Lc_than_TextChanged(sender As Object, e As EventArgs) Handles txt_Lc_than.TextChanged
        txt_Lc_mui.Text = txt_Lc_than.Text
        ' Val yields 0 for empty or non-numeric text, so L1 to L3 fall to 0. Math.Round to 0
        ' digits rounds halves to even: 1203 / 6 = 200.5 becomes 200, not 201.
        txt_L1.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)
        txt_L2.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)
        txt_L3.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)

    End Sub
    'cao mã
    Private Sub txt_Hc_than_TextChanged(sender As Object, e As EventArgs) Handles txt_Hc_than.TextChanged
        txt_Hc_mui.Text = txt_Hc_than.Text
        ' Height is reduced by 50, e.g. 800 gives 750; empty text gives -50.
        txt_cao_ma.Text = Val(txt_Hc_than.Text) - 50
    End Sub
    'FA
    Private Sub txt_FA_than_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_FA_than.SelectedIndexChanged
        ' This copy runs only when the selected index changes, so typed text that selects no item
        ' is not mirrored.
        txt_FA_mui.Text = txt_FA_than.Text
    End Sub
    'SL FA
    Private Sub txt_SL_FA_than_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_SL_FA_than.SelectedIndexChanged
        txt_SL_FA_mui.Text = txt_SL_FA_than.Text
    End Sub
    'FA dài
    Private Sub txt_FA_dai_than_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_FA_dai_than.SelectedIndexChanged
        txt_FA_dai_mui.Text = txt_FA_dai_than.Text
    End Sub
    Private Sub txt_L1_TextChanged(sender As Object, e As EventArgs) Handles txt_L1.TextChanged

    End Sub

    Private Sub txt_L2_TextChanged(sender As Object, e As EventArgs) Handles txt_L2.TextChanged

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
        ' The link is marked visited before the page opens, so it changes colour even if opening
        ' fails.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VCE)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

#End Region

#Region "Load"


    Private Sub Main_coc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    Private Sub Main_coc_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are saved under "COCEP" on every close.
        SaveFormSertting(Me, "COCEP")

    End Sub

#End Region

End Class
