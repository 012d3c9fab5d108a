' Works out the drawn length of each beam segment on a floor plan in the active AutoCAD drawing.
' CalculateLength explodes the floor boundaries and the LTS curves into pieces longer than 10 and
' extends each segment's outer ends onto boundary edges with ExtendTo. It then sets a second
' curve, CurveVK, from TimLVanKhuon or, failing that, from the segment's side curves matched by
' MatchBoundary. All drawing happens inside one locked document and one transaction that is
' committed at the end. Segments whose length cannot be found are drawn as wide polylines and
' listed in a message box.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DocMatBangDam
	<Extension>
	Sub CalculateLength(fsum As FloorSumary, Optional todatabase As Boolean = True)
		Dim blackList As New List(Of BeamInfor)
		Dim bs = fsum.Beams

        'Xác định biên
        Dim Boundaries As New List(Of Curve)
        For Each bd In fsum.Boundaries
            For Each c As Curve In Curves.Explode(bd)
                If Curves.Length(c) > 10 Then Boundaries.Add(c)
            Next
        Next
	    ' Copied before the LTS pieces are added, so ExtendTo only reaches floor boundary pieces,
	    ' while MatchBoundary also sees the LTS pieces.
	    Dim lines = New List(Of Curve)(Boundaries)
		For Each lt In fsum.LTS.Select(Function(x) x.Curve)
			For Each c As Curve In Curves.Explode(lt)
				If Curves.Length(c) > 10 Then Boundaries.Add(c)
			Next
		Next

		EDs.Princ(vbLf & "CalculateLength: Boundaries=" & Boundaries.Count & "/Beams=" & bs.Count, "")
		Dim doc = Core.Application.DocumentManager.MdiActiveDocument
		Using doc.LockDocument
			Dim db = doc.Database
			Using tr = db.TransactionManager.StartTransaction
				Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

				For Each b In bs
					' Each beam gets its own colour from its list position, for example the third
					' beam gets index 3. Any index above 250 falls back to 1.
					Dim colorindex = bs.IndexOf(b) + 1
					If colorindex > 250 Then colorindex = 1
					EDs.Princ("CalculateLength: beam: P01/P02=" & _
							  EDs.ToXY(b.P01, b.P02) & " " & EDs.ToXY(b.Line), "")

					For Each bi In b.Items
						bi.Curve = New Line(bi.P01, bi.P02)
						' Only the first segment's start and the last segment's end reach out to the
						' edges. Inner ends meet neighbouring segments.
						If b.Items.IndexOf(bi) = 0 OrElse b.Items.IndexOf(bi) = b.Items.Count - 1 Then
							' Only the first segment's start and the last segment's end are
							' extended, and only towards edges within 500 of that end.
							ExtendTo(bi.Curve, lines, 500,
									 Intersect.ExtendThis, b.Items.IndexOf(bi) = 0, b.Items.IndexOf(bi) = b.Items.Count - 1)
						End If
						If todatabase Then bi.Curve.ToDatabase(tr, btr, colorindex)

						' CurveVK starts as a copy of the extended line. It is kept only when both
						' the TimLVanKhuon and the side-curve searches below are skipped.
						bi.CurveVK = TryCast(bi.Curve.Clone, Curve)
						' This is given the raw floor boundaries, not the exploded pieces. It
						' returns Nothing only for segments shorter than 10.
						Dim cvk = TimLVanKhuon(bi, fsum.Boundaries)
						If cvk Is Nothing Then
                            EDs.WriteLine(vbLf & "TimLVanKhuon: Không tìm thấy CurveVK với dầm: " & b.Name & " từ " &
                                          EDs.ToXY(bi.P01, bi.P02), "")
                            ' Continue For also skips the final step, so such a segment keeps its
                            ' extended line as Curve.
                            If bi.CLeft Is Nothing OrElse bi.CRight Is Nothing Then Continue For
                            Dim cl = MatchBoundary(bi.CLeft, Boundaries)
                            Dim cr = MatchBoundary(bi.CRight, Boundaries)
                            ' This polyline is drawn even when todatabase is False.
                            If cl Is Nothing AndAlso cr Is Nothing Then
                                EDs.WriteLine(vbLf & "CalculateLength: Không tìm thấy chiều dài với dầm: " & b.Name & " từ " & EDs.ToXY(bi.P01, bi.P02), "")
                                Dim pline = Curves.FromVertexs(New Point3d() {bi.P01, bi.P02})
                                pline.ColorIndex = colorindex
                                pline.ConstantWidth = bi.B
                                pline.ToDatabase(tr, btr)
                                blackList.Add(bi)
                                Continue For
                            ElseIf cl IsNot Nothing AndAlso cr Is Nothing Then
                                cr = cl
                            ElseIf cr IsNot Nothing AndAlso cl Is Nothing Then
                                cl = cr
                            End If
                            ' When only one side matched, both names point to that curve, so the
                            ' comparison just returns it.
                            bi.CurveVK = If(Curves.Length(cl) < Curves.Length(cr), cl, cr)
                        Else
                            bi.CurveVK = cvk
                        End If
                        ' The segment's Curve is replaced by CurveVK unless the floor has a
                        ' Rectangle and the segment is horizontal, meaning its end Y values differ
                        ' by less than 0.1.
                        If Not fsum.Rectangle.HasValue OrElse
                           Not Maths.Eq(bi.P01.Y, bi.P02.Y, 0.1) Then
							bi.Curve = bi.CurveVK
						End If
					Next
				Next
				tr.Commit()
			End Using

			' The message is shown after the commit, so the drawn objects stay even when segments
			' are listed here.
			If blackList.Any Then System.Windows.MessageBox.Show("Không xác định được chiều dài chính xác đoạn dầm: " & vbLf &
												" - " &
												String.Join(vbLf & " - ", blackList.Select(Function(x) x.Name)),
												"Chương trình Mặt bằng dầm")
		End Using
	End Sub

	Function TimLVanKhuon(b As BeamInfor, bounds As List(Of Curve)) As Curve
		If b.P01.Dist2d(b.P02) < 10 Then
			'Xác định dầm nhỏ: RETURN NULL
			Return Nothing
		Else
			Dim beamline As New Line(b.P01, b.P02)
			' Hits closer than 10 to each other are merged. They are then sorted by distance from
			' the point 2·P01 − P02. For example, P01=(0,0) and P02=(1000,0) give a reference
			' point of (-1000,0).
			Dim p1234 = mdTinhGoiDam.IntersectWithInside(beamline, bounds, 700, 0.001).
				RemoveDuplicate(10).
				OrderBy(Function(x) x.Dist2d(b.P01 + b.P02.GetVectorTo(b.P01))).ToList
			Dim p1 = p1234.Where(Function(x) x.Dist2d(b.P01) < 700).ToList
			Dim p2 = p1234.Where(Function(x) x.Dist2d(b.P02) < 700).ToList
			' Only the P02 end has two or more hits within 700, so the line keeps P01 and ends at
			' the P02-side hit that Near picks for P01.
			If p1.Count < 2 AndAlso p2.Count >= 2 Then Return New Line(b.P01, b.P01.Near(p2))
			If p1.Count >= 2 AndAlso p2.Count < 2 Then Return New Line(b.P02.Near(p1), b.P02)
			If p1.Count >= 2 AndAlso p2.Count >= 2 Then Return New Line(b.P02.Near(p1), b.P01.Near(p2))
			' With fewer than two hits at both ends, the segment's own endpoints are used.
			Return New Line(b.P01, b.P02)
		End If
	End Function

	Private Function TimLVanKhuon1(b As BeamInfor, bounds As List(Of Curve)) As Curve
		Dim r As Curve = Nothing
		Dim beamline As New Line(b.P01, b.P02)
		Dim p1234 = mdTinhGoiDam.IntersectWithInside(beamline, bounds, 700, 0.001)
		Dim p1 = p1234.Where(Function(x) x.Dist2d(b.P01) < 700).ToList
		Dim p2 = p1234.Where(Function(x) x.Dist2d(b.P02) < 700).ToList
		' Nothing is returned when the segment is shorter than 10 or either end has fewer than two
		' hits within 700.
		If b.P01.Dist2d(b.P02) < 10 OrElse p1.Count < 2 OrElse p2.Count < 2 Then
			Return r
		End If
		Dim p12 = b.P01.Near(p1)
		' At each end, the hit picked by Near is paired with the nearest other hit that lies more
		' than 10 away from it.
		If p1.Any(Function(x) x.Dist2d(p12) > 10) Then
			Dim p4 = p1.Where(Function(x) x.Dist2d(p12) > 10).
				OrderBy(Function(x) x.Dist2d(p12)).FirstOrDefault
			Dim p34 = b.P02.Near(p2)
			If p2.Any(Function(x) x.Dist2d(p34) > 10) Then
				Dim p3 = p2.Where(Function(x) x.Dist2d(p34) > 10).
					OrderBy(Function(x) x.Dist2d(p34)).FirstOrDefault
				EDs.Princ("p1234=" & EDs.ToXY(p12, p4, p34, p3), "")

				Dim ps As New List(Of Point3d) From {p12, p4, p34, p3}
				ps = ps.OrderBy(Function(x) x.Dist2d(b.P01)).ToList
				p12 = ps(0)
				p4 = ps(1)
				p34 = ps(2)
				p3 = ps(3)

				' After the four points are sorted by distance from P01, the result runs between
				' the second and the third.
				r = New Line(p4, p34)
			End If
		End If
		Return r
	End Function

	<Extension>
	Sub ExtendTo(ln As Curve, Edges As List(Of Curve),
				 extend As Double, howIntersect As Intersect,
				 Optional start As Boolean = True, Optional [end] As Boolean = True)
		If start Then
			Dim x1 = ln.StartPoint
			' Among edges within extend of the end point, the farthest one is tried first. The
			' first edge that IntersectP accepts wins.
			Dim bline1 = Edges.Where(Function(x) TimGiaoCat.MinDist(x, x1, False) < extend) _
				.OrderBy(Function(x) -TimGiaoCat.MinDist(x, x1, False)) _
			.FirstOrDefault(Function(x) ln.IntersectP(x, howIntersect))
			If bline1 IsNot Nothing Then
				Dim p34 = ln.Intersects(bline1, howIntersect)
				' Nothing is extended when the intersection gives zero points or more than one
				' point.
				If p34.Count = 1 Then
					ln.MCRTryExtend(p34(0))
				End If
			End If
		End If
		If [end] Then
			Dim x2 = ln.EndPoint
			Dim bline2 = Edges.Where(Function(x) TimGiaoCat.MinDist(x, x2, False) < extend) _
				.OrderBy(Function(x) -TimGiaoCat.MinDist(x, x2, False)) _
			.FirstOrDefault(Function(x) ln.IntersectP(x, howIntersect))
			If bline2 IsNot Nothing Then
				Dim p12 = ln.Intersects(bline2, howIntersect)
				If p12.Count = 1 Then ln.MCRTryExtend(p12(0))
			End If
		End If
	End Sub

	<Extension>
	Function MatchBoundary(CLeft As Curve, Boundaries As List(Of Curve)) As Curve
        ' Only pieces longer than 100 that pass within 0.1 of the side curve's midpoint qualify.
        ' The nearest one wins, and Nothing is returned when none qualify.
        Return Boundaries.Where(Function(x) Curves.Length(x) > 100 AndAlso Maths.Eq(TimGiaoCat.MinDist(Curves.MidPoint(CLeft), x, False), 0, 0.1)).
            OrderBy(Function(x) TimGiaoCat.MinDist(x, Curves.MidPoint(CLeft), False)).
            FirstOrDefault
    End Function

	<Extension>
	Public Function TongHopDam(ids As List(Of ObjectId), ByRef rows As List(Of String), FLS As FloorSumary) As List(Of BeamInfor)
		Dim ext As New Extents3d
		' The extents filled by the inner call are discarded. Only the beams and rows are passed
		' back.
		Dim r = TongHopDams.TongHopDam(ids, rows, FLS, ext)
		Return r
	End Function

	<Extension>
	Public Function Clone(that As BeamInfor) As BeamInfor
		Dim r As New BeamInfor
		r.Line = TryCast(that.Line.Clone, Line)
		' P01 and P02 are rebuilt from the cloned line's endpoints, not copied. Items and other
		' fields are left at their defaults.
		r.P01 = that.Line.StartPoint.GetUpperLeft(that.Line.EndPoint)
		r.P02 = that.Line.StartPoint.GetLowerRight(that.Line.EndPoint)
		r.B = that.B
		r.H = that.H
		r.L = that.L
		r.BList = that.BList
		r.HList = that.HList
		r.LList = that.LList
		Return r
	End Function
End Module
End Namespace
