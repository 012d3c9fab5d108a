' Declares the designer-managed half of a partial Windows Forms class. It lists the labels, text
' boxes, combo boxes and link label the form lays out, plus private form-level fields that every
' part of the class shares. Those fields hold AutoCAD document and database references, a 3D
' point, bitmap and graphics drawing objects, integer counters and offsets, four doubles and
' mouse-drag state. Each field starts at its type's default value until assigned.
Imports System.Drawing.Color
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents makes each control reachable anywhere in the assembly and lets handlers
    ''' bind to it through Handles clauses. Assigning a new control to one of these fields moves
    ''' those bindings to the new control.
    ''' </summary>
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents L2cc As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents L1cc As System.Windows.Forms.TextBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents hdamMB As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents A_fa_dai As System.Windows.Forms.TextBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents DK_fa_dai As System.Windows.Forms.ComboBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents DK_fa3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents DK_fa2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents SL_fa1 As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents DK_fa1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents norlazo_ve As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Ycc As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Xcc As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents SL_fa3 As System.Windows.Forms.ComboBox
    Friend WithEvents SL_fa2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cao_do_3 As System.Windows.Forms.TextBox
    Friend WithEvents Cao_do_2 As System.Windows.Forms.TextBox
    Friend WithEvents Cao_do_1 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Plain Dim at class level makes these fields Private, so only code of this class, in any of
    ''' its partial parts, can use them.
    ''' </summary>
    Dim acDoc As Document
    Dim acCurDb As Database
    Dim pt As Point3d
    Dim i As Int32
    Dim l As Int32
    Dim algbottom As Int32
    Dim algleft As Int32
    Dim bmp As Bitmap
    ''' <summary>
    ''' Because VB names ignore case, this field hides the Color type inside the class, so its type
    ''' has to be written as Drawing.Color.
    ''' </summary>
    Dim color As Drawing.Color
    Dim g As Graphics
    ''' <summary>
    ''' One As clause covers all four names, so h0 through h3 are all Double and start at zero.
    ''' </summary>
    Dim h0, h1, h2, h3 As Double
    Dim k As Int32
    Dim mox As Int32
    Dim moy As Int32
    Dim rp As Point
    Dim x As Int32
    Dim y As Int32
    Dim r As Int32
    Dim maxsl As Int32
    ''' <summary>
    ''' drag starts False, and dragCursor and dragForm start as Point.Empty, with both coordinates
    ''' zero.
    ''' </summary>
    Dim drag As Boolean
    Dim dragCursor As Point
    Dim dragForm As Point
End Class
