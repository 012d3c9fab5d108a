' Adds an AutoCAD command that opens this form as a modal dialog and then writes a closing message
' to the command line. The form's Load handler restores saved settings, runs setup routines,
' starts two new empty lists and sets the display language from a stored setting.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.mdl_thep_coNgam
Imports System.Drawing.Drawing2D
Imports vallavan.mdl_class_CauKien

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that Handles clauses elsewhere in the class can
    ''' attach their event handlers.
    ''' </summary>
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_bv As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cob_ThepCotSoLe As System.Windows.Forms.CheckBox
    Friend WithEvents cob_MongNhaCongNghiep As System.Windows.Forms.CheckBox
    Friend WithEvents cob_ThepDeCoNeo As System.Windows.Forms.CheckBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txt_bvc As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents grCuTram As System.Windows.Forms.GroupBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents txt_DayDemCat As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txt_MatdoCu As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txt_DKcu As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents txt_Lcu As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSLCx1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtSLCy1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtdktruc As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtSL_md As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btn_EN_VN As System.Windows.Forms.Button
    Friend WithEvents btn_del As System.Windows.Forms.Button
    Friend WithEvents bDraw3dthep As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button
    Friend WithEvents cThepDaiShop As System.Windows.Forms.CheckBox
    Friend WithEvents btn_VeMongDon As System.Windows.Forms.Button

    ''' <summary>
    ''' Typing VMD_VALLAVAN at the AutoCAD command line runs this method, and each run builds a new
    ''' form instance.
    ''' </summary>
    <CommandMethod("VMD_VALLAVAN")>
    Public Sub Ve_Mong_Don()
        Dim myForm As MongDonNew = New MongDonNew()
        ' ShowModalDialog blocks until the user closes the form, so every line below runs only
        ' after the dialog is gone.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myForm)
        ' The form is disposed here because it was shown modally and nothing else holds it once
        ' the dialog returns.
        myForm.Dispose()
        ' The message goes to the editor of whichever drawing is active when the dialog closes.
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub


    ''' <summary>
    ''' Load runs once for each form instance, before the form is first shown.
    ''' </summary>
    Private Sub MongDonNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mdl_new_open_save.RestoreFormSetting(Me)
        Call mdl_setup_vallavan.Khoi_Tao_vallavan()
        Call HamLuong()
        Ve_Hinh_Thep_co_cot()

        ' Both lists are replaced with new empty lists on every load, so the previous lists are no
        ' longer referenced from here.
        SYS_LIST_VMD_new = New List(Of VMDNew)
        SYS_LIST_MONG_DON_NEW = New List(Of Mong_Don_New)
        ' With KeyPreview on, the form receives key events before the focused control does.
        Me.KeyPreview = True
        TextboxtLoaitru = txtName_md
        Call ChiChoNhapSo(Me)
        CapNhatNgonNgu()
        ' The language is read from the "vallaVan"/"MongDonNew" settings key and defaults to "VI"
        ' when no value is stored. CapNhatNgonNgu has already run above with whatever value
        ' isEnglish held before this read.
        Dim language As String = GetSetting("vallaVan", "MongDonNew", "Language", "VI")
        ' Only the exact string "EN" turns English on; any other stored value leaves isEnglish
        ' false and skips the second CapNhatNgonNgu call.
        isEnglish = (language = "EN")
        If isEnglish Then
            CapNhatNgonNgu()
            btn_EN_VN.Text = "VI"
        End If
    End Sub


End Class
