Imports Autodesk.AutoCAD.Geometry
Namespace ETABS
''' <summary>
''' Đại diện cho một lô thiết kế (Batch).
''' </summary>
Public Class EtabsBatch(Of T)
    ''' <summary>
    ''' Each batch carries its own origin, defaulting to the world origin.
    ''' </summary>
    Public Property Origin As Point3d = Point3d.Origin
    Public Property Items As New List(Of T)
End Class
End Namespace
