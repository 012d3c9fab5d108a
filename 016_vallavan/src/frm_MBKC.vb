' Declares the controls of a Windows Forms form as WithEvents fields, along with two private state
' fields and a public boolean property. The DesignerGenerated attribute marks the class as
' designer-managed, so the control fields are meant to be edited through the form designer.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves its Handles-bound
    ''' event handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents btn_xuat_ban_ve As Button
    Friend WithEvents tbYName As TextBox
    Friend WithEvents tylebvLuoi As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Tab_BD As TabPage
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents btn_del_all_z As Button
    Friend WithEvents btn_Get_data_z As Button
    Friend WithEvents btnSuaZ As Button
    Friend WithEvents Liv_Z As ListView
    Friend WithEvents ColumnHeader14 As ColumnHeader
    Friend WithEvents ColumnHeader15 As ColumnHeader
    Friend WithEvents ColumnHeader16 As ColumnHeader
    Friend WithEvents ColumnHeader17 As ColumnHeader
    Friend WithEvents ColumnHeader18 As ColumnHeader
    Friend WithEvents ColumnHeader25 As ColumnHeader
    Friend WithEvents txt_kcZ As TextBox
    Friend WithEvents btnXoaZ As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents btnThemZ As Button
    Friend WithEvents bXuatLuoiTang As Button
    Friend WithEvents bChonViTriMB3d As Button
    Friend WithEvents tbXName As TextBox
    Friend WithEvents chkXZ As CheckBox

    ''' <summary>
    ''' Point is a structure, so this starts at (0,0) until it is first assigned.
    ''' </summary>
    Dim lastMousePosition As Point
    ''' <summary>
    ''' Stays Nothing until assigned, so code that reads it must allow for that.
    ''' </summary>
    Dim currentFilePathNP As String
    ''' <summary>
    ''' An auto-implemented property, so it reads False until set.
    ''' </summary>
    Public Property SelectLevelOnly As Boolean
End Class
