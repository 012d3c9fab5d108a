' Draws column plans from ETABS-derived floor data into the current AutoCAD space, placing one
' floor per row. DrawColumns picks a base point, then for each floor builds a displacement from
' the first floor's extents minimum to a point shifted down by dy per floor index. That
' displacement drives the column rectangles, the grids and the floor-name text together.
' GenerateColumns gives each column a rectangle polyline and a solid associative hatch, commits
' them, then sends the hatches to the bottom of the draw order.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports soldaren

Namespace Mat_Bang_Dam
	Module DrawColumnsFromEtabs
		Public Sub DrawColumns(fls As List(Of SanEtabsWPF))
			Try
				' Null or empty input, or no base location, ends the command silently with nothing
				' drawn.
				If fls Is Nothing OrElse fls.Count = 0 Then Return
				Dim ptss As List(Of Point3d) = GetLocationForDraw(fls)
				If ptss Is Nothing Then Return
				Dim p0 As Point3d = ptss(0)
				Using Curs.Document.LockDocument()
					Dim db As Database = Curs.Database
					Dim dy As Double = DrawItems.dy
					Using tr As Transaction = Curs.StartTransaction(db)
						Dim btr As BlockTableRecord
						btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
						' Every floor is positioned using floor 0's extents, so each floor's
						' minimum corner maps onto its row point only when its extents match floor
						' 0's.
						Dim e3d As Extents3d = GetExtends(fls(0))
						Princ($"DrawColumns: e3d={ToXY(e3d.MinPoint, e3d.MaxPoint)}")
						For i = 0 To fls.Count - 1
							' Rows stack downward; with dy = 10, floor i = 2 sits 20 units below
							' p0.
							Dim pt As Point3d = p0.Move(0, -dy * i, 0)
							Princ($"DrawColumns: pt={ToXY(pt)} p0={ToXY(p0)}")
							Dim mbs As SanEtabsWPF = fls(i)
							Dim m3d As Matrix3d = Matrix3d.Displacement(e3d.MinPoint.GetVectorTo(pt))
							' GenerateColumns opens its own transaction on the working database
							' while this one is still open.
							GenerateColumns(mbs.FLS.Columns, m3d)
							Dim dbt As DBText = DrawGridsFromEtabs.DrawMBName(mbs, e3d, pt)
							dbt.ToDatabase(tr, btr)
							DrawGridsFromEtabs.DrawGrids(mbs, m3d, tr, btr)
						Next
						tr.Commit()
					End Using
				End Using
			Catch ex As Exception
				' Any failure is only reported, so an exception leaves the outer transaction
				' uncommitted.
				WriteLine($"DrawColumns: {ex.Message}")
			End Try
		End Sub

		Public Function GenerateColumns(cls As List(Of ColumnInfor), m3d As Matrix3d) As List(Of ObjectId)
			Dim res As New List(Of ObjectId)
			Dim hat As ObjectId = ObjectId.Null
			Dim db = HostApplicationServices.WorkingDatabase
			Dim ids As New ObjectIdCollection
			Using tr As Transaction = db.TransactionManager.StartTransaction()
				Dim ms As BlockTableRecord
				ms = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
				For Each cl In cls
					Dim pt As Point3d = cl.Location.TransformBy(m3d)
					' Each column's Position is overwritten with its drawing location, so the
					' input objects are changed.
					cl.Position = pt
					' Only the rectangle is kept; the size labels built alongside it are disposed,
					' since they are never added to the database.
					Dim col As DBObjectCollection = DrawColumnsFromEtabs.GenerateColumns(cl)
					Dim pl As Polyline = TryCast(col(0), Polyline)
					For k = 1 To col.Count - 1
						col(k).Dispose()
					Next
					If pl Is Nothing Then Continue For
					pl.SetLayer(LA_BT)

					' The rectangle is built relative to the origin, so moving it by pt puts the
					' column's reference point at its drawing location.
					pl.TransformBy(Matrix3d.Displacement(pt.GetAsVector))
					res.Add(ms.AppendEntity(pl))
					tr.AddNewlyCreatedDBObject(pl, True)

					Dim hatch As Hatch = NewHatch(pl.ObjectId, tr, ms)
					hatch.SetLayer(LA_KHAC)
					' The xdata on the hatch records its boundary polyline's id.
					hatch.AddXdata("MIVELIA.VHH.HAT", pl.ObjectId)
					res.Add(hatch.ObjectId)
					ids.Add(hatch.ObjectId)
				Next
				tr.Commit()
			End Using
			If ids.Count > 0 Then
				' Runs after commit so the new hatches already exist in the draw order table.
				MoveToBottom(ids)
			End If
			Return res
		End Function

		''' <summary>
		''' Colour 256 is ByLayer; the angle is given in degrees and converted to radians.
		''' </summary>
		Public Function NewHatch(i As ObjectId, tr As Transaction, btr As BlockTableRecord, Optional pattern As String = "SOLID", Optional color As Integer = 256, Optional scale As Double = 1.0, Optional angle As Double = 0.0) As Hatch
			Dim h As New Hatch()
			h.SetHatchPattern(HatchPatternType.PreDefined, pattern)
			h.ColorIndex = color
			h.PatternScale = scale
			h.PatternAngle = angle * Math.PI / 180.0
			' The hatch is added to the database before Associative and AppendLoop are set,
			' because an associative loop links to boundary objects by id.
			btr.AppendEntity(h)
			tr.AddNewlyCreatedDBObject(h, True)
			h.Associative = True

			Dim cxien As New ObjectIdCollection
			cxien.Add(i)

			h.AppendLoop(HatchLoopTypes.External, cxien)
			h.EvaluateHatch(True)

			Return h
		End Function

		Public Sub MoveToBottom(objToMove As ObjectIdCollection)
			Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
			Dim acCurDb As Database = doc.Database
			Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
				Dim btr As BlockTableRecord = TryCast(tr.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
				Dim dot As DrawOrderTable = TryCast(tr.GetObject(btr.DrawOrderTableId, OpenMode.ForWrite), DrawOrderTable)
				dot.MoveToBottom(objToMove)
				tr.Commit()
			End Using
		End Sub

		''' <summary>
		''' The rectangle spans B by H, then is shifted by (-Left, -Bottom) so the column's
		''' reference point lands on the origin.
		''' </summary>
		Public Function GenerateColumns(cl As ColumnInfor) As DBObjectCollection
			Dim res As New DBObjectCollection
			Dim pl As Polyline = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))
			Dim mvb As Matrix3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0.0))
			pl.TransformBy(mvb)
			cl.Save(pl)
			If pl Is Nothing Then Return res
			res.Add(pl)
			' Text height scales with size: B = 0.4, H = 0.6 gives height 0.05 and labels "B0.40"
			' and "H0.60".
			Dim dbTxt As New DBText With {.Height = 0.05 * (cl.B + cl.H), .TextString = $"{cl.B.ToString("B0.00")}"}
			dbTxt.Position = New Point3d(0.5 * cl.B - 0.5 * (dbTxt.GeometricExtents.MaxPoint.X - dbTxt.GeometricExtents.MinPoint.X),
										 0.025 * cl.B, 0.0).TransformBy(mvb)
			res.Add(dbTxt)
			dbTxt = New DBText With {.Height = 0.05 * (cl.B + cl.H),
				.TextString = $"{cl.H.ToString("H0.00")}"}
			' The height label sits just left of the rectangle and is offset by half its unrotated
			' Y extent before being turned 90 degrees.
			dbTxt.Position = New Point3d(-0.025 * cl.H, 0.5 * cl.H - 0.5 * (dbTxt.GeometricExtents.MaxPoint.Y - dbTxt.GeometricExtents.MinPoint.Y), 0.0).TransformBy(mvb)
			dbTxt.Rotation = Math.PI / 2
			res.Add(dbTxt)
			Return res
		End Function

	End Module
End Namespace
