' A PaletteSet subclass that only declares a shared visibility flag, which starts as False.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
    Public Class THKLDAMPalette
        Inherits PaletteSet
        Private Shared wasVisible As Boolean = False

    End Class
End Namespace
