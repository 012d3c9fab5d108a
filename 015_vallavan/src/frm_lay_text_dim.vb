' Defines part of an AutoCAD-hosted Windows Forms dialog and the AutoCAD command that opens it.
' The command locks the active drawing, then creates and shows a new instance of the form as a
' modeless window. On load, the form calls Add_ten_layer_cob and then RestoreFormSetting(Me). Each
' of ten combo box selection handlers passes one row's combo text, its button, the combo itself
' and a label's text to ChangeButtonColor1, which keeps those four pieces paired per row.
Imports System.IO
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.ModuleFunctions  ' Đảm bảo dòng này có trong file
Imports sxcad.ModuleVariables
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.VisualBasic.Devices

Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers in this class attach to these controls through Handles clauses. The
    ''' fields form a top group (color button, combo, save and open buttons), a text tab (TabPage2)
    ''' and a dimension tab (TabPage3).
    ''' </summary>
    Friend WithEvents btnColor1 As System.Windows.Forms.Button
    Friend WithEvents cbx1 As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Chuyen As System.Windows.Forms.Button
    Friend WithEvents btn_Save As System.Windows.Forms.Button
    Friend WithEvents btn_Open As System.Windows.Forms.Button
    ''' <summary>
    ''' TabPage2 controls are the from/to text style combos (cbxTextStyle0/1), the font combos, and
    ''' inputs for text height, width and color.
    ''' </summary>
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtTextHeight As System.Windows.Forms.TextBox
    Friend WithEvents btnTextColor As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnChuyenFont As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbxFont As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbxTextStyle0Font As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnChuyenText As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxTextStyle1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxTextStyle0 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TabPage3 controls are the from/to dimension style combos (cbxDimStyle0/1), plus a style to
    ''' modify with its text style, text height, extension, arrow size and color inputs.
    ''' </summary>
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtArrowSize As System.Windows.Forms.TextBox
    Friend WithEvents txtExtendDim As System.Windows.Forms.TextBox
    Friend WithEvents txtTextDimHeight As System.Windows.Forms.TextBox
    Friend WithEvents btnTextDimColor As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnDoiDim As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cbxTextStyleOfDim As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cbxDimStyle_Mod As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnChuyenDim As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxDimStyle1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxDimStyle0 As System.Windows.Forms.ComboBox

    <CommandMethod("TLL_SXCAD")>
    Public Sub Test()
        ' An active drawing is required. The lock is released at End Using, right after Show
        ' returns. Show is modeless, so it returns once the form is displayed, and Load runs
        ' inside that call. Later event handlers therefore run without this lock.
        Using lck As DocumentLock = Acad.DocumentManager.MdiActiveDocument.LockDocument()
            ' Each run creates a new form, so running the command twice opens two independent
            ' windows.
            Dim dlg As New vallavan.frm_lay_text_dim
            dlg.Show()
        End Using

    End Sub
    Private Sub frm_lay_text_dim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This call runs before RestoreFormSetting, so the restore acts on the controls as this
        ' step leaves them. Swapping the two changes what the restore sees.
        Add_ten_layer_cob()


        ' The whole form is passed, so saved values can be applied across all of its controls.
        RestoreFormSetting(Me)
    End Sub

    Private Sub cob_lay1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ' Each row handler passes its combo both as text and as a control. The label for each row
        ' is fixed here: rows 1 to 10 use Label5, 20, 22, 24, 26, 28, 27, 25, 23 and 21. Renaming
        ' or reordering labels must keep this mapping.
        ChangeButtonColor1(cob_lay1.Text, Button1, cob_lay1, Label5.Text)
    End Sub
    Private Sub cob_lay2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay2.Text, Button2, cob_lay2, Label20.Text)
    End Sub
    Private Sub cob_lay3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay3.Text, Button3, cob_lay3, Label22.Text)
    End Sub
    Private Sub cob_lay4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay4.Text, Button4, cob_lay4, Label24.Text)
    End Sub
    Private Sub cob_lay5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay5.Text, Button5, cob_lay5, Label26.Text)
    End Sub
    Private Sub cob_lay6_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay6.Text, Button6, cob_lay6, Label28.Text)
    End Sub
    Private Sub cob_lay7_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ' From row 7 the label numbers run downward (27, 25, 23, 21) instead of continuing the
        ' even sequence. When adding rows, copy this exact pairing rather than assuming a pattern.
        ChangeButtonColor1(cob_lay7.Text, Button7, cob_lay7, Label27.Text)
    End Sub
    Private Sub cob_lay8_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay8.Text, Button8, cob_lay8, Label25.Text)
    End Sub
    Private Sub cob_lay9_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ChangeButtonColor1(cob_lay9.Text, Button9, cob_lay9, Label23.Text)
    End Sub
    Private Sub cob_lay10_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ' This is the last row. A new row needs its own combo, button, label and a handler of this
        ' same shape.
        ChangeButtonColor1(cob_lay10.Text, Button10, cob_lay10, Label21.Text)
    End Sub

End Class
