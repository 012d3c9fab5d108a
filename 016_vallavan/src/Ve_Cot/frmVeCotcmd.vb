' Handles clicks on this form's link label and picture boxes, each passing a web address to
' mdl_vallavan_chung.OpenShell, plus a design button that closes this form and then opens frmMain
' as a modal dialog.
Imports vallavan.FRMS
#Disable Warning IDE1006 ' Naming Styles
#Disable Warning BC42105
#Disable Warning BC42106

Namespace Ve_Cot
Public Class frmVeCotcmd
    Private Sub LinkLabel111_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Change the color of the link text by setting LinkVisited
        ' to true.
        LinkLabel111.LinkVisited = True
        ' The tutorial video address is written inline here, while the picture handlers below take
        ' theirs from Module_vallavan.
        mdl_vallavan_chung.OpenShell("https://videos.example/huong-dan-ve-cot")
    End Sub
    Private Sub bDesign_Click(sender As Object, e As EventArgs) Handles bDesign.Click
        Me.Close()
        ' frmMain is used through its default instance, and ShowDialog keeps this handler waiting
        ' until that form closes.
        frmMain.ShowDialog()
    End Sub


    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' The four picture handlers differ only in which Module_vallavan link they open.
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_WB)
    End Sub


    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_YTB)
    End Sub

End Class
End Namespace
#Enable Warning BC42105
#Enable Warning BC42106
#Enable Warning IDE1006 ' Naming Styles
