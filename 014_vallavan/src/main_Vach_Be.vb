' A Windows Forms dialog class, marked as designer-generated, that declares the dialog's controls
' as fields: text boxes, combo boxes, check boxes, group boxes, labels, picture boxes, a link
' label and buttons. It also disposes of its component container and holds three private fields
' shared by the rest of the partial class. The constructor calls InitializeComponent, which must
' run before any control field is used. Until that call, every control field here is Nothing.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors

Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base class dispose even if disposing the component container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, and managed objects such
            ' as the container must not be touched. The container can also be Nothing if no
            ' component was ever registered in it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Form's base Dispose frees the window handle and disposes the child controls, so it
            ' must run on both paths.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any method with a Handles clause naming one of
    ''' them is attached to whatever control the field holds. Assigning a new control to the field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents Picture_2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txt_TY_LE_HINH As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txt_Norlazo_Ve_V As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents cob_FA4_V As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    ''' <summary>
    ''' Although its prefix matches the combo boxes, cob_FA4_V_a is a TextBox. The same holds for
    ''' cob_FA3_V_a, cob_FA2_V_a and cob_FA1_V_a, so code using these fields gets TextBox members,
    ''' not ComboBox members.
    ''' </summary>
    Friend WithEvents cob_FA4_V_a As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents cob_FA3_V As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cob_FA3_V_a As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cob_FA2_V As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents cob_FA2_V_a As System.Windows.Forms.TextBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cob_FA1_V As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cob_FA1_V_a As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' Check boxes sit beside text boxes such as txt_TAI_DAY. A box's Checked state and the paired
    ''' text are separate properties, and nothing here keeps them in step.
    ''' </summary>
    Friend WithEvents chb_TAI_DAY As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents chv_V_DAY_NGOAI As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Mach_Ngung_duoi As System.Windows.Forms.TextBox
    Friend WithEvents chb_V_DAY_TRONG As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_TAI_DAY As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txt_V_DAY_NGOAI As System.Windows.Forms.TextBox
    Friend WithEvents txt_V_DAY_TRONG As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents chb_V_NAP_NGOAI As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents chb_V_NAP_TRONG As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' All controls are Friend, so any code in the same assembly can read or change them, not only
    ''' this form.
    ''' </summary>
    Friend WithEvents txt_Mach_Ngung_tren As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_V_NAP_NGOAI As System.Windows.Forms.TextBox
    Friend WithEvents txt_V_NAP_TRONG As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_SL_V As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_L_V As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txt_B_THANH_V As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_H_DAY_V As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_H_NAP_V As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_CDD_V As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txt_CDN_V As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Ten_V As System.Windows.Forms.TextBox
    Friend WithEvents btn_new_project As System.Windows.Forms.Button
    Friend WithEvents cob_LOAI_VACH As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents btn_save As System.Windows.Forms.Button
    Friend WithEvents btn_Open As System.Windows.Forms.Button
    Friend WithEvents btn_Autocad As System.Windows.Forms.Button

#Region "Tạo biến dùng chung"
    ''' <summary>
    ''' Dim at class level makes this field Private. It is Nothing until some other code assigns it,
    ''' and a Graphics object must not be used after the surface it draws on is disposed.
    ''' </summary>
    Dim g As Graphics
    ''' <summary>
    ''' Point is a value type, so this field starts at (0, 0) rather than Nothing. A first
    ''' comparison made before any assignment measures against the origin.
    ''' </summary>
    Dim lastMousePosition As Point
    ''' <summary>
    ''' Size is a value type too, so this field starts at width 0 and height 0 until it is assigned.
    ''' </summary>
    Dim initialSize As Size
#End Region
    ''' <summary>
    ''' Control fields are created inside InitializeComponent. Touching any of them before this call
    ''' would raise a NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
