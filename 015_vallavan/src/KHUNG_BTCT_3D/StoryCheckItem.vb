' Holds one story entry as an id, a display name and a selection flag, with no behavior of its
' own.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace KHUNG_BTCT_3D

    Public Class StoryCheckItem
        Public Property Id As String
        Public Property Name As String
        Public Property IsSelected As Boolean
    End Class
End Namespace
