' Declares the fields of a Windows Forms form that imports AutoCAD database and application
' services: input text boxes, a combo box, radio buttons, list views, picture boxes and buttons,
' plus private drawing, layout and mouse state and a public list of states. Because the class is
' Partial and marked DesignerGenerated, the compiler can merge it with other declarations of the
' same class, and the Visual Studio designer treats it as generated code.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared Friend WithEvents, so code anywhere in the assembly can reach it.
    ''' When a new control is assigned to the field, methods with a Handles clause for it are moved
    ''' to the new instance.
    ''' </summary>
    Friend WithEvents SL_fa1 As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents DK_fa1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Ycc As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Xcc As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents So_luong_CC As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents btn_Get_data As System.Windows.Forms.Button
    Friend WithEvents btnSua As System.Windows.Forms.Button
    Friend WithEvents btnXoa As System.Windows.Forms.Button
    Friend WithEvents btnThem As System.Windows.Forms.Button
    Friend WithEvents txt_L_phu As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents txt_MepTraiDenTim As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents txt_TrucMB As System.Windows.Forms.TextBox
    Friend WithEvents txt_Phai As System.Windows.Forms.TextBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txt_Trai As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents txt_RongCotMB As System.Windows.Forms.TextBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    ''' <summary>
    ''' These radio buttons exclude each other only among siblings in the same parent container, so
    ''' checking one clears the others there.
    ''' </summary>
    Friend WithEvents Lech_2_ben As System.Windows.Forms.RadioButton
    Friend WithEvents Lech_TRAI1 As System.Windows.Forms.RadioButton
    Friend WithEvents Lech_PHAI1 As System.Windows.Forms.RadioButton
    Friend WithEvents Thong_thuong As System.Windows.Forms.RadioButton
    Friend WithEvents Liv_MB As System.Windows.Forms.ListView
    ''' <summary>
    ''' A ColumnHeader field is only a declaration. The list it shows in, and its position, come
    ''' from the Columns collection it is added to.
    ''' </summary>
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_open_file As System.Windows.Forms.Button
    Friend WithEvents btn_save_file As System.Windows.Forms.Button
    Friend WithEvents PicMB As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button
    Friend WithEvents btn_del_all As System.Windows.Forms.Button
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents cob_thepbangmepmong As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' From here on the fields are Private and not WithEvents, so they are state for this form
    ''' only. Numeric fields start at 0 and Point fields at (0,0) until they are assigned.
    ''' </summary>
    Private algbottom As Integer
    Private algleft As Integer
    Private bmp As Bitmap
    Private color As Color
    Private g As Graphics
    Private h0 As Double
    Private h1 As Double
    Private h2 As Double
    Private h3 As Double
    Private k As Integer
    Private mox As Integer
    Private moy As Integer
    Private rp As Point
    Private lastMousePosition As Point
    Private maxsl As Integer

    ''' <summary>
    ''' Size is a structure, so initialSize is 0 by 0 until a value is stored in it.
    ''' </summary>
    Private initialSize As Size

    ''' <summary>
    ''' DATA_VERSION has no New, so it is Nothing until a list is assigned, and calling Add on it
    ''' before then throws NullReferenceException. Because it is Public, any code holding the form
    ''' can replace the list.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)

End Class
