' Runs as an AutoCAD plug-in form: typing the TLL_VALLAVAN command opens a modeless window whose
' controls are grouped around text styles, fonts, dimension styles and ten layer combo boxes. When
' the window loads, it fills the layer combo boxes and restores saved settings. Each layer combo
' box is paired with one button and one label, and every selection change forwards that fixed trio
' plus the chosen text to a shared helper. No document work happens in this class beyond the
' command's brief lock.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports ExcelDataReader

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports acBlo = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
Imports acEnt = Autodesk.AutoCAD.DatabaseServices.Entity

Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that procedures in this class can attach to their
    ''' events through Handles clauses, as the layer combo handlers below do.
    ''' </summary>
    Friend WithEvents btnColor1 As System.Windows.Forms.Button
    Friend WithEvents cbx1 As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Chuyen As System.Windows.Forms.Button
    Friend WithEvents btn_Save As System.Windows.Forms.Button
    Friend WithEvents btn_Open As System.Windows.Forms.Button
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

    ''' <summary>
    ''' Test is an instance method, so AutoCAD needs an instance of this class to run the command,
    ''' and the command then builds a separate new form to display.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("TLL_VALLAVAN")>
    Public Sub Test()
        ' Show returns at once because the form is modeless, so the lock is released right after
        ' the window appears; any document work the form does later runs outside this lock.
        Using lock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            Dim fr As New frm_lay_text_dim
            fr.Show()
        End Using
    End Sub


    ''' <summary>
    ''' The order matters: the layer combo boxes are filled first, so that restored settings can
    ''' then apply to lists that already hold their items.
    ''' </summary>
    Private Sub frm_lay_text_dim_Load(sender As Object, e As EventArgs)
        Add_ten_layer_cob()
        RestoreFormSetting(Me)
    End Sub


    ''' <summary>
    ''' Each of the ten handlers below passes the selected layer name, its own button, its own combo
    ''' box and one label's text to ChangeButtonColor1; only the pairing differs between handlers.
    ''' </summary>
    Private Sub cob_lay1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay1.SelectedIndexChanged
        ChangeButtonColor1(cob_lay1.Text, Button1, cob_lay1, Label5.Text)
    End Sub
    Private Sub cob_lay2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay2.SelectedIndexChanged
        ChangeButtonColor1(cob_lay2.Text, Button2, cob_lay2, Label20.Text)
    End Sub
    Private Sub cob_lay3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay3.SelectedIndexChanged
        ChangeButtonColor1(cob_lay3.Text, Button3, cob_lay3, Label22.Text)
    End Sub
    Private Sub cob_lay4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay4.SelectedIndexChanged
        ChangeButtonColor1(cob_lay4.Text, Button4, cob_lay4, Label24.Text)
    End Sub
    Private Sub cob_lay5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay5.SelectedIndexChanged
        ChangeButtonColor1(cob_lay5.Text, Button5, cob_lay5, Label26.Text)
    End Sub
    Private Sub cob_lay6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay6.SelectedIndexChanged
        ChangeButtonColor1(cob_lay6.Text, Button6, cob_lay6, Label28.Text)
    End Sub

    ''' <summary>
    ''' From the seventh combo box on, the label pairing runs downward (Label27, 25, 23, 21) rather
    ''' than following the upward sequence of the first six (Label5, 20, 22, 24, 26, 28), so check
    ''' the pairing before copying a handler.
    ''' </summary>
    Private Sub cob_lay7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay7.SelectedIndexChanged
        ChangeButtonColor1(cob_lay7.Text, Button7, cob_lay7, Label27.Text)
    End Sub

    Private Sub cob_lay8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay8.SelectedIndexChanged
        ChangeButtonColor1(cob_lay8.Text, Button8, cob_lay8, Label25.Text)
    End Sub

    Private Sub cob_lay9_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay9.SelectedIndexChanged
        ChangeButtonColor1(cob_lay9.Text, Button9, cob_lay9, Label23.Text)
    End Sub

    Private Sub cob_lay10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay10.SelectedIndexChanged
        ChangeButtonColor1(cob_lay10.Text, Button10, cob_lay10, Label21.Text)
    End Sub
End Class
