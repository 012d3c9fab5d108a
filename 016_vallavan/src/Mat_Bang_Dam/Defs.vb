' Gathers shared constants, a height lookup for block references and a record of where two
' database objects meet. GetHeight prefers the fixed BlockTHHeight table and falls back to
' measuring the block's bounds. IntersectInform keeps the point, both objects and their ids, so
' later code can use either the objects or their ids.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Friend Module Defs
    Public Const kpath = "ByDemands\NT\MBD"
    Public Const AppName As String = "SXCAD.MBD"
    Public Const SectionName As String = "Settings"
    Public Const Caption As String = "Chương trình Mặt bằng dầm"
    Public Const XMBLT = "XMBLT"
    Public Const XMBLD = "XMBLD"
    Public Const XMBMT = "XMBMT"
    Public Const XMBMD = "XMBMD"

    ''' <summary>
    ''' These values differ from the BeamInfor constants of the same names, so which string is used
    ''' depends on the qualifier.
    ''' </summary>
    Public Const SOLID As String = "MIVELIA.PRC.3DSOLID"
    Public Const Line3d As String = "MIVELIA.PRC.3DLINE"

    ''' <summary>
    ''' Uses _Block as the key when it is given, otherwise RealName. Blocks not in the table get 90
    ''' when their bounding box is under 85 units tall and 180 otherwise, so a 120-unit box gives
    ''' 180. Bounds.Value throws when the entity has no extents.
    ''' </summary>
    Function GetHeight(ByVal br As BlockReference, Optional _Block As String = "") As Double
        Dim s As String = _Block
        If s = "" Then s = br.RealName
        If BlockTHHeight.ContainsKey(s) Then Return BlockTHHeight(s)
        Return If(br.Bounds.Value.MaxPoint.Y - br.Bounds.Value.MinPoint.Y < 85, 90, 180)
    End Function
    ''' <summary>
    ''' Keys use the default case-sensitive comparer, and only these exact names skip the bounds
    ''' measurement.
    ''' </summary>
    Public BlockTHHeight As New Dictionary(Of String, Double) From {
        {"TH.2", 90},
        {"TH.3", 90},
{"TH.6", 90},
{"TH.7", 90},
{"TH.8", 90},
{"TH.9", 90},
{"TH.11", 90},
{"TH.12", 90},
{"TH.13", 90},
{"TH.14", 90},
{"TH.15", 90},
{"TH.16", 90},
{"TH.17", 90},
{"TH.18", 90},
{"TH.19", 90},
{"TH.20", 90},
{"TH.21", 90},
{"TH.22", 90},
{"TH.23", 90},
{"TH.24", 90},
{"TH.25", 90},
{"TH.26", 90},
{"TH.27", 90},
{"TH.28", 90},
{"TH.29", 180},
{"TH.30", 180},
{"TH.31", 180},
{"TH.32", 180},
{"TH.33", 180},
{"TH.34", 90},
{"TH.35", 90},
{"TH.36", 180},
{"TH.37", 90},
{"TH.38", 180},
{"TH.39", 90},
{"TH.40", 90},
{"TH.41", 180},
{"TH.42", 90},
{"TH.43", 90},
{"TH.44", 180},
{"TH.45", 180},
{"TH.46", 180},
{"TH.47", 90},
{"TH.48", 90},
{"TH.49", 90},
{"TH.50", 90},
{"TH.51", 90},
{"TH.52", 90},
{"TH.53", 90},
{"TH.54", 90},
{"TH.55", 90},
{"TH.56", 90},
{"TH.57", 90},
{"TH.58", 90},
{"TH.59", 90},
{"TH.60", 90},
{"TH.61", 90},
{"TH.62", 90},
{"TH.63", 90},
{"TH.64", 90},
{"TH.65", 90},
{"TH.66", 90},
{"TH.67", 180},
{"TH.100", 90},
{"TH.101", 90},
{"TH.102", 90},
{"TH.103", 90},
{"TH.104", 90},
{"TH.105", 90},
{"TH.106", 90},
{"TH.107", 90},
{"TH.99", 180}
}
End Module

Public Class IntersectInform
    ''' <summary>
    ''' IntersectType stays Unknown unless it is set after construction, since neither constructor
    ''' assigns it.
    ''' </summary>
    Property IntersectType As IntersectType = IntersectType.Unknown
    Property Point As Point3d
    Property ObjectId1 As ObjectId
    Property ObjectId2 As ObjectId
    Property DBObject1 As DBObject
    Property DBObject2 As DBObject
    Property IdsAll As ObjectIdCollection

    Sub New()
    End Sub

    ''' <summary>
    ''' Object1 and Object2 must not be Nothing, because their ObjectIds are read at once. IdsAll
    ''' holds both ids in that order.
    ''' </summary>
    Sub New(p As Point3d, Object1 As DBObject, Object2 As DBObject)
        Point = p
        DBObject1 = Object1
        DBObject2 = Object2
        ObjectId1 = Object1.ObjectId
        ObjectId2 = Object2.ObjectId
        IdsAll = New ObjectIdCollection From {ObjectId1, ObjectId2}
    End Sub

End Class
End Namespace
