Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
''' <summary>
''' A grid axis of the plan: its centre line (lines on the LA_TRUC layer) and the name written in its bubble,
''' or a point on the axis with its name or level (section cuts).
''' </summary>
Public Class GridInfor
    Public Property CenterLine As Curve
    Public Property Name As String = ""
    Public Property Position As Point3d
    Public Property Level As Double

    Public Sub New()
    End Sub

    Public Sub New(p As Point3d, _name As String)
        Position = p
        Name = _name
    End Sub

    Public Sub New(p As Point3d, _level As Double)
        Position = p
        Level = _level
    End Sub

    Public Sub New(ln As Curve, _name As String)
        CenterLine = ln
        Name = _name
        Position = ln.StartPoint
    End Sub

    ''' <summary>
    ''' The grid lines of the drawing (inside boundary when given), each named by the nearest text
    ''' standing within 1500 of one of its ends.
    ''' </summary>
    Public Shared Function GetGrids(Optional boundary As Curve = Nothing) As List(Of GridInfor)
        Dim result As New List(Of GridInfor)
        Dim ed = EDs.ED
        Dim lnids = EDs.SelectAll(ed, 0, "LINE,LWPOLYLINE", 8, LA_TRUC())
        Dim txids = EDs.SelectAll(ed, 0, "TEXT,MTEXT")
        Using tr = Curs.Start()
            Dim texts As New List(Of Tuple(Of Point3d, String))
            For Each id In txids
                Dim t = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                If t IsNot Nothing Then texts.Add(Tuple.Create(t.Position, t.TextString)) : Continue For
                Dim mt = TryCast(tr.GetObject(id, OpenMode.ForRead), MText)
                If mt IsNot Nothing Then texts.Add(Tuple.Create(mt.Location, mt.Contents))
            Next
            Dim pol = If(boundary Is Nothing, Nothing, Curves.Coordinates(boundary))
            For Each id In lnids
                Dim ln = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                If ln Is Nothing Then Continue For
                If pol IsNot Nothing AndAlso Not Coords.Inside(Curves.MidPoint(ln), pol) Then Continue For
                Dim nm = texts.Where(Function(x) Math.Min(x.Item1.DistanceTo(ln.StartPoint), x.Item1.DistanceTo(ln.EndPoint)) < 1500).
                    OrderBy(Function(x) Math.Min(x.Item1.DistanceTo(ln.StartPoint), x.Item1.DistanceTo(ln.EndPoint))).FirstOrDefault()
                result.Add(New GridInfor(CType(ln.Clone(), Curve), If(nm Is Nothing, "", nm.Item2)))
            Next
            tr.Commit()
        End Using
        Return result
    End Function
End Class

''' <summary>
''' A slab region of a plan with its thickness and level.
''' </summary>
Public Class PlanRegion
    Public Property Boundary As Curve
    Public Property Thickness As Double
    Public Property Level As Double
    Public Property Name As String = ""

    Public Sub New()
    End Sub

    Public Sub New(_boundary As Curve, _thickness As Double, _level As Double, _name As String)
        Boundary = _boundary
        Thickness = _thickness
        Level = _level
        Name = _name
    End Sub
End Class
End Namespace
