' Provides the AutoCAD command CKN_SXCAD, which opens this form as a modal dialog. On load, the
' form restores its saved settings and runs Khoi_Tao_sxcad. On closing, it saves its settings
' under the command name.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.Data.OleDb
Imports ExcelDataReader
Partial Public Class main_coc_khoan_nhoi
    Inherits System.Windows.Forms.Form

    <CommandMethod("CKN_SXCAD")>
    Public Sub Ve_CKN()
        Dim main_Cohethongso As New main_coc_khoan_nhoi
        Application.ShowModalDialog(main_Cohethongso)
        ' A form shown again after a cancelled pick stays open, modeless, and is released when it
        ' closes; otherwise it is released here.
        If Not main_Cohethongso.Visible Then main_Cohethongso.Dispose()
    End Sub

    Private Sub main_coc_khoan_nhoi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    Private Sub main_coc_khoan_nhoi_FormClosing(sender As Object, e As EventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, "CKN_SXCAD")
    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        Dim ma12 As New Active_main
        ' Drawing is reached only when Kiem_Tra_Ban_Quyen99 returns True; otherwise the
        ' Active_main dialog is shown and this form stays open.
        If ma12.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(ma12)
            Exit Sub
        Else
            ' The form is hidden before Ve_coc_kn runs.
            Me.Hide()
            Ve_coc_kn()
        End If
    End Sub

End Class
