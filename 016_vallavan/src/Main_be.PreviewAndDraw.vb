' Shows one preview picture for the chosen pair of radio buttons, stores that pair as the code
' LOAI_BE, and runs the drawing in AutoCAD when btnVe is clicked. Hien_An_Anh and Hien_An_Anh1 map
' the same four RDO_be_* buttons to the same eight pictures and the same LOAI_BE values 1 to 8.
' They differ only in which second button they read: RDO_co_thep_2_LOP or RDO_co_thep_1_lop.
' LOAI_BE is only written here, so whichever of the two methods ran last sets its value when
' btnVe_Click calls Ve_be_phot_ok.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports sxcad.mdl_setup_sxcad
Imports sxcad.General
Imports sxcad.ExcelRegex
Imports sxcad.Chuc_nang
Imports sxcad.Commands_lisp

Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs one RDO_be_* button with RDO_khong_thep or RDO_co_thep_2_LOP. Odd codes go with
    ''' RDO_khong_thep and even codes with RDO_co_thep_2_LOP, two per RDO_be_* button. For example,
    ''' RDO_be_2_ngan with RDO_co_thep_2_LOP shows only Pic_be_2_ngan_2 and sets LOAI_BE to 6.
    ''' </summary>
    Sub Hien_An_Anh()
        ' Every branch writes all eight Visible flags, not just the one it turns on, so a picture
        ' shown by an earlier choice is always hidden. Each test uses And rather than AndAlso, so
        ' both Checked values are read, which has no side effect here.
        If RDO_be_3_ngan.Checked = True And RDO_khong_thep.Checked = True Then
            Pic_be_3_ngan1.Visible = True
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            ' The code written here, 1 to 8, is the only record of the choice kept by this method;
            ' the pictures are visual feedback only.
            LOAI_BE = 1
        ElseIf RDO_be_3_ngan.Checked = True And RDO_co_thep_2_LOP.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = True
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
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
        ElseIf RDO_be_3_ngan_2.Checked = True And RDO_co_thep_2_LOP.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = True
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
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
        ElseIf RDO_be_2_ngan.Checked = True And RDO_co_thep_2_LOP.Checked = True Then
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
        ElseIf RDO_be_1_ngan.Checked = True And RDO_co_thep_2_LOP.Checked = True Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = True
            ' If no pair matches, for example when the second group's checked button is neither
            ' RDO_khong_thep nor RDO_co_thep_2_LOP, no branch runs. The pictures and LOAI_BE then
            ' keep their previous state.
            LOAI_BE = 8
        End If
    End Sub
    ''' <summary>
    ''' Same mapping and LOAI_BE codes as Hien_An_Anh, but the steel case is read from
    ''' RDO_co_thep_1_lop. Both RDO_co_thep_1_lop and RDO_co_thep_2_LOP therefore give the same even
    ''' code and picture. For example, RDO_be_3_ngan_2 with RDO_co_thep_1_lop shows Pic_be_3_ngan2_2
    ''' and sets LOAI_BE to 4.
    ''' </summary>
    Sub Hien_An_Anh1()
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
            LOAI_BE = 8
        End If
    End Sub


    ''' <summary>
    ''' Draws only after Kiem_Tra_Ban_Quyen99 returns True. Otherwise this form stays open and
    ''' nothing is drawn.
    ''' </summary>
    Private Sub btnVe_Click(sender As System.Object, e As System.EventArgs) Handles btnVe.Click
        ' Khoi_Tao_sxcad runs before the check on every click, whichever way the check goes.
        Khoi_Tao_sxcad()
        Dim active_main_1 As Active_main = New Active_main()
        If Not active_main_1.Kiem_Tra_Ban_Quyen99() Then
            ' Opens active_main_1 through AutoCAD's ShowModalDialog, so the dialog is modal to the
            ' AutoCAD window. This form stays open behind it, so the user can click btnVe again
            ' afterwards.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_main_1)
        Else
            ' The form is hidden before drawing, so it is out of sight while Ve_be_phot_ok runs.
            ' It is closed only after drawing returns.
            Me.Hide()

            ' Uses the LOAI_BE value and control states left by the last run of Hien_An_Anh or
            ' Hien_An_Anh1.
            Ve_be_phot_ok()

            ' Reaches the active document's Editor through DocumentManager.MdiActiveDocument to
            ' print a closing message on the command line. vbLf starts the message on a new line.
            Dim Editor As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Editor.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")

            ' Closes the hidden form after the message. If Ve_be_phot_ok throws, this line is not
            ' reached and the form stays hidden but open.
            Me.Close()
        End If
    End Sub
End Class
