' Registers AutoCAD command VCT1, which shows this form as a modal dialog; clicking btnVe runs
' three routines in a fixed order.
Imports System.Data.Odbc
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    <CommandMethod("VCT1")> _
    Public Sub VeThang()

        Dim myform As New main_thang
        ' ShowModalDialog blocks until the form closes, so Dispose runs only after the user
        ' dismisses it.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myform)
        myform.Dispose()
    End Sub
    Private Sub btnVe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVe.Click
        Khoi_Tao_Moi_Truong_Do_Hoa()
        Create_Dim_Style_Sub()
        Ve_Thang_Bo()

    End Sub

End Class
