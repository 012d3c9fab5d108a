' Runs the VMB_VALLAVAN command as a modal AutoCAD dialog, sets up drawing and dimension styles
' when the form loads, and shows or hides two groups of input fields from their checkboxes. The
' command creates the form, which raises Load before the user can interact.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows
Imports System.Windows.Controls
Imports System
Imports Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers the VMB_VALLAVAN command. Each run builds a fresh form, and ShowModalDialog blocks
    ''' AutoCAD input until the dialog closes.
    ''' </summary>
    <CommandMethod("VMB_VALLAVAN")> _
    Public Sub Ve_Mong_Bang1()
        ' The Using block disposes the form as soon as ShowModalDialog returns.
        Using oForm As New Main_mong_bang
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oForm)
        End Using
    End Sub
    ''' <summary>
    ''' The setup calls run in this order on every load; both dimension-style calls come after the
    ''' graphics-environment call.
    ''' </summary>
    Private Sub Main_mong_bang_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mdl_new_open_save.RestoreFormSetting(Me)
        Checkbox_ok()
        molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()

        molDraw_ORG.Create_Dim_Style_Sub()
        molDraw_ORG.Create_Dim_Style_OK("DIMT70")

    End Sub
    
    ''' <summary>
    ''' Unchecking resets txtSL_3_2 to 0, so the hidden field never keeps its earlier value.
    ''' </summary>
    Private Sub cb_3_Lop2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COB_5.CheckedChanged
        If COB_5.Checked Then
            txtSL_3_2.Show()
            Label23.Show()
            txtFi_3_2.Show()
            ' The integer is converted implicitly, so the text becomes "2".
            txtSL_3_2.Text = 2
        Else
            txtSL_3_2.Hide()
            Label23.Hide()
            txtFi_3_2.Hide()
            txtSL_3_2.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' Same show-or-hide pattern as COB_5, applied to the _4_2 fields and Label24.
    ''' </summary>
    Private Sub cb_4_Lop2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COB_6.CheckedChanged
        If COB_6.Checked Then
            txtSL_4_2.Show()
            Label24.Show()
            txtFi_4_2.Show()
            txtSL_4_2.Text = 2
        Else
            txtSL_4_2.Hide()
            Label24.Hide()
            txtFi_4_2.Hide()
            txtSL_4_2.Text = 0
        End If
    End Sub


End Class
