Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports System.IO.StringReader
Imports System.Web
Imports ExcelDataReader
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Newtonsoft.Json.Linq
Partial Public Class Main_be

#Region "Khai norlazo bien dung chung"
    Inherits System.Windows.Forms.Form

#End Region

    ''' <summary>
    ''' Because this method is not Shared, AutoCAD creates one Main_be per document to host the
    ''' command. The dialog below is a separate, new instance, so any state on the host instance is
    ''' not seen by the form.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("VBP_VALLAVAN")>
    Public Sub Ve_be_phot()
        Dim frm As New Main_be
        ' Unlike Form.ShowDialog, this makes the AutoCAD main window the owner and blocks the
        ' command until the dialog closes.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Switching between options fires CheckedChanged twice, once for the button being cleared and
    ''' once for the one being set. The refresh for the current wall type (Hien_An_Anh, or
    ''' Hien_An_Anh1 for one-layer steel) therefore runs twice per change. It must read the
    ''' state of all the buttons rather than the sender, and give the same result when called
    ''' repeatedly.
    ''' </summary>
    Private Sub RDO_be_1_ngan_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_be_1_ngan.CheckedChanged
        If RDO_co_thep_1_lop.Checked Then Hien_An_Anh1() Else Hien_An_Anh()
    End Sub

    Private Sub RDO_be_2_ngan_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_be_2_ngan.CheckedChanged
        If RDO_co_thep_1_lop.Checked Then Hien_An_Anh1() Else Hien_An_Anh()
    End Sub

    Private Sub RDO_be_3_ngan_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_be_3_ngan.CheckedChanged
        If RDO_co_thep_1_lop.Checked Then Hien_An_Anh1() Else Hien_An_Anh()
    End Sub

    ''' <summary>
    ''' Which control this handles comes from the Handles clause, not the method name. Renaming the
    ''' control means updating that clause too.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_be_3_ngan_2.CheckedChanged
        If RDO_co_thep_1_lop.Checked Then Hien_An_Anh1() Else Hien_An_Anh()
    End Sub

    Private Sub RDO_khong_thep_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_khong_thep.CheckedChanged
        Hien_An_Anh()
    End Sub

    Private Sub RDO_co_thep_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_co_thep_2_LOP.CheckedChanged
        Hien_An_Anh()
    End Sub

    Private Sub RDO_co_thep_1_lop_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_co_thep_1_lop.CheckedChanged
        Hien_An_Anh1()
    End Sub

End Class
