' Registers the AutoCAD command VBP_VALLAVAN, which opens this form as a modal dialog, and keeps
' the form's preview picture matched to the chosen compartment layout and reinforcement option.
' Each compartment or reinforcement radio button raises a handler, and the handler calls one of
' two refresh routines depending on whether the one-layer option is checked. Hien_An_Anh shows
' exactly one of eight picture boxes and records a matching code from 1 to 8 in LOAI_BE, so the
' choice is kept as a number as well as on screen.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports vallavan.My.Resources


Imports VALLAVAN.clsCommon
Imports VALLAVAN.Clsback3
Imports VALLAVAN.MyApp2

Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are designer-created controls; WithEvents lets methods attach to their events through
    ''' Handles clauses, as the radio handlers below do.
    ''' </summary>
    Friend WithEvents Label26 As Label
    Friend WithEvents Fa_55 As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Fa_5 As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents txt_T_fa33 As TextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents txt_T_fa3 As ComboBox
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents txt_T_fa22 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents txt_T_fa2 As ComboBox
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents txt_T_fa11 As TextBox
    Friend WithEvents Label48 As Label
    Friend WithEvents txt_T_fa1 As ComboBox
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents rdo_bo_tri_thep_tuong As RadioButton
    Friend WithEvents rdo_Khong_bo_tri_thep_tuong As RadioButton
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents txt_L_noi As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents cb_noi_thep_duoi As CheckBox
    Friend WithEvents cb_noi_thep_tren As CheckBox
    Friend WithEvents txt_L_be_moc As TextBox
    Friend WithEvents Label53 As Label
    Friend WithEvents PictureBox9 As PictureBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ts_Open As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ts_Save As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsb_zalo As ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents tsb_facebook As ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents tsb_youtube As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tsb_web As ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label41 As Label
    Friend WithEvents bTKL_cad As Button

    ''' <summary>
    ''' The command method is an instance member, so AutoCAD creates a Main_be object to host the
    ''' command; the dialog the user sees is a second, fresh instance built inside the method.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("VBP_VALLAVAN")>
    Public Sub Ve_be_phot()
        Dim fMain As Main_be
        fMain = New Main_be
        ' ShowModalDialog blocks until the form closes, so the Dispose on the next line runs only
        ' after the user has finished with the dialog.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fMain)
        ' A form shown modally is not disposed when it closes, so it is released here explicitly.
        fMain.Dispose()
    End Sub
    ''' <summary>
    ''' Every compartment and wall-type option calls the refresh for the current wall type. One radio switch raises
    ''' CheckedChanged on both the cleared button and the set button, so the refresh can run twice.
    ''' That is harmless because it reads only the current Checked states.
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
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_be_3_ngan_2.CheckedChanged
        If RDO_co_thep_1_lop.Checked Then Hien_An_Anh1() Else Hien_An_Anh()
    End Sub
    ''' <summary>
    ''' No one-layer check is needed here. Hien_An_Anh only acts when the no-steel or two-layer
    ''' button is checked, so if the switch was to one-layer it changes nothing, and the one-layer
    ''' button's own handler runs Hien_An_Anh1.
    ''' </summary>
    Private Sub RDO_khong_thep_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_khong_thep.CheckedChanged
        Hien_An_Anh()
    End Sub
    Private Sub RDO_co_thep_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_co_thep_2_LOP.CheckedChanged
        Hien_An_Anh()
    End Sub
    ''' <summary>
    ''' This runs both when one-layer becomes checked and when it is cleared. On clearing, the newly
    ''' checked reinforcement button's handler also fires and runs Hien_An_Anh, which then sets the
    ''' final view.
    ''' </summary>
    Private Sub RDO_co_thep_1_lop_CheckedChanged(sender As Object, e As EventArgs) Handles RDO_co_thep_1_lop.CheckedChanged
        Hien_An_Anh1()
    End Sub
    ''' <summary>
    ''' Each branch pairs one compartment button with one reinforcement button. It makes one picture
    ''' box visible, hides the other seven, and sets LOAI_BE. If no pair matches, for example when
    ''' only the one-layer option is checked, nothing changes and the previous picture and LOAI_BE
    ''' remain.
    ''' </summary>
    Public Sub Hien_An_Anh()
        ' VB's And evaluates both operands. Because the branches are tested in order, three
        ' compartments, then its second variant, then two, then one, the earlier branch wins if
        ' two compartment buttons were ever checked at once.
        If (RDO_be_3_ngan.Checked And RDO_khong_thep.Checked) Then
            Pic_be_3_ngan1.Visible = True
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            ' Codes run in pairs by layout, with odd for no steel and even for two layers: 1 and 2
            ' for three compartments, 3 and 4 for the second three-compartment variant, 5 and 6
            ' for two, and 7 and 8 for one.
            LOAI_BE = 1
        ElseIf (RDO_be_3_ngan.Checked And RDO_co_thep_2_LOP.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = True
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 2

        ElseIf (RDO_be_3_ngan_2.Checked And RDO_khong_thep.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = True
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 3

        ElseIf (RDO_be_3_ngan_2.Checked And RDO_co_thep_2_LOP.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = True
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 4

        ElseIf (RDO_be_2_ngan.Checked And RDO_khong_thep.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = True
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 5

        ElseIf (RDO_be_2_ngan.Checked And RDO_co_thep_2_LOP.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = True
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = False
            ' For example, choosing two compartments with two-layer steel reaches this branch,
            ' shows only Pic_be_2_ngan_2, and sets LOAI_BE to 6.
            LOAI_BE = 6
        ElseIf (RDO_be_1_ngan.Checked And RDO_khong_thep.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = True
            Pic_be_1_ngan_1.Visible = False
            LOAI_BE = 7
        ElseIf (RDO_be_1_ngan.Checked And RDO_co_thep_2_LOP.Checked) Then
            Pic_be_3_ngan1.Visible = False
            Pic_be_3_ngan2.Visible = False
            Pic_be_2_ngan.Visible = False
            Pic_be_3_ngan1_2.Visible = False
            Pic_be_3_ngan2_2.Visible = False
            Pic_be_2_ngan_2.Visible = False
            Pic_be_1_ngan.Visible = False
            Pic_be_1_ngan_1.Visible = True
            ' One compartment with two-layer steel gives the last code, 8, shown by
            ' Pic_be_1_ngan_1.
            LOAI_BE = 8
        End If

    End Sub
End Class
