' Handles the form's button, link and hover events. The new-project button stores the form's
' settings in the registry under "vallaVan\Vach_be" and then runs the drawing routine. The AutoCAD
' button hands off to molDRAW_ORG2. Each picture box opens a link string held in Module_vallavan.
' On hover each icon grows by 10% and shrinks back on leave, and all four icons share the single
' initialSize field for this.
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

#Region "KHUNG NHÔM"

    Private Sub btn_new_project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_new_project.Click
        ' Settings are saved before VE_VACH_BE runs, so the current form values are stored first
        ' no matter what drawing does next.
        RegistryHelper_lanhto.SaveAllSettings("vallaVan\Vach_be", Me)
        VE_VACH_BE()
    End Sub

  
    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Setting LinkVisited switches the label to its visited color for the rest of the session.
        LinkLabel111.LinkVisited = True
        ' Process.Start with a URL passes it to the shell, which opens it in the default handler,
        ' usually the browser.
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLexample0000000000000000000000000")
    End Sub
    Private Sub btn_Autocad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Autocad.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub


    Private Sub btn_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_save.Click
        MsgBox("Chức năng vallaVan đang phát triển tiếp!", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    Private Sub btn_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Open.Click
        MsgBox("Chức năng vallaVan đang phát triển tiếp!", MsgBoxStyle.Information, "Thông báo!")
    End Sub

#End Region
#Region "link"

    Private Sub pic_vallaVan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_vallaVan.Click
        ' The target is not fixed here; it is whatever string Module_vallavan.link_WB holds when
        ' the click happens.
        System.Diagnostics.Process.Start(Module_vallavan.link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_YTB)
    End Sub
#End Region

    Private Sub pic_vallaVan_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseEnter
        ' The size is captured before growing so MouseLeave can restore it. For example, 50x40
        ' grows by CInt(5.0) and CInt(4.0) to 55x44.
        Me.initialSize = Me.pic_vallaVan.Size
        Me.pic_vallaVan.Size += New Size(CInt((Me.pic_vallaVan.Width * 0.1)), CInt((Me.pic_vallaVan.Height * 0.1)))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseLeave
        ' This restores whatever size the most recent MouseEnter on any icon stored, because the
        ' field is shared.
        Me.pic_vallaVan.Size = Me.initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseEnter
        ' This is the same grow-by-10% pattern, and it overwrites the shared initialSize with the
        ' Zalo icon's size.
        Me.initialSize = Me.pic_zalo.Size
        Me.pic_zalo.Size += New Size(CInt((Me.pic_zalo.Width * 0.1)), CInt((Me.pic_zalo.Height * 0.1)))
    End Sub

    Private Sub pic_zalo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseLeave
        Me.pic_zalo.Size = Me.initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseEnter
        Me.initialSize = Me.pic_youtube.Size
        Me.pic_youtube.Size += New Size(CInt((Me.pic_youtube.Width * 0.1)), CInt((Me.pic_youtube.Height * 0.1)))
    End Sub

    Private Sub pic_youtube_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseLeave
        Me.pic_youtube.Size = Me.initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseEnter
        ' The Facebook icon uses the same pattern; its MouseLeave restores the size captured here.
        Me.initialSize = Me.Pic_facebook.Size
        Me.Pic_facebook.Size += New Size(CInt((Me.Pic_facebook.Width * 0.1)), CInt((Me.Pic_facebook.Height * 0.1)))
    End Sub

    Private Sub Pic_facebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseLeave
        Me.Pic_facebook.Size = Me.initialSize
    End Sub
End Class
