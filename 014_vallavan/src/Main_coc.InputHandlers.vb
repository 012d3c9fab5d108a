' Keeps the second group of form fields in step with the first and derives dimension fields from
' what the user types. Changing a "_than" text box or combo box copies its text to the matching
' "_mui" control and recomputes the fields that depend on it. Four picture boxes open their link
' through Process.Start when clicked. They also grow by a tenth while the mouse is over them, and
' all four share one saved size for restoring afterwards.
Imports System.Drawing.Text

Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One slot serves all four picture boxes, so it holds the right size only while MouseLeave
    ''' follows each MouseEnter before another box is entered.
    ''' </summary>
    Private initialSize As Size
    Friend WithEvents txt_L2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_FA_dai_than As System.Windows.Forms.ComboBox
    Friend WithEvents txt_SL_FA_than As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Lc_than As System.Windows.Forms.TextBox
    Friend WithEvents txt_FA_than As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Hc_than As System.Windows.Forms.TextBox
    Friend WithEvents txt_L1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_L3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_Lc_mui As System.Windows.Forms.TextBox
    Friend WithEvents txt_SL_FA_mui As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Hc_mui As System.Windows.Forms.TextBox
    Friend WithEvents txt_FA_mui As System.Windows.Forms.ComboBox
    Friend WithEvents txt_FA_dai_mui As System.Windows.Forms.ComboBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox

    Private Sub txt_Lc_than_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Lc_than.TextChanged
        txt_Lc_mui.Text = txt_Lc_than.Text
        ' Val reads the leading number and yields 0 for empty or non-numeric text. The quotient is
        ' rounded to a whole number, with halves going to the even neighbour, so 1200 gives 200
        ' and 1000 gives 167. L1, L2 and L3 always receive the same value.
        txt_L1.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)
        txt_L2.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)
        txt_L3.Text = Math.Round(Val(txt_Lc_than.Text) / 6, 0)
    End Sub

    Private Sub txt_Hc_than_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hc_than.TextChanged
        txt_Hc_mui.Text = txt_Hc_than.Text
        ' Val makes empty or non-numeric input count as 0, so 300 gives 250 but a cleared box
        ' gives -50.
        txt_cao_ma.Text = Val(txt_Hc_than.Text) - 50
    End Sub

    Private Sub txt_FA_than_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FA_than.SelectedIndexChanged
        ' Only a change of the selected index updates the copy, so text typed directly into the
        ' combo box is not mirrored.
        txt_FA_mui.Text = txt_FA_than.Text
    End Sub

    Private Sub txt_SL_FA_than_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_SL_FA_than.SelectedIndexChanged
        txt_SL_FA_mui.Text = txt_SL_FA_than.Text
    End Sub

    Private Sub txt_FA_dai_than_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FA_dai_than.SelectedIndexChanged
        txt_FA_dai_mui.Text = txt_FA_dai_than.Text
    End Sub

    Private Sub txt_L1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_L1.TextChanged

    End Sub

    Private Sub txt_L2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_L2.TextChanged

    End Sub
    Private Sub pic_vallaVan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_vallaVan.Click
        ' The stored string goes straight to Process.Start, so it opens with whatever program the
        ' system associates with it.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseEnter
        ' The size is saved before enlarging so MouseLeave can put it back. Otherwise each enter
        ' would compound on the last, for example 40 to 44, then 48.
        initialSize = pic_vallaVan.Size
        ' Each fractional growth is converted to a whole pixel when the Size is built, so a 40 by
        ' 40 box becomes 44 by 44.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub


    Private Sub LinkLabel111_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Setting LinkVisited switches the label to its visited-link colour for the rest of its
        ' lifetime.
        Me.LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.videos.example/playlist?list=PILETUTORIALS")
    End Sub

    Private Sub Main_coc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Saved values are read from the "sxCAD\coc_ep" key into the controls of this form.
        RegistryHelper_lanhto.LoadAllSettings("sxCAD\coc_ep", Me)
    End Sub

End Class
