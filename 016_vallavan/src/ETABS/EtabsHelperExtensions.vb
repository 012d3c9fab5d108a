' Geometry helpers: a tolerance comparison and flat midpoints, where an entity's centre comes from
' its bounding extents.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace ETABS
Public Module EtabsHelperExtensions
    ''' <summary>
    ''' Both ends are excluded: with the default 0.1, Eq(5.05, 5) is true but Eq(5.1, 5) is false.
    ''' </summary>
    Public Function Eq(ByVal a As Double, ByVal value As Double, Optional ByVal epxilon As Double = 0.1) As Boolean
        Return (a > (value - epxilon)) AndAlso (a < (value + epxilon))
    End Function
    Public Function MidPointTo(p1 As Point3d, p2 As Point3d) As Point3d
        ' Z is always 0, so the midpoint lies in the XY plane.
        Return New Point3d(0.5 * (p1.X + p2.X), 0.5 * (p1.Y + p2.Y), 0)
    End Function
    Public Function MiddleCenter(e3d As Extents3d) As Point3d
        Return MidPointTo(e3d.MinPoint, e3d.MaxPoint)
    End Function
    Public Function MiddleCenter(e3d As Entity) As Point3d
        ' Reading Value throws when the entity has no bounds.
        Return MiddleCenter(e3d.Bounds.Value)
    End Function


End Module
End Namespace
