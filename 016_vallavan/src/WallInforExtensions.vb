' Geometry helpers for walls: they build a rectangular offset outline around a segment and choose
' between two points by coordinate order.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Public Module WallInforExtensions


    ''' <summary>
    ''' Uses only the curve's end points, so an arc is outlined along its chord.
    ''' </summary>
    <Extension> Function RecOffset(cv As Curve, left As Double, right As Double) As Polyline
        Return RecOffset(cv.StartPoint, cv.EndPoint, left, right)
    End Function
    ''' <summary>
    ''' V0 is the unit left normal of p1→p2. For (0,0)→(10,0) with left 2 and right 3, the vertices
    ''' are (0,2), (10,2), (10,-3) and (0,-3). Color 256 is ByLayer.
    ''' </summary>
    <Extension> Function RecOffset(p1 As Point3d, p2 As Point3d, left As Double, right As Double) As Polyline
        Dim V0 = p1.GetVectorTo(p2).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal
        Dim Pl1 = Curves.FromVertexs({p1 + V0 * left, p2 + V0 * left, p2 - V0 * right, p1 - V0 * right})
        Pl1.Closed = True
        Pl1.ColorIndex = 256
        Return Pl1
    End Function
    <Extension> Function IsUpperLeftOf(p1 As Point3d, p2 As Point3d) As Boolean
        Return p1.Dist2d(p1.GetUpperLeft(p2)) < 0.00001
    End Function
    ''' <summary>
    ''' A tighter variant: the X tolerance is 0.00001, the Y tolerance is 0.001, and a tie on Y
    ''' returns p2.
    ''' </summary>
    <Extension> Function GetUpperLeft1(p1 As Point3d, p2 As Point3d) As Point3d
        If p1.X < p2.X - 0.00001 Then
            Return p1
        ElseIf Maths.Eq(p1.X, p2.X, 0.00001) Then
            If p1.Y < p2.Y - 0.001 Then
                Return p1
            Else
                Return p2
            End If
        Else
            Return p2
        End If
    End Function
    ''' <summary>
    ''' Picks the point with the smaller X, then the one with the smaller Y. Differences within 1
    ''' unit count as equal, and a full tie returns p1.
    ''' </summary>
    <Extension> Function GetUpperLeft(p1 As Point3d, p2 As Point3d) As Point3d
        Dim sai_so = 1
        If p1.X < p2.X - sai_so Then
            Return p1
        ElseIf p2.X < p1.X - sai_so Then
            Return p2
        ElseIf p1.Y < p2.Y - sai_so Then
            Return p1
        ElseIf p2.Y < p1.Y - sai_so Then
            Return p2
        Else
            Return p1
        End If
    End Function
    <Extension> Function GetLowerRight(p1 As Point3d, p2 As Point3d) As Point3d
        Return Coords.Far(p1.GetUpperLeft(p2), p1, p2)
    End Function
End Module
