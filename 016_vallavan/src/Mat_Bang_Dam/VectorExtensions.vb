' Extension that projects a 3D vector onto the default XY plane and returns its angle from the X
' axis, in radians.
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
    Friend Module VectorExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function Angle(ByVal v3d As Vector3d) As Double
            Return v3d.AngleOnPlane(New Plane())
        End Function
    End Module
End Namespace
