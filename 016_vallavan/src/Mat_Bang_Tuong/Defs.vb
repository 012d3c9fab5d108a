' Declares the shared string constants, a mutable flag and the steel section enum that the rest of
' the code reads.
Option Explicit On
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports WF = System.Windows.Forms
Imports DrawingColor = System.Drawing.Color
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Namespace Mat_Bang_Tuong
Module Defs
    Public Const AppName = "sxCAD"
    Public Const SOLID = "MIVELIA.PRC.3DSOLID"
    Public Const Line3d = "MIVELIA.PRC.3DLINE"
    ''' <summary>
    ''' Friend, so it is visible only within this assembly; it starts True and any code there can
    ''' change it.
    ''' </summary>
    Friend vie As Boolean = True
    Public Enum SteelSection
        ' Enumeration for steel sections
        I
        ''' <summary>
        ''' With default numbering, I = 0, H = 1 and V = 2.
        ''' </summary>
        H
        V
    End Enum
End Module
End Namespace
