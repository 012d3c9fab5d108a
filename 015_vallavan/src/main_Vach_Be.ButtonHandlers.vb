' Routes the form's button and toolbar clicks to shared helper routines, with each handler
' forwarding to one call. The new-project button runs VE_VACH_BE, both AutoCAD controls share
' View_AutoCAD, and the toolbar link buttons pass a stored link to OpenBrowser. Closing the form
' saves its settings under the "VACHBE" key.
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    Private Sub btn_new_project_Click(sender As Object, e As EventArgs) Handles btn_new_project.Click
        VE_VACH_BE()
    End Sub
    Private Sub btn_Autocad_Click(sender As Object, e As EventArgs) Handles btn_Autocad.Click
        View_AutoCAD()
    End Sub
    Private Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        ' Save only shows an information message box and writes no file; Open below does the same.
        MsgBox("Chức năng sxCAD đang phát triển tiếp!", vbInformation + vbOKOnly, "Thông báo!")
    End Sub

    Private Sub btn_Open_Click(sender As Object, e As EventArgs) Handles btn_Open.Click
        MsgBox("Chức năng sxCAD đang phát triển tiếp!", vbInformation + vbOKOnly, "Thông báo!")
    End Sub

    Private Sub main_Vach_Be_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing fires on every close request, so this save call runs whichever way the form
        ' is closed.
        SaveFormSertting(Me, "VACHBE")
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

    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' The flag is set before the browser call, so the link is marked visited even if
        ' OpenBrowser fails.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VVB)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        ' This is the same call as btn_Autocad, so both controls behave identically.
        View_AutoCAD()
    End Sub

End Class
