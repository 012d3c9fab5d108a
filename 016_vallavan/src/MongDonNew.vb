' Declares the fields of a Windows Forms dialog: its labels, text boxes, check boxes, combo boxes,
' group boxes, buttons, a link label, an error provider and a color dialog. It also holds private
' working state: three lists of DuToan.DinhMuc entries, one mdl_MongDonNew.VMDNew value, a file
' path, a Graphics surface, integer positions and counters, the last mouse point and a language
' flag. Because MongDonNew is a partial class, every other part of it shares these fields.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Web
Imports Acad
Imports Autodesk.AutoCAD.EditorInput

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents hooks up or unhooks any method of this class that names one of these controls in
    ''' a Handles clause whenever the field is assigned. Friend makes each control reachable from
    ''' anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents Label19 As Windows.Forms.Label
    Friend WithEvents txt_CDN As Windows.Forms.TextBox
    Friend WithEvents Label20 As Windows.Forms.Label
    Friend WithEvents Label21 As Windows.Forms.Label
    Friend WithEvents txt_Y1 As Windows.Forms.TextBox
    Friend WithEvents Label22 As Windows.Forms.Label
    Friend WithEvents Label25 As Windows.Forms.Label
    Friend WithEvents txt_X1 As Windows.Forms.TextBox
    Friend WithEvents Label30 As Windows.Forms.Label
    ''' <summary>
    ''' ErrorProvider shows an error icon with a tooltip beside whichever control it is given a
    ''' message for through SetError.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As Windows.Forms.ErrorProvider
    Friend WithEvents ColorDialog1 As Windows.Forms.ColorDialog
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents txt_bv As Windows.Forms.TextBox
    Friend WithEvents Label23 As Windows.Forms.Label
    Friend WithEvents cob_ThepCotSoLe As Windows.Forms.CheckBox
    Friend WithEvents cob_MongNhaCongNghiep As Windows.Forms.CheckBox
    Friend WithEvents cob_ThepDeCoNeo As Windows.Forms.CheckBox
    Friend WithEvents Label34 As Windows.Forms.Label
    Friend WithEvents txt_bvc As Windows.Forms.TextBox
    Friend WithEvents Label35 As Windows.Forms.Label
    Friend WithEvents grCuTram As Windows.Forms.GroupBox
    Friend WithEvents Label46 As Windows.Forms.Label
    Friend WithEvents txt_DayDemCat As Windows.Forms.TextBox
    Friend WithEvents Label47 As Windows.Forms.Label
    Friend WithEvents Label45 As Windows.Forms.Label
    Friend WithEvents Label43 As Windows.Forms.Label
    Friend WithEvents Label39 As Windows.Forms.Label
    Friend WithEvents txt_MatdoCu As Windows.Forms.TextBox
    Friend WithEvents Label38 As Windows.Forms.Label
    Friend WithEvents txt_DKcu As Windows.Forms.TextBox
    Friend WithEvents Label36 As Windows.Forms.Label
    Friend WithEvents txt_Lcu As Windows.Forms.TextBox
    Friend WithEvents Label37 As Windows.Forms.Label
    Friend WithEvents GroupBox6 As Windows.Forms.GroupBox
    ''' <summary>
    ''' These two are ComboBox controls despite their txt prefix, so code reading them works with
    ''' Text or the selected item rather than TextBox members.
    ''' </summary>
    Friend WithEvents txtSLCx1 As Windows.Forms.ComboBox
    Friend WithEvents txtSLCy1 As Windows.Forms.ComboBox
    Friend WithEvents Label48 As Windows.Forms.Label
    Friend WithEvents CheckBox1 As Windows.Forms.CheckBox
    Friend WithEvents txtdktruc As Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As Windows.Forms.CheckBox
    Friend WithEvents txtSL_md As Windows.Forms.TextBox
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents btn_EN_VN As Windows.Forms.Button
    Friend WithEvents btn_del As Windows.Forms.Button
    Friend WithEvents bDraw3dthep As Windows.Forms.Button
    Friend WithEvents LinkLabel1 As Windows.Forms.LinkLabel
    Friend WithEvents Label49 As Windows.Forms.Label
    Friend WithEvents bTKL_cad As Windows.Forms.Button
    Friend WithEvents cThepDaiShop As Windows.Forms.CheckBox
    Friend WithEvents btn_VeMongDon As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level makes DMS and DGT Private to MongDonNew, unlike the Public DKL. Each list
    ''' is Nothing until assigned.
    ''' </summary>
    Dim DMS As List(Of DuToan.DinhMuc)
    Public DKL As List(Of DuToan.DinhMuc) ' danh sách mác theo đường kích để vẽ né mong
    Dim DGT As List(Of DuToan.DinhMuc)
    Dim _VMDTimThay As mdl_MongDonNew.VMDNew
    Public currentFilePath As String
    Dim g As System.Drawing.Graphics
    ''' <summary>
    ''' These Integer fields start at 0 until code assigns them.
    ''' </summary>
    Dim x As Integer
    Dim y As Integer
    Dim algleft As Integer
    Dim rr As Integer
    Dim maxsl As Integer
    ''' <summary>
    ''' As a Point structure it starts at (0, 0) rather than Nothing, so any comparison before the
    ''' first mouse event measures against the origin.
    ''' </summary>
    Dim lastMousePosition As System.Drawing.Point
    ''' <summary>
    ''' Starts as False until code sets it.
    ''' </summary>
    Dim isEnglish As Boolean

End Class
