' Builds AutoCAD annotation entities for columns: a multi-line text leader and a chain of rotated
' dimensions, plus helpers that reposition a dimension's text. NewLeader makes DBText lines and an
' entity from FromVertexs, tags each with xdata holding the id and the two pick points, and
' returns them in a collection without adding them to any database. SplitDimension sorts the
' points, makes one dimension per consecutive pair, and hands short end spans to PlaceNear, which
' calls Place. DimLinePoint1/2 and both Place overloads share one step: a Line between the
' extension points is shifted onto the dimension line by Move.
Imports vallavan.Mat_bang_dam
Imports vallavan.Mat_bang_dam.Xdatas
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_bang_dam.Tbls
Imports System.Math

Namespace Mat_Bang_Dam
Module AddColumnItems
	Const Scale As Double = 1.0
#Region "LEADER"
	Function NewLeader(start As Point3d, second As Point3d, str As String, id As ObjectId) As DBObjectCollection
		Dim dir As Vector3d = If(start.X < second.X, Vector3d.XAxis, -Vector3d.XAxis)

		Dim results As New DBObjectCollection
		Dim w As Double = 1
		' Text height comes from the saved setting, with 200 used when it is unset or below 1.
		Dim h As String = GetSetting("VALLAVAN.MBD", "TaoCotWPF", "tbChieuCao", 200)
		If h < 1 Then h = 200

		For Each i As String In str.Split({vbLf}, StringSplitOptions.None)
			Dim txt As New DBText()
			txt.TextString = i
			txt.Height = h
			txt.SetLayer("LA.DIM")
			txt.SetTextStyle("S.STEXT")
			txt.WidthFactor = 0.7
			' w ends as the widest line's width (at least 1) and sets how far the leader's last
			' segment runs.
			w = Math.Max(w, txt.Bounds.Value.MaxPoint.X - txt.Bounds.Value.MinPoint.X)
			txt.ColorIndex = 60
			txt.AddXdata("MIVELIA.IXSATOR.COL.TXT", id, start, second)
			results.Add(txt)
		Next

		Dim s As Point3d = start
		Dim f As Point3d = second
		' e runs horizontally from second, past the text, toward the side second lies on: start
		' (0,0), second (100,100) and w 500 give e (660,100).
		Dim e As Point3d = f + dir * (w + 60)
		Dim pm As Point3d = s.Polar(f, 50)
		' pu and pd lie on either side of the start-to-second direction; the one farther from e
		' becomes the leader's first vertex.
		Dim pu As Point3d = pm.PolarUp(s.GetAngleTo(f) + PI / 2, 20)
		Dim pd As Point3d = pm.PolarDown(s.GetAngleTo(f) + PI / 2, 20)
		' e differs from f only in X, so p1 is always the left point and vec is +X, which keeps
		' the text reading left to right whichever side the leader goes.
		Dim p1 As Point3d = If(f.X < e.X OrElse f.Y < e.Y, f, e)
		Dim p2 As Point3d = If(f.X < e.X OrElse f.Y < e.Y, e, f)
		Dim vec As Vector3d = p1.GetVectorTo(p2).GetNormal()
		' The first line starts 20 along and 30 above the horizontal segment.
		Dim new_pt As Point3d = p1 + vec * 20 + vec.RotateBy(PI / 2, Vector3d.ZAxis()) * 30
		For Each txt As DBText In results
			txt.Position = new_pt
			txt.Rotation = vec.AngleOnPlane(New Plane)
			' Each further line sits a fixed 220 below the previous one, whatever the text height.
			new_pt -= vec.RotateBy(PI / 2, Vector3d.ZAxis()) * 220
		Next

		Dim r = FromVertexs({If(e.DistanceTo(pu) > e.DistanceTo(pd), pu, pd), s, f, e})

		r.ColorIndex = 9
		r.SetLayer("LA.DIM")
		r.AddXdata("MIVELIA.IXSATOR.COL.LEA", id, start, second)
		results.Add(r)
		Return results
	End Function

#End Region

