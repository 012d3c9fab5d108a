' Declares part of a Windows Forms form: designer-managed labels, text boxes, a link label and a
' check box, declared WithEvents so handlers can attach, plus private Point and Boolean fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer-pattern container whose components are disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label43 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents tCaoDoTN As TextBox
    Friend WithEvents tCaoDoNen As TextBox
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label44 As Label
    Friend WithEvents tHtextMB As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents cThepDaiShop As CheckBox
    Private lastMousePosition As Point
    Private drag As Boolean
    Private dragCursor As Point
    Private dragForm As Point

End Class
