' Point3d, Point3dCollection and Extents3d helpers for AutoCAD drawings: coordinate replacement,
' offsets, distances, nearest and farthest picks, parsing, collection conversion and polar
' placement. Most functions build and return new values. The exceptions are Add and Swap, which
' change the collection passed in. Many helpers chain through each other: ToCollection, ToArray
' and ToList1 convert between collection types, and the Polar overloads share GetAngleTo for
' XY-plane angles. GetPointList reads block positions from the working database, and ToWCS and
' ToUCS use the active editor's UCS.
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Internal

Namespace Mat_Bang_Dam
Public Module Point3dExtensions
    ''' <summary>
    ''' Z comes from the optional argument, not from pt, so (1,2,5).MatchX(9) gives (9,2,0); the
    ''' Point3d overloads below keep pt's other coordinates instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function MatchX(pt As Point3d, x As Double, Optional z As Double = 0) As Point3d
        Return New Point3d(x, pt.Y, z)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchY(pt As Point3d, y As Double, Optional z As Double = 0) As Point3d
        Return New Point3d(pt.X, y, z)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchZ(pt As Point3d, Optional z As Double = 0) As Point3d
        Return New Point3d(pt.X, pt.Y, z)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchX(pt As Point3d, pt1 As Point3d) As Point3d
        Return New Point3d(pt1.X, pt.Y, pt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function MatchY(pt As Point3d, pt1 As Point3d) As Point3d
        Return New Point3d(pt.X, pt1.Y, pt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function MatchZ(pt As Point3d, pt1 As Point3d) As Point3d
        Return New Point3d(pt.X, pt.Y, pt1.Z)
    End Function

    ''' <summary>
    ''' Returns a new reversed collection and leaves the input in its original order.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Reverse(pts As Point3dCollection) As Point3dCollection
        Return Point3dExtensions.ToCollection(Enumerable.Reverse(ToArray(pts)))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Move(p As Point3d, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0) As Point3d
        Return New Point3d(p.X + x, p.Y + y, p.Z + z)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Center(ext As Extents3d) As Point3d
        Return New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, (ext.MinPoint.Z + ext.MaxPoint.Z) / 2)
    End Function

    ''' <summary>
    ''' Sums only the XY lengths of consecutive segments (the path is open, so there is no closing
    ''' segment): (0,0),(3,4),(3,10) gives 5+6=11. Lists with fewer than two points give 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function TotalLength(pts As List(Of Point3d)) As Double
        Dim tt As Double = 0
        If pts.Count > 1 Then
            For i = 0 To pts.Count - 1 - 1
                tt += Point3dExtensions.Dist2d(pts(i), pts(i + 1))
            Next
        End If
        Return tt
    End Function

    ''' <summary>
    ''' True only when every point of thatpts passes Coords.Inside against pts, so an empty thatpts
    ''' gives True. The pts collection is rebuilt for each tested point.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Contains(pts As List(Of Point3d), thatpts As List(Of Point3d)) As Boolean
        Return Not thatpts.Any(Function(x) Coords.Inside(x, ToCollection(pts)) = False)
    End Function
    ''' <summary>
    ''' Rotates the A-to-B direction by -90° and +90° about Z from a and checks which offset point
    ''' lies nearer to check, using 3D distance. It returns True when check is nearer the -90°
    ''' point, and False on a tie.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsLeft(check As Point3d, a As Point3d, b As Point3d) As Boolean
        Return check.DistanceTo(a + a.GetVectorTo(b).RotateBy(-PI / 2, Vector3d.ZAxis)) < check.DistanceTo(a + a.GetVectorTo(b).RotateBy(PI / 2, Vector3d.ZAxis))
    End Function

    ''' <summary>
    ''' Sign of the 2D cross product of AB and A-check: a=(0,0), b=(1,0), check=(0,1) gives
    ''' 1*1-0*0=1, so True. Collinear points give 0 and so False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsLeft1(check As Point3d, a As Point3d, b As Point3d) As Boolean
        Return (b.X - a.X) * (check.Y - a.Y) - (b.Y - a.Y) * (check.X - a.X) > 0
    End Function

    ''' <summary>
    ''' With every argument left out, the origin is appended.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(pts As Point3dCollection, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0)
        pts.Add(New Point3d(x, y, z))
    End Sub

    ''' <summary>
    ''' Parentheses are stripped and the text is split on commas, so "(1,2)" becomes (1,2,0). Text
    ''' with fewer than two parts returns the origin, and a third part, when present, becomes Z.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToPoint3d(str0 As String) As Point3d
        Dim p0 As New Point3d
        Dim s0() As String = str0.Replace("(", "").Replace(")", "").Split(","c)
        If s0.Length > 1 Then
            p0 = New Point3d(Maths.ToDouble(s0(0)), Maths.ToDouble(s0(1)), If(s0.Length > 2, Maths.ToDouble(s0(2)), 0))
        End If
        Return p0
    End Function

    ''' <summary>
    ''' Collects insertion points of the block references among ids, in id order. Other object types
    ''' are skipped. With skipduplicate set, a position is added only if Point3dCollection.Contains
    ''' reports it absent.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetPointList(ByVal ids As ObjectIdCollection, Optional skipduplicate As Boolean = True) As Point3dCollection
        Dim mypts As New Point3dCollection
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction
            For Each id As ObjectId In ids
                Dim en As BlockReference = TryCast(trans.GetObject(id, OpenMode.ForRead), BlockReference)
                If en Is Nothing Then Continue For
                If skipduplicate = False OrElse mypts.Contains(en.Position) = False Then mypts.Add(en.Position)
            Next
            ' The transaction only reads, and Commit ends it normally.
            trans.Commit()
        End Using
        Return mypts
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MidPointTo(p1 As Point3d, p2 As Point3d, Optional param As Double = 0.5) As Point3d
        Return Polar(p1, p2, param * p1.DistanceTo(p2))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Dist(pts As Point3dCollection, i As Integer, j As Integer) As Double
        If i >= 0 AndAlso i < pts.Count AndAlso j >= 0 AndAlso j < pts.Count Then
            Return pts(i).DistanceTo(pts(j))
        End If
        Return 0
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Equal(pt As Point3d, thatpt As Point3d, Optional tol As Double = 0.000001) As Boolean
        ' Strict comparison, so points exactly tol apart are not equal.
        Return pt.DistanceTo(thatpt) < tol
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function RoundTo(pt As Point3d, dec As Integer) As Point3d
        Return New Point3d(Math.Round(pt.X, dec), Math.Round(pt.Y, dec), Math.Round(pt.Z, dec))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Near(p As Point3d, ParamArray pts() As Point3d) As Point3d
        Return pts.OrderBy(Function(x) x.DistanceTo(p)).ToArray()(0)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Near(p As Point3d, pts As List(Of Point3d)) As Point3d
        Return pts.OrderBy(Function(x) x.DistanceTo(p)).ToArray()(0)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Near(p As Point3d, pts As Point3dCollection) As Point3d
        ' Converts the collection to a list and reuses the list overload.
        Return Near(p, ToList1(pts))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToCollection(dbs As IEnumerable(Of Point3d)) As Point3dCollection
        ' An empty sequence goes to the parameterless constructor. Count enumerates dbs once
        ' before ToArray enumerates it again.
        Return If(dbs.Count > 0, New Point3dCollection(dbs.ToArray), New Point3dCollection())
    End Function

    ''' <summary>
    ''' Returns the nearest point farther than tol. With p=(0,0), tol=0.1 and pts (0,0),(5,0),(2,0),
    ''' the sorted order is (0,0),(2,0),(5,0), giving (2,0). If none is farther, the farthest one
    ''' (the last) is returned, and an empty input throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function NearBut(p As Point3d, tol As Double, ParamArray pts() As Point3d) As Point3d
        Dim arr() As Point3d = pts.OrderBy(Function(x) x.DistanceTo(p)).ToArray
        For Each pt In arr
            If pt.DistanceTo(p) > tol Then Return pt
        Next
        Return arr.Last
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Far(p As Point3d, ParamArray pts() As Point3d) As Point3d
        Return pts.OrderByDescending(Function(x) x.DistanceTo(p)).ToArray()(0)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Far(p As Point3d, pts As IEnumerable(Of Point3d)) As Point3d
        Return pts.OrderByDescending(Function(x) x.DistanceTo(p)).ToArray()(0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Dist2d(pt As Point3d, pt2 As Point3d) As Double
        Return NoZ(pt).DistanceTo(NoZ(pt2))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function To2d(p As Point3d) As Point2d
        Return New Point2d(p.X, p.Y)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function NoZ(p As Point3d) As Point3d
        Return New Point3d(p.X, p.Y, 0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function NoZ(pts As Point3dCollection) As Point3dCollection
        Return Point3dExtensions.ToCollection(ToList1(pts).Select(Function(x) New Point3d(x.X, x.Y, 0)))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub Swap(pts As Point3dCollection, i As Integer, j As Integer)
        Dim pt = pts(i)
        pts(i) = pts(j)
        pts(j) = pt
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(pts As Point3dCollection, ptsthat As Point3dCollection)
        For Each pt As Point3d In ptsthat
            pts.Add(pt)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList1(pts As Point3dCollection) As List(Of Point3d)
        Return New List(Of Point3d)(ToArray(pts))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToArray(pts As Point3dCollection) As Point3d()
        ' With Count 0 the bound is -1, which declares an empty array.
        Dim arr(pts.Count - 1) As Point3d
        pts.CopyTo(arr, 0)
        Return arr
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToWCS(pt As Point3d) As Point3d
        Return pt.TransformBy(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToUCS(pt As Point3d) As Point3d
        Return pt.TransformBy(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.Inverse)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Polar(ByVal basepoint As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        Return New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function PolarUp(ByVal basepoint As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        Dim p1 As Point3d = Polar(basepoint, angle, Maths.Abs(distance))
        Dim p2 As Point3d = Polar(basepoint, angle + PI, Maths.Abs(distance))
        Return If(p1.Y > p2.Y, Polar(basepoint, angle, distance), Polar(basepoint, angle + PI, distance))
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function PolarDown(ByVal basepoint As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        Dim p1 As Point3d = Polar(basepoint, angle, Maths.Abs(distance))
        Dim p2 As Point3d = Polar(basepoint, angle + PI, Maths.Abs(distance))
        Return If(p1.Y < p2.Y, Polar(basepoint, angle, distance), Polar(basepoint, angle + PI, distance))
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetAngleTo(pt1 As Point3d, pt2 As Point3d) As Double
        Return pt1.GetVectorTo(pt2).Convert2d(New Plane).Angle
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Polar(ByVal basepoint As Point3d, pt As Point3d, ByVal distance As Double) As Point3d
        Dim angle As Double = GetAngleTo(basepoint, pt)
        Return New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function PolarUp(ByVal basepoint As Point3d, pt As Point3d, ByVal distance As Double) As Point3d
        Dim angle As Double = GetAngleTo(basepoint, pt)
        Return PolarUp(basepoint, angle, distance)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function CenterPolar(Center As Point3d, p0 As Point3d, p2 As Point3d, distance As Double) As Point3d
        Dim pmid As Point3d = Coords.MidPoint(Polar(Center, GetAngleTo(Center, p0), 1), Polar(Center, GetAngleTo(Center, p2), 1))
        Return Polar(Center, GetAngleTo(Center, pmid), distance)
    End Function
End Module
End Namespace