#Region "DIMENSION"
	Function SplitDimension(pts As List(Of Point3d), Optional tol As Double = 1) As DBObjectCollection
		Dim results = New DBObjectCollection

		' Sorting by distance to a point far below-left of the first point orders the points
		' roughly along the X+Y diagonal; an empty list throws, and a single point yields no
		' dimensions.
		pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 10000000000.0, pts(0).Y - 10000000000.0, 0))).ToList()
		Dim main_angle = pts(0).GetAngleTo(pts(pts.Count - 1))

		' A chain whose ends share X (within 0.1) is treated as vertical and gets an offset of
		' 750; any other chain is offset 800 across main_angle.
		Dim insPoint = If(Maths.Eq(pts(0).X, pts.Last().X, 0.1), pts(0).Polar(0, 750), pts(0).PolarDown(main_angle + PI / 2, 800))
		Dim style As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "DIM_MB100", TBType.DimStyle)

		For i As Integer = 0 To pts.Count - 1 - 1
			' Every dimension shares insPoint, so all of them sit on one line.
			Dim dim_ As New RotatedDimension(main_angle, pts(i), pts(i + 1), insPoint, "", style)
			' Spans of tol or less, such as repeated points, are not returned.
			If dim_.Measurement > tol Then results.Add(dim_)

			' A first span under 300 has its text moved past the end nearest the first point.
			If i = 0 AndAlso dim_.Measurement < 300 Then
				PlaceNear(dim_, pts(0))
			End If

			' The last span gets the same treatment only when there are more than three points.
			If i = pts.Count - 2 AndAlso pts.Count > 3 AndAlso dim_.Measurement < 300 Then
				PlaceNear(dim_, pts.Last())
			End If
		Next

		Return results
	End Function
	Public Enum DimDirectional
		Top
		Bottom
		Left
		Right
	End Enum
	Public Enum DimLocation
		Middle
		Start
		[End]
		Leader
	End Enum
	Sub PlaceNear(dm As RotatedDimension, pt As Point3d)
		Dim pt1 As Point3d = DimLinePoint1(dm)
		Dim pt2 As Point3d = DimLinePoint2(dm)
		' The end within 0.1 of dimension-line point 1 selects Start; any other result selects
		' End.
		Dim p = Coords.Near(pt, pt1, pt2)
		Place(dm, If(Maths.Eq(p.DistanceTo(pt1), 0, 0.1), AddColumnItems.DimLocation.Start, AddColumnItems.DimLocation.End))
	End Sub
	Function DimLinePoint1(dm As RotatedDimension) As Point3d
		Dim pt1 As Point3d = dm.XLine1Point
		' The second point is the point Measurement away along Rotation on whichever side is
		' nearer XLine2Point: rotation 0, XLine1 (0,0), XLine2 (100,50) gives (100,0), so the line
		' stays parallel to the dimension.
		Dim pt2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
		Dim _line As New Line(pt1, pt2)
		Move(_line, dm.DimLinePoint)
		Return _line.StartPoint
	End Function
	Function DimLinePoint2(dm As RotatedDimension) As Point3d
		Dim pt1 As Point3d = dm.XLine1Point
		Dim pt2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
		Dim _line As New Line(pt1, pt2)
		Move(_line, dm.DimLinePoint)
		Return _line.EndPoint
	End Function
	''' <summary>
	''' Aligned dimensions run parallel to their extension points, so XLine2Point is used directly.
	''' </summary>
	Function DimLinePoint1(dm As AlignedDimension) As Point3d
		Dim pt1 As Point3d = dm.XLine1Point
		Dim pt2 As Point3d = dm.XLine2Point
		Dim _line As New Line(pt1, pt2)
		Move(_line, dm.DimLinePoint)
		Return _line.StartPoint
	End Function
	Function DimLinePoint2(dm As AlignedDimension) As Point3d
		Dim pt1 As Point3d = dm.XLine1Point
		Dim pt2 As Point3d = dm.XLine2Point
		Dim _line As New Line(pt1, pt2)
		Move(_line, dm.DimLinePoint)
		Return _line.EndPoint
	End Function
	Sub Move(ent As Curve, pt As Point3d)
		' The curve is moved by the vector from its closest point (on the extended curve) to pt,
		' so a line ends up passing through pt with its direction unchanged.
		ent.TransformBy(Matrix3d.Displacement(ent.GetClosestPointTo(pt, True).GetVectorTo(pt)))
	End Sub
	Sub Place(dm As RotatedDimension, loc As DimLocation, Optional pt As Object = Nothing)
		' Any exception is swallowed, leaving whatever properties were already set.
		Try
			Dim pt1 As Point3d = dm.XLine1Point
			Dim pt2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
			Dim _line As New Line(pt1, pt2)
			Move(_line, dm.DimLinePoint)
			Dim _tempPT As Point3d = _line.StartPoint
			Dim p As Point3d
			If loc = DimLocation.Middle Then
				dm.Dimtmove = 0
				If pt IsNot Nothing Then dm.TextPosition = DirectCast(pt, Point3d)
				If pt Is Nothing Then
					dm.Dimtmove = 2
					dm.Dimatfit = 2
				End If
			ElseIf loc = DimLocation.Start OrElse loc = DimLocation.[End] Then
				Dim dist = pt1.DistanceTo(pt2)
				dm.Dimtmove = 0
				' A given point puts the text at that point, nudged toward the farther end by 0.1
				' of the length, capped at 1.
				If pt IsNot Nothing AndAlso TypeOf pt Is Point3d Then
					_tempPT = DirectCast(pt, Point3d)
					p = Coords.Near(_tempPT, pt1, pt2)
					Dim v = p.GetVectorTo(Coords.Far(_tempPT, pt1, pt2)).GetNormal() * If(dist > 0.001, Math.Min(1, 0.1 * dist), 1)
					dm.TextPosition = _tempPT + v
				Else
					_tempPT = If(loc = DimLocation.[End], _line.EndPoint, _line.StartPoint)
					Dim os = CDouble(pt, 0)
					Dim v As Vector3d
					' With no positive offset the text steps outward past the chosen end by at
					' most 1 unit; for a length of 200 that step is min(1, 20) = 1.
					If os <= 0 Then
						p = Coords.Far(_tempPT, pt1, pt2)
						v = p.GetVectorTo(Coords.Near(_tempPT, pt1, pt2)).GetNormal() * If(dist > 0.001, Math.Min(1, 0.1 * dist), 1)
					Else
						p = Coords.Far(_tempPT, pt1, pt2)
						v = p.GetVectorTo(Coords.Near(_tempPT, pt1, pt2)).GetNormal() * os
					End If
					Dim v1 = v
					dm.TextPosition = _tempPT + v1
				End If
			ElseIf loc = DimLocation.Leader Then
				If pt IsNot Nothing Then
					dm.Dimtmove = 1
					' For Leader, pt is an offset vector from the dimension line's midpoint.
					dm.TextPosition = _line.StartPoint.MidPointTo(_line.EndPoint) + DirectCast(pt, Point3d).GetAsVector()
				End If
			End If
		Catch
		End Try
	End Sub
	Sub Reset(dm As RotatedDimension)
		' Undoes any Place by returning the text to its default position.
		dm.UsingDefaultTextPosition = True
	End Sub
	Sub Place(dm As RotatedDimension, loc As DimLocation, x As Double, y As Double)
		Try
			Dim pt1 As Point3d = dm.XLine1Point
			Dim pt2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
			Dim _line As New Line(pt1, pt2)
			Move(_line, dm.DimLinePoint)
			pt1 = _line.StartPoint
			pt2 = _line.EndPoint
			Dim dist = pt1.DistanceTo(pt2)
			If loc = DimLocation.Start OrElse loc = DimLocation.[End] Then
				dm.Dimtmove = 1
				Dim _tempPT As Point3d = If(loc = DimLocation.[End], _line.EndPoint, _line.StartPoint)
				Dim vec = If(loc = DimLocation.[End], pt1.GetVectorTo(pt2), pt2.GetVectorTo(pt1)).GetNormal()
				' x runs outward past the chosen end and |y| runs across the line: End on
				' (0,0)-(100,0) with x 50 and y 20 gives candidates (150,20) and (150,-20).
				Dim Pt_U = _tempPT + vec * x + vec.RotateBy(PI / 2, Vector3d.ZAxis()) * Maths.Abs(y)
				Dim Pt_D = _tempPT + vec * x + vec.RotateBy(PI * 3 / 2, Vector3d.ZAxis()) * Maths.Abs(y)
				' A positive y picks the candidate nearer the midpoint of the extension-line
				' origins, and any other y picks the farther one.
				dm.TextPosition = If(y > 0, Coords.Near(dm.XLine1Point.MidPointTo(dm.XLine2Point), Pt_U, Pt_D), Coords.Far(dm.XLine1Point.MidPointTo(dm.XLine2Point), Pt_U, Pt_D))
			End If
		Catch
		End Try
	End Sub
#End Region

End Module
End Namespace
