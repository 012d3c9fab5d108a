' Handlers for the form's buttons, pictures and link label, each running on its own click. Most
' clicks hand an address to the shell through Process.Start so it opens outside the program. The
' picture links are read from module-level values rather than written here, and one button swaps
' this form for the main form.
Imports System.Data.OleDb

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace Ve_Cot
Public Class frmVeCotcmd
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marking the link visited first changes its colour even if the launch then fails.
        Me.LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://youtu.be/lgOKmHPbArc")
    End Sub

    Private Sub bDesign_Click(sender As Object, e As EventArgs) Handles bDesign.Click
        Me.Close()
        ' ShowDialog is modal, so this handler does not return until the main form is dismissed.
        FRMS.frmMain.ShowDialog()
    End Sub


    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Đi đến trang web
        System.Diagnostics.Process.Start(Module_vallavan.link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        ' Đi đến trang facebook
        System.Diagnostics.Process.Start(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        ' Đi đến trang Zalo
        System.Diagnostics.Process.Start(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_YTB)
    End Sub
End Class
End Namespace
