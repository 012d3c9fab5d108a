' Extension that lifts a 2D point into 3D on the XY plane by setting Z to 0.
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
    Friend Module Point2dExtensions
        <System.Runtime.CompilerServices.Extension()>
        Public Function To3d(ByVal p As Point2d) As Point3d
            Return New Point3d(p.X, p.Y, 0)
        End Function
    End Module
End Namespace
