' Turns one axis line and a set of 2D points into Coc records and draws perpendicular dimensions
' for them. The constructor converts the Line to a LineSegment2d and keeps the points
' LocKhoangCach returns for FromTuyen. For each kept point it records the side, the foot on the
' segment (DiemGiong), the distance from the segment start to that foot (Lytrinh) and the distance
' to the segment (Cachtuyen). VeDim then walks CacCoc in sorted order and skips any Coc that has a
' same-side Coc up to 900 before it. For each remaining Coc it adds a RotatedDimension to the
' current space, each in its own committed transaction. The search helpers and AdjustAngle all
' read the CacCoc and Angle that the constructor sets.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Namespace Dimcot
    Public Class Tuyen
        Public Property Linetuyen As LineSegment2d
        Public Property StartPoint As Point2d
        Public Property EndPoint As Point2d
        Public Property CacCoc As List(Of Coc)
        Public Property FromTuyen As Double
        Public Property Angle As Double
        Public Sub New(linetuyen As Line, pts As List(Of Point2d), kc As Double)
            Me.Linetuyen = DimCotMethod.ChuyenDoi(linetuyen)
            Me.FromTuyen = kc
            CacCoc = New List(Of Coc)
            ' Angle is the direction from segment start to end, so it depends on which way the
            ' line was drawn; Polar and AdjustAngle measure offsets from it.
            Angle = (Me.Linetuyen.EndPoint - Me.Linetuyen.StartPoint).Angle
            Dim a = DimCotMethod.LocKhoangCach(pts, Me.Linetuyen, FromTuyen)
            For Each pt As Point2d In a
                ' Points exactly on the line give False and so fall on Phai.
                Dim benCoc As Ben = If(IsLeftOfLine(pt, Me.Linetuyen), Ben.Trai, Ben.Phai)
                ' The closest point is clamped to the segment, so a point beyond an end gets that
                ' endpoint as its foot and a Lytrinh of 0 or the full length.
                Dim b = Me.Linetuyen.GetClosestPointTo(pt).Point
                Dim lt As Double = Me.Linetuyen.StartPoint.GetDistanceTo(b)
                Dim ck As Double = pt.GetDistanceTo(b)
                Dim cocMoi As New Coc With {
                    .Ben = benCoc, .Diem = pt,
                    .Lytrinh = lt, .Cachtuyen = ck,
                    .DiemGiong = b
                }
                CacCoc.Add(cocMoi)
                ' Re-sorted after each add; the final order is Lytrinh, then Cachtuyen, then the
                ' underlying value of Ben.
                CacCoc = CacCoc.OrderBy(Function(coc) coc.Lytrinh).ThenBy(Function(coc) coc.Cachtuyen).ThenBy(Function(coc) coc.Ben).ToList
            Next
        End Sub
        ''' <summary>
        ''' Cross product of (a − b) and (p1 − b); positive means p1 lies to the right of the
        ''' start-to-end direction, e.g. a=(0,0), b=(1,0), p1=(0,−1) gives (−1)(−1) − 0·(−1) = 1, so
        ''' True.
        ''' </summary>
        Private Function IsLeftOfLine(p1 As Point2d, line1 As LineSegment2d) As Boolean
            Dim a = line1.StartPoint, b = line1.EndPoint
            Return ((a.X - b.X) * (p1.Y - b.Y) - (a.Y - b.Y) * (p1.X - b.X)) > 0
        End Function
        Private Function ToPoint3d(pt As Point2d) As Point3d
            Return New Point3d(pt.X, pt.Y, 0)
        End Function
        ''' <summary>
        ''' Point at distance kc from pt in direction ang, keeping pt's Z.
        ''' </summary>
        Public Function Polar(pt As Point3d, ang As Double, kc As Double) As Point3d
            Dim x = pt.X + kc * Math.Cos(ang)
            Dim y = pt.Y + kc * Math.Sin(ang)
            Return New Point3d(x, y, pt.Z)
        End Function

        ''' <summary>
        ''' True when some Coc on the same side has Lytrinh in [coc1.Lytrinh − d, coc1.Lytrinh);
        ''' e.g. with coc1 at 2000 and d 900, a same-side Coc at 1200 gives True, one at 1050 does
        ''' not. Coc at exactly the same Lytrinh do not count.
        ''' </summary>
        Public Function TimCocCungBenVaLyTrinhNhoHon(ByVal coc1 As Coc,
                                                 ByVal d As Double) As Boolean
            Dim cocBen1 = CacCoc.Where(Function(c)
                                           Return c.Ben = coc1.Ben AndAlso c.Lytrinh < coc1.Lytrinh AndAlso c.Lytrinh >= coc1.Lytrinh - d
                                       End Function)
            Dim kq = cocBen1.OrderByDescending(Function(c)
                                                   Return c.Lytrinh
                                               End Function).Count > 0
            Return kq
        End Function
        ''' <summary>
        ''' Opposite-side Coc strictly before coc1 and at most d behind it, nearest first, or
        ''' Nothing; e.g. coc1 at 2000 with opposite Coc at 1500 and 1800 returns the one at 1800.
        ''' </summary>
        Public Function TimCocKhacBenGanNhat(ByVal coc1 As Coc,
                                         ByVal d As Double) As Coc
            Dim cocBen2 = CacCoc.Where(Function(coc)
                                           Return coc.Ben <> coc1.Ben AndAlso coc.Lytrinh < coc1.Lytrinh AndAlso coc1.Lytrinh - coc.Lytrinh <= d
                                       End Function)
            Dim kq = cocBen2.OrderBy(Function(coc)
                                         Return coc1.Lytrinh - coc.Lytrinh
                                     End Function).FirstOrDefault
            Return kq
        End Function
        Public Sub VeDim()
            Dim idla = CadHelpers.GetLayerId(LA_DIM)
            For Each coc In CacCoc
                ' The test looks at all of CacCoc, not only the drawn ones, so same-side Coc at 0,
                ' 800 and 1600 leave only the one at 0 dimensioned.
                If TimCocCungBenVaLyTrinhNhoHon(coc, 900) Then Continue For
                VeDim(coc)
            Next

        End Sub
        Public Sub VeDim(coc1 As Coc)
            Using tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                ' coc2 is a same-side Coc at the same Lytrinh (within 1e-6) but closer to the
                ' segment, nearest to coc1 first. E.g. with two Coc at Lytrinh 500 and Cachtuyen
                ' 300 and 800, the 800 one is dimensioned to the 300 one, while the 300 one falls
                ' to the branches below.
                Dim coc2 = CacCoc.Where(Function(c)
                                            Return c.Ben = coc1.Ben AndAlso Math.Abs(c.Lytrinh - coc1.Lytrinh) < 0.000001 AndAlso c.Cachtuyen < coc1.Cachtuyen
                                        End Function) _
                            .OrderBy(Function(c)
                                         Return coc1.Diem.GetDistanceTo(c.Diem)
                                     End Function).FirstOrDefault

                Dim db As Database = HostApplicationServices.WorkingDatabase
                Dim kt As Double = sys_DaTa_vallaVan.caoTextMBCoc
                ' The dimension style is looked up by a name made of SYS_DIMSTYLE_SXC followed by
                ' kt as text.
                Dim ten_KT As String = SYS_DIMSTYLE_SXC & kt
                Dim id As ObjectId = Tbls.Search(db, ten_KT, Tbls.TBType.DimStyle)
                ' Current space is opened for write so new dimensions can be appended.
                Dim blockTable = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim pt1 = ToPoint3d(coc1.Diem)
                Dim pt2, pt3 As Point3d
                If coc2 IsNot Nothing Then
                    pt2 = ToPoint3d(coc2.Diem)
                    pt3 = Polar(pt1, Angle, 700)
                    pt3 = AdjustAngle(pt1, pt3, 0) ' theo hướng tuyến
                    ' Rotation Angle − π/2 measures across the segment, so the dimension gives the
                    ' perpendicular offset between the two points, with its dimension line through
                    ' pt3.
                    Dim dim1 = New RotatedDimension(Angle - (Math.PI / 2), pt1, pt2, pt3, "", id)
                    ' Coincident points would give a zero-length dimension, so nothing is
                    ' appended; the branches below do the same, e.g. for a Coc lying on the
                    ' segment.
                    If pt1.DistanceTo(pt2) > 0 Then
                        blockTable.AppendEntity(dim1)
                        tr.AddNewlyCreatedDBObject(dim1, True)
                    End If
                Else
                    Dim coc3 = TimCocKhacBenGanNhat(coc1, 900)
                    If coc3 IsNot Nothing Then
                        pt2 = ToPoint3d(coc1.DiemGiong)
                        ' The dimension line is pushed further out by the gap to the opposite-side
                        ' Coc; e.g. coc1 at 2000 and coc3 at 1800 give 900 along Angle.
                        pt3 = Polar(pt1, Angle, 700 + coc1.Lytrinh - coc3.Lytrinh)
                        pt3 = AdjustAngle(pt1, pt3, coc1.Lytrinh - coc3.Lytrinh) ' theo hướng pt3 hiện tại
                        Dim dim1 = New RotatedDimension(Angle - (Math.PI / 2), pt1, pt2, pt3, "", id)
                        If pt1.DistanceTo(pt2) > 0 Then
                            blockTable.AppendEntity(dim1)
                            tr.AddNewlyCreatedDBObject(dim1, True)
                        End If
                    Else
                        ' With no neighbour to consider, the Coc is dimensioned to its own foot on
                        ' the segment.
                        pt2 = ToPoint3d(coc1.DiemGiong)
                        pt3 = Polar(pt1, Angle, 700)
                        pt3 = AdjustAngle(pt1, pt3) 'theo hướng tuyến
                        Dim dim1 = New RotatedDimension(Angle - (Math.PI / 2), pt1, pt2, pt3, "", id)
                        If pt1.DistanceTo(pt2) > 0 Then
                            blockTable.AppendEntity(dim1)
                            tr.AddNewlyCreatedDBObject(dim1, True)
                        End If
                    End If
                End If
                tr.Commit()
            End Using
        End Sub
        ''' <summary>
        ''' If the offset point has a smaller X than pt1, or otherwise a smaller Y, it is replaced
        ''' by the point 700 + d away in the opposite direction (Angle + π); e.g. Angle π puts pt3
        ''' 700 to the left, which flips to 700 to the right. The replacement ignores pt3's own
        ''' distance, so callers pass the same extra offset as d.
        ''' </summary>
        Private Function AdjustAngle(pt1 As Point3d, pt3 As Point3d, Optional d As Double = 0) As Point3d
            If pt3.X < pt1.X Then
                pt3 = Polar(pt1, Angle + Math.PI, 700 + d)
            ElseIf pt3.Y < pt1.Y Then
                pt3 = Polar(pt1, Angle + Math.PI, 700 + d)
            End If
            Return pt3
        End Function
    End Class
End Namespace
