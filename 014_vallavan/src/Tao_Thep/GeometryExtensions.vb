' Extension methods on AutoCAD Extents3d and Point3d that derive named anchor points of a box,
' test boxes and point chains for crossing or containment, and apply single transforms (move,
' mirror, rotate, scale) to a point. The crossing tests turn a box into a seven-point path:
' MaxPoint, TopLeft, MinPoint, BottomRight, back to MaxPoint (the four edges), then through
' Center1 to MinPoint. Each consecutive pair of that path is tested against each consecutive pair
' of the other chain with Intersect2dExtension.CrossP. Containment tests compare X and Y only,
' with edges counted as inside.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Tao_Thep
Module GeometryExtensions

    ''' <summary>
    ''' Picks which anchor point GetPoint returns.
    ''' </summary>
    Public Enum ExtentsAlign
        MiddleLeft
        MiddleRight
        MiddleCenter
        BottomLeft
        BottomCenter
        BottomRight
        TopLeft
        TopRight
        TopCenter
    End Enum
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetOffset(ByVal ext As Extents3d, ByVal d As Double) As Extents3d
        ' Offsets MinPoint by -d and MaxPoint by +d in X and Y, so a negative d moves the corners
        ' toward each other.
        Return New Extents3d(ext.MinPoint.Move(-d, -d), ext.MaxPoint.Move(d, d))
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function InsideP(ByVal ext1 As Extents3d, ByVal pts As IEnumerable(Of Point3d)) As Boolean
        ' Tests whether the chain pts meets the box path; a chain lying wholly inside the outline
        ' that touches neither the edges nor the Center1 path gives False.
        Dim ls As List(Of Point3d)
        Dim lsb As New List(Of Point3d)
        With lsb
            .Add(ext1.MaxPoint)
            .Add(TopLeft(ext1))
            .Add(ext1.MinPoint)
            .Add(BottomRight(ext1))
            .Add(ext1.MaxPoint)
            .Add(Center1(ext1))
            .Add(ext1.MinPoint)
        End With
        ls = lsb
        Dim lspts = pts.ToList
        ' One point forms no segment, so the answer is False without testing.
        If lspts.Count < 2 Then Return False
        ' Receives the intersection point from CrossP, which is not used afterwards.
        Dim pi As Point3d = Nothing
        ' Runs to Count-2 so that i+1 stays in range; the seven-point path yields six segments.
        For i As Integer = 0 To ls.Count - 1 - 1
            For j As Integer = 0 To lspts.Count - 1 - 1

                ' The first segment pair that meets on both operands ends the search with True.
                If Intersect2dExtension.CrossP(ls.Item(i), ls.Item(i + 1), lspts.Item(j), lspts.Item(j + 1), pi, Intersect.OnBothOperands, False) Then Return True
            Next
        Next
        Return False
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function InsideP(ByVal ext1 As Extents3d, ByVal pts As Point3dCollection) As Boolean
        Return ext1.InsideP(pts.ToList)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function CrossP(ByVal ext1 As IEnumerable(Of Point3d), ByVal ext2 As IEnumerable(Of Point3d)) As Boolean
        Dim ls As List(Of Point3d) = ext1.ToList
        Dim lspts As List(Of Point3d) = ext2.ToList
        Dim pi As Point3d = Nothing
        For i As Integer = 0 To ls.Count - 1 - 1
            For j As Integer = 0 To lspts.Count - 1 - 1
                If Intersect2dExtension.CrossP(ls.Item(i), ls.Item(i + 1), lspts.Item(j), lspts.Item(j + 1), pi, Intersect.OnBothOperands, False) Then Return True
            Next
        Next
        Return False
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function CrossP(ByVal ext1 As Extents3d, ByVal ext2 As Extents3d) As Boolean
        Dim ls As List(Of Point3d)
        Dim lsb As New List(Of Point3d)
        With lsb
            .Add(ext1.MaxPoint)
            .Add(TopLeft(ext1))
            .Add(ext1.MinPoint)
            .Add(BottomRight(ext1))
            .Add(ext1.MaxPoint)
            .Add(Center1(ext1))
            .Add(ext1.MinPoint)
        End With
        ls = lsb

        Dim lspts As List(Of Point3d)
        Dim lspb As New List(Of Point3d)
        With lspb
            .Add(ext2.MaxPoint)
            .Add(TopLeft(ext2))
            .Add(ext2.MinPoint)
            .Add(BottomRight(ext2))
            .Add(ext2.MaxPoint)
            .Add(Center1(ext2))
            .Add(ext2.MinPoint)
        End With
        lspts = lspb

        Return ls.CrossP(lspts)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetPoint(ByVal Extent As Extents3d, ByVal nal As ExtentsAlign) As Point3d
        ' Center1 is the default, so MiddleCenter and any value without a Case return Center1 and
        ' not the MiddleCenter function.
        GetPoint = Extent.Center1
        Select Case nal
            Case ExtentsAlign.BottomLeft
                GetPoint = Extent.BottomLeft
            Case ExtentsAlign.BottomCenter
                GetPoint = Extent.BottomCenter
            Case ExtentsAlign.BottomRight
                GetPoint = Extent.BottomRight
            Case ExtentsAlign.TopLeft
                GetPoint = Extent.TopLeft
            Case ExtentsAlign.TopCenter
                GetPoint = Extent.TopCenter
            Case ExtentsAlign.TopRight
                GetPoint = Extent.TopRight
            Case ExtentsAlign.MiddleLeft
                GetPoint = Extent.MiddleLeft
            Case ExtentsAlign.MiddleRight
                GetPoint = Extent.MiddleRight
        End Select
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MiddleCenter(ByVal ext As Extents3d) As Point3d
        ' Averages both corners in X and Y; Z is always 0, whatever the Z of the box.
        Return New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MiddleLeft(ByVal ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MiddleRight(ByVal ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    ''' <summary>
    ''' Like the other derived anchors, sets Z to 0, whereas TopRight and BottomLeft return the
    ''' stored corners with their own Z.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function TopLeft(ByVal ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function TopCenter(ByVal ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BottomCenter(ByVal ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function TopRight(ByVal ext As Extents3d) As Point3d
        Return ext.MaxPoint
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BottomRight(ByVal ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Bound(ByVal ext As Extents3d) As Point3dCollection
        ' Four corners counterclockwise from bottom-left, without repeating the first point to
        ' close the loop.
        Dim pts As New Point3dCollection
        With pts
            .Add(ext.MinPoint)
            .Add(ext.BottomRight)
            .Add(ext.MaxPoint)
            .Add(ext.TopLeft)
        End With
        Return pts
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BottomLeft(ByVal ext As Extents3d) As Point3d
        Return ext.MinPoint
    End Function
    '.............................................................................................
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Move(ByVal p As Point3d, ByVal v3d As Vector3d) As Point3d
        Return p + v3d
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Move(ByVal p As Point3d, ByVal p1 As Point3d) As Point3d
        ' Adds p1 coordinate by coordinate, so p1 acts as an offset, not as a position.
        Return New Point3d(p.X + p1.X, p.Y + p1.Y, p.Z + p1.Z)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Move(ByVal p As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d) As Point3d
        ' Translates by the vector from p1 to p2, e.g. p (1,1,0), p1 (0,0,0), p2 (2,3,0) gives
        ' (3,4,0).
        Dim v As Vector3d = p1.GetVectorTo(p2)
        Dim mvtrans As Matrix3d = Matrix3d.Displacement(v)
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Mirroring(ByVal p As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d) As Point3d
        ' Reflects p across the infinite line through p1 and p2; p1 and p2 must differ for the
        ' line to exist.
        Dim mvtrans As Matrix3d = Matrix3d.Mirroring(New Line3d(p1, p2))
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Mirroring(ByVal p As Point3d, ByVal pcenter As Point3d) As Point3d
        ' Point reflection through pcenter, e.g. (1,0,0) about (2,0,0) gives (3,0,0).
        Dim mvtrans As Matrix3d = Matrix3d.Mirroring(pcenter)
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MirroringX(ByVal p As Point3d, ByVal x As Double) As Point3d
        ' The line is vertical at X = x; the 10000 only sets its direction, e.g. (1,5,0) with x =
        ' 3 gives (5,5,0).
        Dim mvtrans As Matrix3d = Matrix3d.Mirroring(New Line3d(New Point3d(x, 0, 0), New Point3d(x, 10000, 0)))
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MirroringY(ByVal p As Point3d, ByVal y As Double) As Point3d
        ' Mirrors across the horizontal line Y = y, built the same way as MirroringX.
        Dim mvtrans As Matrix3d = Matrix3d.Mirroring(New Line3d(New Point3d(0, y, 0), New Point3d(10000, y, 0)))
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Rotate(ByVal p As Point3d, ByVal center As Point3d, ByVal angle As Double) As Point3d
        ' Rotates about an axis parallel to Z through center, angle in radians, counterclockwise
        ' seen from +Z: (1,0,0) about the origin by pi/2 gives (0,1,0).
        Dim mvtrans As Matrix3d = Matrix3d.Rotation(angle, Vector3d.ZAxis, center)
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Scale(ByVal p As Point3d, ByVal center As Point3d, ByVal sc As Double) As Point3d
        ' Uniform scaling about center, e.g. (2,0,0) about (1,0,0) with sc 3 gives (4,0,0).
        Dim mvtrans As Matrix3d = Matrix3d.Scaling(sc, center)
        Return p.TransformBy(mvtrans)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Center1(ByVal ext As Extents3d) As Point3d
        Return ext.MaxPoint.MidPointTo(ext.MinPoint, 0.5)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Inside(ByVal ext As Extents3d, ByVal extother As Extents3d) As Boolean
        ' True when ext lies within extother, edges included. For example (1,1)-(2,2) inside
        ' (0,0)-(2,2) is True.
        Return (extother.MinPoint.X <= ext.MinPoint.X) _
            AndAlso (extother.MinPoint.Y <= ext.MinPoint.Y) _
            AndAlso (extother.MaxPoint.X >= ext.MaxPoint.X) _
            AndAlso (extother.MaxPoint.Y >= ext.MaxPoint.Y)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Inside(ByVal ext As Point3d, ByVal extother As Extents3d) As Boolean
        ' Inclusive on all four edges, so a point on the boundary counts as inside.
        Return (extother.MinPoint.X <= ext.X) _
            AndAlso (extother.MinPoint.Y <= ext.Y) _
            AndAlso (extother.MaxPoint.X >= ext.X) _
            AndAlso (extother.MaxPoint.Y >= ext.Y)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Inside(ByVal ext As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, Optional ByVal checkvalue As Double = 0.000001) As Boolean
        ' A point lies on segment p1-p2 exactly when its two distances sum to the segment length.
        ' For example (1,0) with (0,0)-(2,0) gives 1+1 = 2, True, while (1,1) gives about 2.83,
        ' False. checkvalue is the tolerance passed to Maths.Eq.
        Return Maths.Eq(ext.DistanceTo(p1) + ext.DistanceTo(p2), p1.DistanceTo(p2), checkvalue)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Width(ByVal ext As Extents3d) As Double
        ' Extent along X; Height below does the same along Y.
        Return ext.MaxPoint.X - ext.MinPoint.X
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Height(ByVal ext As Extents3d) As Double
        Return ext.MaxPoint.Y - ext.MinPoint.Y
    End Function
End Module
End Namespace
