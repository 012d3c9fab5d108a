Imports Autodesk.AutoCAD.Windows
Namespace Mat_Bang_Dam
Public Class BoTri_GiaoPaletteSet
    Inherits PaletteSet

    ''' <summary>
    ''' Shared: one flag for all instances and every open drawing.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

End Class

End Namespace
