' Extension helpers for AutoCAD point collections cover formatting points as "X,Y" text,
' converting them to 2d, reading the last point, and dropping duplicate or collinear vertices. The
' list overload of RemoveStraight converts to a Point3dCollection and back, so both overloads
' share one body. Project and the curve helpers pass closest-point work to a Curve, building a
' temporary Line when only two points are given.
Imports vallavan.Rounds
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Shapes

Namespace Mat_Bang_Dam
	Public Module Point3dCollectionExtensions
		<Runtime.CompilerServices.Extension()>
		Public Function StringJoin(pts As Point3dCollection) As String
			Dim delimiter As String = " "
			' Z is ignored, so (1,2,0) and (3,4,5) join as "1,2 3,4".
			Return String.Join(delimiter, pts.ToList1.Select(Function(x) x.X & "," & x.Y))
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function StringJoin(pts As IEnumerable(Of Point3d)) As String
			Dim delimiter As String = " "
			Return String.Join(delimiter, pts.Select(Function(x) x.X & "," & x.Y))
		End Function

		<Runtime.CompilerServices.Extension()>
		Public Function To2d(pts As Point3dCollection) As Point2dCollection
			Dim pt2ds As New Point2dCollection
			For Each pt3d As Point3d In pts
				pt2ds.Add(pt3d.To2d())
			Next
			Return pt2ds
		End Function

		<Runtime.CompilerServices.Extension()>
		Public Function Last(pts As Point3dCollection) As Point3d
			Try
				' On an empty collection Item(-1) fails, and the catch replaces any failure with a
				' fixed message.
				Return pts.Item(pts.Count - 1)
			Catch
				Throw New Exception("PointListCount = 0")
			End Try
		End Function
		''' <summary>
		''' Loại bỏ điểm trùng
		''' </summary>
		<Runtime.CompilerServices.Extension()>
		Public Function RemoveDuplicate(pts As Point3dCollection) As Point3dCollection
			Dim ptsTmp As New Point3dCollection()
			For Each pt As Point3d In pts
				' Only the first occurrence is kept and input order is preserved, using the
				' collection's own Contains test.
				If ptsTmp.Contains(pt) = False Then ptsTmp.Add(pt)
			Next
			Return ptsTmp
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function RemoveDuplicate(pts As List(Of Point3d), Optional tol As Double = 1) As List(Of Point3d)
			Dim ptsTmp As New List(Of Point3d)()
			For Each pt As Point3d In pts
				' A point is kept only if it is at least tol from every point kept so far. With
				' tol 1, the points (0,0), (0.5,0) and (2,0) become (0,0) and (2,0).
				If ptsTmp.Any(Function(x) x.DistanceTo(pt) < tol) = False Then ptsTmp.Add(pt)
			Next
			Return ptsTmp
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function RemoveDuplicate(pts As Point3dCollection, tol As Double) As Point3dCollection
			Dim ptsTmp As New List(Of Point3d)
			For Each pt As Point3d In pts
				If ptsTmp.Any(Function(x) x.DistanceTo(pt) < tol) = False Then ptsTmp.Add(pt)
			Next
			Return ptsTmp.ToCollection
		End Function

		''' <summary>Loại bỏ điểm thẳng hàng.</summary>
		<Runtime.CompilerServices.Extension()>
		Public Function RemoveStraight(pts As Point3dCollection, Optional tol As Double = 0.001) As Point3dCollection
			If pts.Count < 3 Then Return pts
			Dim ptsNew As New Point3dCollection
			Dim nbPt0 As Integer = pts.Count
			' check records whether the ring was closed by repeating its first point, so that
			' closing point can be appended again after filtering.
			Dim check As Boolean = pts.Last.Dist2d(pts(0)) < tol
			' This removes trailing copies of the first point from the caller's own collection,
			' not from a copy.
			Do While pts.Last.Dist2d(pts(0)) < tol
				pts.RemoveAt(pts.Count - 1)
			Loop
			For i As Integer = 0 To pts.Count - 1
				' Neighbours wrap around the ring, so the first and last vertices are tested too.
				Dim pt1 As Point3d = If(i = 0, pts.Last, pts(i - 1))
				Dim pt2 As Point3d = pts(i)
				Dim pt3 As Point3d = If(i = pts.Count - 1, pts(0), pts(i + 1))
				Dim angRad As Double = Coords.InternalAngle(pt1, pt2, pt3)
				' A vertex whose internal angle equals pi within tol lies straight between its
				' neighbours and is dropped.
				If Maths.Eq(angRad, Math.PI, tol) = False Then ptsNew.Add(pt2)
			Next
			If check Then ptsNew.Add(ptsNew(0))
			Return ptsNew
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function RemoveStraight(pts As List(Of Point3d), Optional tol As Double = 0.01) As List(Of Point3d)
			Return pts.ToCollection.RemoveStraight(tol).ToList1
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function Project(pt As Point3d, p1 As Point3d, p2 As Point3d, extend As Boolean) As Point3d
			Dim ln As New Line(p1, p2)
			Dim ptReturn As Point3d = ln.GetClosestPointTo(pt, extend)
			' The Line is never added to a database, so it is disposed as soon as the point has
			' been read.
			ln.Dispose()
			Return ptReturn
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function GetClosestPointTo(pt As Point3d, cv As Curve, Optional extend As Boolean = False) As Point3d
			Return cv.GetClosestPointTo(pt, extend)
		End Function
		<Runtime.CompilerServices.Extension()>
		Public Function DistanceTo(pt As Point3d, cv As Curve, Optional extend As Boolean = False) As Double
			Return cv.GetClosestPointTo(pt, extend).DistanceTo(pt)
		End Function
	End Module
End Namespace
