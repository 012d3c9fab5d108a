' Extension helpers for AutoCAD points and extents, covering an XY containment test, growing a
' box, testing whether a point path cuts a box, picking a named anchor point of a box, and moving,
' mirroring, rotating and scaling points with Matrix3d transforms. Anchor points are built from
' MinPoint and MaxPoint. GetPoint maps an ExtentsAlign value to one of those anchor helpers, and
' InsideP walks a fixed path over the box and tests it against the given points with CrossP.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Namespace Tao_Thep
Module GeometryExtensions
    ''' <summary>
    ''' Hàm kiểm tra điểm có nằm trong Extent 3D hay không.
    ''' </summary>
    ''' <param name="ext">Điểm 3D cần kiểm tra.</param>
    ''' <param name="extother">Extent 3D.</param>
    ''' <returns>Trả về True nếu điểm "ext" nằm trong Extent3d "extother", trả về  False nếu điểm "ext" ngoài Extent3d "extother".</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Inside(ByVal ext As Point3d, ByVal extother As Extents3d) As Boolean
        ' Only X and Y are compared, so Z is ignored and the border counts as inside; for example,
        ' box (0,0)-(10,5) and point (10,5,99) give True.
        Return extother.MinPoint.X <= ext.X AndAlso extother.MinPoint.Y <= ext.Y AndAlso extother.MaxPoint.X >= ext.X AndAlso extother.MaxPoint.Y >= ext.Y
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetOffset(ByVal ext As Extents3d, d As Double) As Extents3d
        ' Grows the box by d on every XY side and leaves Z alone; for example, (0,0)-(10,5) with
        ' d=2 becomes (-2,-2)-(12,7), and a negative d shrinks it.
        Return New Extents3d(ext.MinPoint.Move(-d, -d, 0), ext.MaxPoint.Move(d, d, 0))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function InsideP(ByVal ext1 As Extents3d, pts As IEnumerable(Of Point3d)) As Boolean
        ' Seven points give six segments: the four sides starting from the top-right corner, then
        ' top-right to Center1 and Center1 to bottom-left, so a path lying wholly inside can still
        ' hit.
        Dim ll = New List(Of Point3d) From {ext1.MaxPoint, ext1.TopLeft, ext1.MinPoint, ext1.BottomRight, ext1.MaxPoint, ext1.Center1, ext1.MinPoint}
        Dim l2 = pts.ToList
        'chu vi co 4 điem
        'hop cat cung co 4 canh
        If l2.Count < 2 Then Return False
        Dim pt As Point3d = Nothing
        ' Both loops stop one short so that each index is paired with the next one; pts is treated
        ' as an open path, so its last point is never joined back to its first.
        For i = 0 To ll.Count - 1 - 1
            For j = 0 To l2.Count - 1 - 1
                ' pt only receives the crossing point and is not used afterwards; the first hit
                ' ends the search.
                If ll(i).CrossP(ll(i + 1), l2(j), l2(j + 1), pt, Intersect.OnBothOperands, False) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function InsideP(ByVal ext1 As Extents3d, pts As Point3dCollection) As Boolean
        ' Converts to a list and reuses the IEnumerable overload.
        Return ext1.InsideP(pts.ToList)
    End Function

    ''' <summary>
    ''' Hàm xác định vị trí bounds extent
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPoint(Extent As Extents3d, nal As ExtentsAlign) As Point3d
        ' Center1 is the default, which covers MiddleCenter and any unlisted value.
        Dim pt As Point3d = Extent.Center1
        If nal = ExtentsAlign.BottomLeft Then
            pt = Extent.BottomLeft
        ElseIf nal = ExtentsAlign.BottomCenter Then
            pt = Extent.BottomCenter
        ElseIf nal = ExtentsAlign.BottomRight Then
            pt = Extent.BottomRight
        ElseIf nal = ExtentsAlign.TopLeft Then
            pt = Extent.TopLeft
        ElseIf nal = ExtentsAlign.TopCenter Then
            pt = Extent.TopCenter
        ElseIf nal = ExtentsAlign.TopRight Then
            pt = Extent.TopRight
        ElseIf nal = ExtentsAlign.MiddleLeft Then
            pt = Extent.MiddleLeft
        ElseIf nal = ExtentsAlign.MiddleRight Then
            pt = Extent.MiddleRight
        End If
        Return pt
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function MiddleCenter3d(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0.5 * (ext.MinPoint.Z + ext.MaxPoint.Z))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function MiddleCenter3d(ext As Entity) As Point3d
        ' Bounds.Value throws when the entity has no bounds.
        Return ext.Bounds.Value.MiddleCenter3d
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function MiddleCenterE(ext As Entity) As Point3d
        Return ext.Bounds.Value.MiddleCenter
    End Function
    ''' <summary>
    ''' Unlike MiddleCenter3d, Z is set to 0 here.
    ''' </summary>
    Public Function MiddleCenter(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    Public Function MiddleLeft(ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    Public Function MiddleRight(ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    Public Function TopLeft(ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
    End Function
    Public Function TopCenter(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0)
    End Function
    Public Function BottomCenter(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0)
    End Function
    Public Function TopRight(ext As Extents3d) As Point3d
        ' Keeps the Z of MaxPoint, while the other corner helpers set Z to 0 or, for BottomLeft,
        ' return MinPoint.
        Return ext.MaxPoint
    End Function
    Public Function BottomRight(ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0.0)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Bound(ext As Extents3d) As Point3dCollection
        ' Corners run counter-clockwise from bottom-left.
        Return New Point3dCollection From {ext.MinPoint, ext.BottomRight, ext.MaxPoint, ext.TopLeft}
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function BottomLeft(ext As Extents3d) As Point3d
        Return ext.MinPoint
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Move(p As Point3d, v3d As Vector3d) As Point3d
        Return p + v3d
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Move(p As Point3d, p1 As Point3d) As Point3d
        ' Treats p1 as an offset and adds it coordinate by coordinate.
        Return New Point3d(p.X + p1.X, p.Y + p1.Y, p.Z + p1.Z)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Move(p As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        ' Shifts p by the vector from p1 to p2, not to p2 itself.
        Return p.TransformBy(Matrix3d.Displacement(p1.GetVectorTo(p2)))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Mirroring(p As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        ' Reflects p across the line through p1 and p2.
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(p1, p2)))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Mirroring(p As Point3d, pcenter As Point3d) As Point3d
        ' Point reflection through pcenter, so (2,3) about (0,0) becomes (-2,-3).
        Return p.TransformBy(Matrix3d.Mirroring(pcenter))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function MirroringX(p As Point3d, x As Double) As Point3d
        ' Mirror line is the vertical x = x, and 10000 only sets its direction; for example, x=5
        ' maps (2,3) to (8,3).
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(New Point3d(x, 0, 0), New Point3d(x, 10000, 0))))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function MirroringY(p As Point3d, y As Double) As Point3d
        ' Mirror line is the horizontal y = y; for example, y=1 maps (2,3) to (2,-1).
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(New Point3d(0, y, 0), New Point3d(10000, y, 0))))
    End Function

    ''' <summary>
    ''' Hàm xoay quanh 1 điểm void R(<paramref name="p"/>, <paramref name="center"/>, <paramref name="angle"/>)
    ''' </summary>
    ''' <param name="p">Điểm</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Rotate(p As Point3d, center As Point3d, angle As Double) As Point3d
        ' Rotates about the Z axis through center, with angle in radians, counter-clockwise when
        ' positive.
        Return p.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, center))
    End Function

    ''' <summary>
    ''' Hàm phóng to hoặc thu nhỏ quanh 1 điểm void S(<paramref name="p"/>, <paramref name="center"/>, <paramref name="sc"/>)
    ''' </summary>
    ''' <param name="p">Điểm</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Scale(p As Point3d, center As Point3d, sc As Double) As Point3d
        ' sc=2 doubles the distance from center; for example, (3,0) about (1,0) becomes (5,0).
        Return p.TransformBy(Matrix3d.Scaling(sc, center))
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Center1(ext As Extents3d) As Point3d
        Return Coords.Center(ext)
    End Function
    ''' <summary>
    ''' MiddleCenter has no branch in GetPoint and falls back to Center1.
    ''' </summary>
    Public Enum ExtentsAlign
        MiddleLeft = 0
        MiddleRight = 1
        MiddleCenter = 2
        BottomLeft = 3
        BottomCenter = 4
        BottomRight = 5
        TopLeft = 6
        TopRight = 7
        TopCenter = 8
    End Enum
End Module
End Namespace
