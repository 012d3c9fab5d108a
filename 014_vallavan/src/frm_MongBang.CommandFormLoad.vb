' Defines an AutoCAD command that opens this form as a modal dialog, and keeps the form's field
' values in the registry between runs. On load the form restores its saved settings, then hides
' the second-layer fields and enables or disables four inputs according to two guard checks. The
' checkbox handlers show or hide groups of fields and reset their count box. On closing, all
' settings are saved back, and the key must match the one used on load.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.OleDb
Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    <CommandMethod("DRAWMONGBANG11")>
    Public Sub Ve_Mong_Bang()
        ' The Using block disposes the form once the modal dialog returns.
        Using mg As New frm_MongBang
            Application.ShowModalDialog(mg)
        End Using
    End Sub

#Region "Form_Closing"
    Private Sub frm_MongBang_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Call RegistryHelper_lanhto.SaveAllSettings("sxCAD\mong_bang", Me)
    End Sub
#End Region
#Region "Form_load"
    Private Sub frm_MongBang_Load_1(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RegistryHelper_lanhto.LoadAllSettings("sxCAD\mong_bang", Me)
        ' This runs after settings are restored, so the second-layer fields start hidden whatever
        ' the load left visible.
        Call Checkbox_ok()
        ' `And` does not short-circuit, so both checks always run; the four inputs are disabled
        ' only when both return False.
        If VallavanGuardWrapper.KiemTraHDD() = False And VallavanGuardWrapper.KiemTraUSB() = False Then
            Me.txtB.Enabled = False
            Me.txtHD.Enabled = False
            Me.txtBD.Enabled = False
            Me.txtFi_3_1.Enabled = False
        Else
            Me.txtB.Enabled = True
            Me.txtHD.Enabled = True
            Me.txtBD.Enabled = True
            Me.txtFi_3_1.Enabled = True
        End If
        ' These copies run after the load, so they take the restored values of the source boxes.
        Me.txt_KhoangCach.Text = Me.txt_L_phu.Text
        Me.txtB1.Text = Me.txt_phu_mc_mb.Text
    End Sub
#End Region
#Region "checkbox_cb_3_Lop2"
    Private Sub cb_3_Lop2_CheckedChanged(sender As Object, e As EventArgs) Handles cb_3_Lop2.CheckedChanged
        If Me.cb_3_Lop2.Checked = True Then
            Me.txtSL_3_2.Show()
            Me.Label23.Show()
            Me.txtFi_3_2.Show()
            ' The integer is implicitly converted, giving the text "2"; unchecking resets it to
            ' "0".
            Me.txtSL_3_2.Text = 2
        Else
            Me.txtSL_3_2.Hide()
            Me.Label23.Hide()
            Me.txtFi_3_2.Hide()
            Me.txtSL_3_2.Text = 0
        End If
    End Sub
#End Region
#Region "checkbox_cb_4_Lop2"
    Private Sub cb_4_Lop2_CheckedChanged(sender As Object, e As EventArgs) Handles cb_4_Lop2.CheckedChanged
        If Me.cb_4_Lop2.Checked = True Then
            Me.txtSL_4_2.Show()
            Me.Label24.Show()
            Me.txtFi_4_2.Show()
            Me.txtSL_4_2.Text = 2
        Else
            Me.txtSL_4_2.Hide()
            Me.Label24.Hide()
            Me.txtFi_4_2.Hide()
            Me.txtSL_4_2.Text = 0
        End If
    End Sub
#End Region
#Region "checkbox_cbThepBoSung"
    Private Sub cbThepBoSung_CheckedChanged_1(sender As Object, e As EventArgs) Handles cbThepBoSung.CheckedChanged
        If Me.cbThepBoSung.Checked = True Then
            Me.Label33.Show()
            Me.txtSL_6.Show()
            Me.Label32.Show()
            Me.txtFi_6.Show()
            Me.Label36.Show()
            Me.Label35.Show()
            Me.txtFi_7.Show()
            Me.Label34.Show()
            Me.txtA_7.Show()
            ' Only the txtSL_6 count is reset; txtFi_7 and txtA_7 keep their values when hidden.
            Me.txtSL_6.Text = 2
        Else
            Me.Label33.Hide()
            Me.txtSL_6.Hide()
            Me.Label32.Hide()
            Me.txtFi_6.Hide()
            Me.Label36.Hide()
            Me.Label35.Hide()
            Me.txtFi_7.Hide()
            Me.Label34.Hide()
            Me.txtA_7.Hide()
            Me.txtSL_6.Text = 0
        End If
    End Sub
#End Region
    'CLOSE CHECKBOX 
    Sub Checkbox_ok()
        Me.txtSL_3_2.Hide()
        Me.Label23.Hide()
        Me.txtFi_3_2.Hide()
        Me.txtSL_4_2.Hide()
        Me.Label24.Hide()
        Me.txtFi_4_2.Hide()
    End Sub
End Class
