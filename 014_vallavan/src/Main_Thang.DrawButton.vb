' Runs when btnVe is clicked: a check on Active_main decides whether to set up the drawing
' environment and dimension style, run Ve_Thang_Bo and set layer colors, or else open Active_main
' as a modal dialog.
Imports sxcad.molDraw_ORG

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    Private Sub btnVe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVe.Click
        Dim frmCheck_Active As New Active_main
        ' Only a True result leads to drawing.
        Dim i As Boolean = frmCheck_Active.Kiem_Tra_Ban_Quyen99()

        If i = True Then
            ' These setup calls run before Ve_Thang_Bo.
            Khoi_Tao_Moi_Truong_Do_Hoa()
            Create_Dim_Style_Sub()

            Ve_Thang_Bo()

            Dim Doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim Ed As Editor = Doc.Editor
            Ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")
            ' Layer colors are set after drawing and the message.
            mdl_SETUP.SetLayerColor_SETUP()
        Else
            ' A fresh Active_main is shown through AutoCAD, which blocks until it closes.
            Dim frm As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End If


    End Sub
End Class
