' Shows a preview picture and sets a numeric tank code from two groups of radio buttons, then
' draws when the user presses the draw button. Hien_An_Anh1 keeps exactly one picture visible and
' records the code in the public field LOAI_BE. btnVe_Click first calls Khoi_Tao_vallavan and a
' check on a new Active_main form. It hides this form, calls Ve_be_phot_ok, writes a message to
' the active AutoCAD editor and closes the form, in that order.
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Windows.Data

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the tank code set by Hien_An_Anh1. It stays 0 until a choice has matched, and it
    ''' keeps its last value otherwise.
    ''' </summary>
    Public LOAI_BE As Decimal
    ''' <summary>
    ''' Shows exactly one of the eight preview pictures for the chosen compartment and reinforcement
    ''' pair. It also sets LOAI_BE to 1 through 8; for example, two compartments with one layer
    ''' gives 6.
    ''' </summary>
    Public Sub Hien_An_Anh1()

        ' Each branch pairs one compartment button with one reinforcement button. If none of the
        ' eight pairs matches, nothing changes: the pictures and LOAI_BE keep their previous
        ' state.
        If RDO_be_3_ngan.Checked = True And RDO_khong_thep.Checked = True Then
            Pic_be_3_ngan1.Visible = True
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 1
        ElseIf RDO_be_3_ngan.Checked = True And RDO_co_thep_1_lop.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = True
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            ' Codes come two per compartment button. The odd code goes with RDO_khong_thep and the
            ' even code with RDO_co_thep_1_lop, so RDO_be_3_ngan gives 1 or 2.
            LOAI_BE = 2
        ElseIf RDO_be_3_ngan_2.Checked = True And RDO_khong_thep.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = True
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 3
        ElseIf RDO_be_3_ngan_2.Checked = True And RDO_co_thep_1_lop.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = True
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            ' For example, RDO_be_3_ngan_2 with RDO_co_thep_1_lop shows Pic_be_3_ngan2_2 and gives
            ' code 4.
            LOAI_BE = 4
        ElseIf RDO_be_2_ngan.Checked = True And RDO_khong_thep.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = True
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 5
        ElseIf RDO_be_2_ngan.Checked = True And RDO_co_thep_1_lop.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = True
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 6
        ElseIf RDO_be_1_ngan.Checked = True And RDO_khong_thep.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = True
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 7
        ElseIf RDO_be_1_ngan.Checked = True And RDO_co_thep_1_lop.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = True
            ' The single-compartment buttons take the last pair of codes, 7 and 8.
            LOAI_BE = 8
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole drawing sequence. Each later step depends on the check passing.
    ''' </summary>
    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        ' This call comes before the check, so it also runs when drawing is refused.
        Call Khoi_Tao_vallavan()
        Dim aForm = New Active_main
        ' When the check returns False, Active_main is shown as a modal AutoCAD dialog and the
        ' handler exits at once. This form then stays visible and nothing is drawn.
        If Not aForm.Kiem_Tra_Ban_Quyen99() Then acadApp.ShowModalDialog(aForm) : Exit Sub

        ' Hiding before Ve_be_phot_ok keeps the form out of view while drawing runs.
        Me.Hide()

        Call Ve_be_phot_ok()

        ' The document is read after drawing, so the message goes to whichever document is active
        ' at that moment.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor

        acEd.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")

        ' Close is reached only if Ve_be_phot_ok and the message return normally.
        Me.Close()

    End Sub

End Class
