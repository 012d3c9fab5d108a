' Groups a set of values, with flags for SH and L, and the ObjectId and position of the source
' entity.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Thep_BatKy
    Public Class SteelTextResult
        Public SH As String = ""
        Public SL As Integer = 1
        Public DK As Integer = 0
        Public L As Double = 0.0
        ''' <summary>
        ''' Both flags start False, so a default SH or L doesn't count as set until a flag is turned
        ''' on.
        ''' </summary>
        Public HasSH As Boolean = False
        Public HasL As Boolean = False
        Public SourceTextId As ObjectId = ObjectId.Null
        Public SourceTextPosition As Point3d = Point3d.Origin
    End Class
End Namespace
