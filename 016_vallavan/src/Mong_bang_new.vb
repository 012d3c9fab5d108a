' Declares part of a designer-generated Windows Forms class that imports AutoCAD namespaces,
' holding its button, group box, check box, link label and label controls plus several private
' form-level fields.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput.Editor

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these controls receive their events, and
    ''' assigning a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents btnThem As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_NoiSoLeCC As System.Windows.Forms.CheckBox
    Friend WithEvents bVe1CC As System.Windows.Forms.Button
    Friend WithEvents bVeNhieuCC As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level makes these fields Private, so each Integer starts at 0 until assigned.
    ''' </summary>
    Dim x As Integer
    ''' <summary>
    ''' g stays Nothing until something assigns it.
    ''' </summary>
    Dim g As System.Drawing.Graphics
    Dim y As Integer
    Dim r As Integer
    Dim maxsl As Integer
    Dim algleft As Integer
    ''' <summary>
    ''' currentFilePathNP starts as Nothing rather than an empty string.
    ''' </summary>
    Dim currentFilePathNP As String
End Class
