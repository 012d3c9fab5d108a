' Builds AutoCAD annotation entities for column items and returns them in collections without
' adding them to any database. NewLeader makes one DBText per label line plus a leader polyline,
' and tags each with xdata holding the owner ObjectId and the two picked points. SplitDimension
' sorts points into a chain of rotated dimensions and hands short end segments to PlaceNear.
' PlaceNear and both Place overloads rebuild the dimension line by sliding a line through the
' extension points onto DimLinePoint, then set Dimtmove and TextPosition from its ends.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
	Module AddColumnItems
		Private Const Scale As Double = 1
		Public Function NewLeader(start As Point3d, second As Point3d, str As String, id As ObjectId) As DBObjectCollection
			' The tail runs in +X when the second point lies right of the start, otherwise in −X.
			Dim NewLeft As Vector3d = If(start.X < second.X, Vector3d.XAxis, -Vector3d.XAxis)
			Dim colText As New DBObjectCollection
			Dim maxLenTxt As Double = 1
			' Text height comes from stored user settings with a default of 200, and a stored
			' value below 1 also falls back to 200.
			Dim tl As String = GetSetting("SXCAD.MBD", "TaoCotWPF", "tbChieuCao", 200)
			If tl < 1 Then
				tl = 200
			End If
			' Each line-feed-separated piece becomes its own DBText, and maxLenTxt keeps the
			' widest one so the tail can cover the longest line.
			Dim arText As String() = str.Split(vbLf)
			For Each aText In arText
				Dim textEnt As New DBText
				textEnt.TextString = aText
				textEnt.Height = tl
				textEnt.SetLayer(LA_DIM)
				textEnt.SetTextStyle("STEXT")
				textEnt.WidthFactor = 0.7
				' Width is measured after height, style and width factor are set, so it reflects
				' the final appearance.
				maxLenTxt = Math.Max(maxLenTxt, textEnt.Bounds.Value.MaxPoint.X - textEnt.Bounds.Value.MinPoint.X)
				textEnt.ColorIndex = 60
				textEnt.AddXdata("MIVELIA.VHH.COL.TXT", {id, start, second})
				colText.Add(textEnt)
			Next
			Dim StartPoint As Point3d = start
			Dim FirstPoint As Point3d = second
			' The tail is the widest text plus 60, so a 700-wide label gives a 760-long tail.
			Dim SecondtPoint As Point3d = FirstPoint + NewLeft * (maxLenTxt + 60)

			Dim mPoint As Point3d = StartPoint.Polar(FirstPoint, 50)
			Dim uPoint As Point3d = mPoint.PolarUp(StartPoint.GetAngleTo(FirstPoint) + PI / 2, 20)
			Dim dPoint As Point3d = mPoint.PolarDown(StartPoint.GetAngleTo(FirstPoint) + PI / 2, 20)

			' The text direction runs from the left tail end, so a tail pointing −X still reads
			' left to right.
			Dim p1 As Point3d = If(FirstPoint.X < SecondtPoint.X OrElse FirstPoint.Y < SecondtPoint.Y, FirstPoint, SecondtPoint)
			Dim p2 As Point3d = If(FirstPoint.X < SecondtPoint.X OrElse FirstPoint.Y < SecondtPoint.Y, SecondtPoint, FirstPoint)
			Dim nVec As Vector3d = p1.GetVectorTo(p2).GetNormal
			' The first line starts 20 along the tail and 30 to its left side, which is above for
			' a left-to-right tail.
			Dim txtPos As Point3d = p1 + nVec * 20 + nVec.RotateBy(PI / 2, Vector3d.ZAxis) * 30

			For Each entText As DBText In colText
				entText.Position = txtPos
				entText.Rotation = nVec.AngleOnPlane(New Plane)
				' Later lines stack a fixed 220 lower, whatever the text height.
				txtPos -= nVec.RotateBy(PI / 2, Vector3d.ZAxis) * 220
			Next
			Dim polyLine As Polyline = Curves.FromVertexs({If(SecondtPoint.DistanceTo(uPoint) > SecondtPoint.DistanceTo(dPoint), uPoint, dPoint), StartPoint, FirstPoint, SecondtPoint})
			polyLine.ColorIndex = 9
			polyLine.SetLayer(LA_DIM)
			polyLine.AddXdata("MIVELIA.VHH.COL.LEA", {id, start, second})
			colText.Add(polyLine)
			Return colText
		End Function
		Public Function SplitDimension(pts As List(Of Point3d), Optional tol As Double = 1) As DBObjectCollection
			Dim colDim As New DBObjectCollection
			' Sorting by distance from a point 1e10 below and left of the first point orders
			' points by increasing X+Y. This reads pts(0), so an empty list fails here.
			pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 10000000000.0, pts(0).Y - 10000000000.0, 0))).ToList
			' All dimensions share the angle from the first to the last sorted point.
			Dim ang As Double = pts(0).GetAngleTo(pts(pts.Count - 1))
			' For a vertical run (X equal within 0.1) the dimension line goes 500 along angle 0,
			' otherwise 500 perpendicular to the run.
			Dim gpPoint As Point3d = If(Maths.Eq(pts(0).X, pts.Last.X, 0.1), pts(0).Polar(0, 500), pts(0).PolarDown(ang + PI / 2, 500))
			Dim imOId As ObjectId = Search(HostApplicationServices.WorkingDatabase, "SDIM25", TBType.DimStyle)
			For i = 0 To pts.Count - 2
				Dim ct As Double = ang + PI / 2
				' Both extension points shift 150 back along the perpendicular before the
				' dimension is built.
				Dim p1 As Point3d = pts(i).Polar(ct, -150)
				Dim p2 As Point3d = pts(i + 1).Polar(ct, -150)
				Dim [dim] As New RotatedDimension(ang, p1, p2, gpPoint, "", imOId)
				' Segments no longer than tol (default 1), such as repeated points, are left out
				' of the result.
				If [dim].Measurement > tol Then colDim.Add([dim])
				' A first segment shorter than 300 gets its text pushed out past the first point.
				' The last segment gets the same treatment only when there are more than three
				' points.
				If i = 0 AndAlso [dim].Measurement < 300 Then
					PlaceNear([dim], pts(0))
				End If
				If i = pts.Count - 2 AndAlso pts.Count > 3 AndAlso [dim].Measurement < 300 Then
					PlaceNear([dim], pts.Last)
				End If
			Next
			Return colDim
		End Function
		''' <summary>
		''' With no dist given, the text goes 0.25 of the measurement beyond the end nearer pt, so a
		''' measurement of 200 gives an offset of 50.
		''' </summary>
		Sub PlaceNear(dm As RotatedDimension, pt As Point3d, Optional dist As Double = -1)
			Dim p1 As Point3d = DimLinePoint1(dm)
			Dim p2 As Point3d = DimLinePoint2(dm)
			Dim first = Coords.Near(pt, p1, p2)
			Place(dm, If(Maths.Eq(first.DistanceTo(p1), 0, 0.1), DimLocation.Start, DimLocation.End), If(dist < 0, 0.25 * dm.Measurement, dist))
		End Sub
		Function DimLinePoint1(dm As RotatedDimension) As Point3d
			' The second end is chosen between points ±Measurement along Rotation from
			' XLine1Point, which keeps the line parallel to the dimension even when the extension
			' points are offset sideways.
			Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = Coords.Near(dm.XLine2Point, p1.Polar(dm.Rotation, dm.Measurement), p1.Polar(dm.Rotation, -dm.Measurement))
			Dim dl1 As New Line(p1, p2)
			Move(dl1, dm.DimLinePoint)
			Return dl1.StartPoint
		End Function
		Function DimLinePoint2(dm As RotatedDimension) As Point3d
			Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = Coords.Near(dm.XLine2Point, p1.Polar(dm.Rotation, dm.Measurement), p1.Polar(dm.Rotation, -dm.Measurement))
			Dim dl1 As New Line(p1, p2)
			Move(dl1, dm.DimLinePoint)
			Return dl1.EndPoint
		End Function
		Function DimLinePoint1(dm As AlignedDimension) As Point3d
			Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = dm.XLine2Point
			Dim dl1 As New Line(p1, p2)
			Move(dl1, dm.DimLinePoint)
			Return dl1.StartPoint
		End Function
		Function DimLinePoint2(dm As AlignedDimension) As Point3d
			Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = dm.XLine2Point
			Dim dl1 As New Line(p1, p2)
			Move(dl1, dm.DimLinePoint)
			Return dl1.EndPoint
		End Function
		Sub Move(ent As Curve, pt As Point3d)
			' Shifts the curve by the vector from its closest point on the extended curve to pt,
			' so the reconstructed line passes through DimLinePoint.
			ent.TransformBy(Matrix3d.Displacement(ent.GetClosestPointTo(pt, True).GetVectorTo(pt)))
		End Sub
		Sub Move(ent As Curve, pt As Vector3d)
			ent.TransformBy(Matrix3d.Displacement(pt))
		End Sub
		Public Enum DimLocation
			Middle
			Start
			[End]
			Leader
		End Enum
		Public Enum DimDirectional
			Top
			Bottom
			Left
			Right
		End Enum
		''' <summary>
		''' pt may be Nothing, a Point3d or a number, depending on loc. Any exception, such as a
		''' failed CType in the Leader branch, is swallowed.
		''' </summary>
		Sub Place(dm As RotatedDimension, loc As DimLocation, Optional pt As Object = Nothing)
			Try

				Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = Coords.Near(dm.XLine2Point, p1.Polar(dm.Rotation, dm.Measurement), p1.Polar(dm.Rotation, -dm.Measurement))
				Dim dl1 As New Line(p1, p2)
				Move(dl1, dm.DimLinePoint)
				Dim p0 As Point3d = dl1.StartPoint
				If loc = DimLocation.Middle Then
					dm.Dimtmove = 0
					If pt IsNot Nothing Then
						dm.TextPosition = pt
					Else
						dm.Dimtmove = 2
						dm.Dimatfit = 2
					End If
				ElseIf loc = DimLocation.Start OrElse loc = DimLocation.End Then
					Dim dl As Double = p1.DistanceTo(p2)
					dm.Dimtmove = 0
					If pt IsNot Nothing AndAlso TypeOf pt Is Point3d Then
						p0 = pt
						Dim p = Coords.Near(p0, p1, p2)
						' The text sits just inside the given point, 0.1 of the length toward the
						' far end but at most 1, so a length of 5 gives 0.5.
						Dim vec As Vector3d = p.GetVectorTo(Coords.Far(p0, p1, p2)).GetNormal * If(dl > 0.001, Min(1, 0.1 * dl), 1)
						dm.TextPosition = p0 + vec
					Else
						p0 = If(loc = DimLocation.End, dl1.EndPoint, dl1.StartPoint)
						If pt IsNot Nothing Then
							Dim len As Double = Maths.CDouble(pt, 0)
							' A positive number pushes the text that far beyond the chosen end.
							' Zero or a non-numeric value uses min(1, 0.1·length) instead.
							Dim vec As Vector3d = If(Not len > 0, (Coords.Far(p0, p1, p2)).GetVectorTo((Coords.Near(p0, p1, p2))).GetNormal * If(dl > 0.001, Min(1, 0.1 * dl), 1), Coords.Far(p0, p1, p2).GetVectorTo(Coords.Near(p0, p1, p2)).GetNormal * len)
							dm.TextPosition = p0 + vec
						End If
					End If
				ElseIf loc = DimLocation.Leader Then
					If pt IsNot Nothing Then
						dm.Dimtmove = 1
						' pt is added as an offset to the dimension line's midpoint.
						dm.TextPosition = dl1.StartPoint.MidPointTo(dl1.EndPoint) + CType(pt, Point3d).GetAsVector
					End If
				End If
			Catch
			End Try
		End Sub
		Sub Reset(dm As RotatedDimension)
			dm.UsingDefaultTextPosition = True
		End Sub
		''' <summary>
		''' x moves the text beyond the chosen end along the line, and |y| moves it sideways.
		''' Positive y picks the side nearer the extension-point midpoint, negative y the farther
		''' side.
		''' </summary>
		Sub Place(dm As RotatedDimension, loc As DimLocation, x As Double, y As Double)
			Try
				Dim p1 As Point3d = dm.XLine1Point, p2 As Point3d = Coords.Near(dm.XLine2Point, p1.Polar(dm.Rotation, dm.Measurement), p1.Polar(dm.Rotation, -dm.Measurement))
				Dim dl1 As New Line(p1, p2)
				Move(dl1, dm.DimLinePoint)
				' p1 and p2 now hold the dimension-line ends, so the direction vector follows the
				' line itself.
				p1 = dl1.StartPoint : p2 = dl1.EndPoint
				Dim dl As Double = p1.DistanceTo(p2)
				If loc = DimLocation.Start OrElse loc = DimLocation.End Then
					dm.Dimtmove = 1
					Dim p0 As Point3d = If(loc = DimLocation.End, dl1.EndPoint, dl1.StartPoint)
					Dim vec As Vector3d = If(loc = DimLocation.End, p1.GetVectorTo(p2).GetNormal, p2.GetVectorTo(p1).GetNormal)
					Dim p01 As Point3d = p0 + vec * x + vec.RotateBy(PI / 2, Vector3d.ZAxis) * Maths.Abs(y)
					Dim p02 As Point3d = p0 + vec * x + vec.RotateBy(PI * 3 / 2, Vector3d.ZAxis) * Maths.Abs(y)
					dm.TextPosition = If(y > 0, Coords.Near((dm.XLine1Point).MidPointTo(dm.XLine2Point), p01, p02), Coords.Far((dm.XLine1Point).MidPointTo(dm.XLine2Point), p01, p02))
				End If
			Catch
			End Try
		End Sub

	End Module
End Namespace
