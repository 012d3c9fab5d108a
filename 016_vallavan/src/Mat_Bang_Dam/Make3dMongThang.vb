' Builds 3D footing solids from selected 2D outlines. Curves carrying MONGDON_VALLAVAN_MB xdata
' supply footing parameters through MongDonInfor. Each one is paired with an LA_BT curve, taken as
' the pedestal outline, whose bounds centre lies inside its bounds. For each pair a base block, a
' tapered lofted section and a pedestal are stacked down from the outline level and united into
' one solid. That solid gets xdata pointing back to its source curve plus QTO values in metres,
' all inside one transaction committed at the end; PRCMake3d_don_thang locks the document before
' calling in.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Module Make3dMongThang
	Public Sub PRCMake3d_don_thang()
		Dim ed = Curs.Editor
		Dim ids = EDs.Select(ed, 0, "*line")
		If ids.Count = 0 Then Return
		Using Curs.Document.LockDocument
			Draw3dMongDon(ids)
		End Using
	End Sub

	Public Function Draw3dMongDon(ids As List(Of ObjectId)) As List(Of Solid3d)
		Dim kq As New List(Of Solid3d)
		Dim doc = Curs.Document
		Dim db = doc.Database
		Using tr As Transaction = db.TransactionManager.StartTransaction()
			Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
			Const cff = 50 'mm
			Dim czz As New List(Of MongDonInfor)
			Dim czz_mb As New List(Of Curve)
			Dim czz_khac As New List(Of Curve)
			For Each id As ObjectId In ids
				Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
				' Entities without bounds, or hidden ones, are skipped, so they neither supply
				' parameters nor act as pedestal outlines.
				If ent Is Nothing OrElse Not ent.Bounds.HasValue OrElse Not ent.Visible Then Continue For
				Dim curv = TryCast(ent, Curve)
				If curv IsNot Nothing Then
					' Xdata presence decides the role: a tagged curve is a footing outline even on
					' LA_BT, and only untagged curves are sorted by layer.
					If ent.GetXDataForApplication("MONGDON_VALLAVAN_MB") IsNot Nothing Then
						Dim x = MongDonInfor.ReadFrom(curv)
						If x IsNot Nothing Then czz.Add(x)
					Else
						If Object.Equals(ent.Layer, mdl_setup_sxcad.LA_BT) Then
							czz_mb.Add(curv)
						ElseIf Object.Equals(ent.Layer, mdl_setup_sxcad.LA_KHAC) Then
							czz_khac.Add(curv)
						End If
					End If
				End If
			Next
			For Each k In czz
				' Only the first LA_BT curve whose bounding-box centre falls inside the footing's
				' bounds is paired; later matches are ignored.
				Dim mb = czz_mb.FirstOrDefault(Function(x) Coords.Inside(Point3dExtensions.Center(x.Bounds.Value), GeometryExtensions.CoordinatesFull(k.Curve.Bounds.Value)))
				If mb IsNot Nothing Then k.MBCoc = mb
			Next

			' Footings without a pedestal outline, or with Hdm of 1 or less, produce no solid.
			Dim qz = czz.Where(Function(x) x.MBCoc IsNot Nothing AndAlso x.Hdm > 1)
			For Each _e In qz
				Dim sd1 As Solid3d = Nothing
				Const nl_dam = True
				If nl_dam Then
					Dim rg = ToRegion(_e.Curve)
					If rg Is Nothing Then Continue For
					Dim m3 = create3D.Centroid(rg)
					' Example: Hdm=1500, H1=300, H2=200 gives a path from z=-2000 to z=-1800, so
					' this base block is H2 thick and sits under the taper.
					Dim ln = New Line(m3.Move(0, 0, -_e.Hdm - _e.H1 - _e.H2), m3.Move(0, 0, -_e.Hdm - _e.H1))
					sd1 = NewSolid3d(ln, _e.Curve.ObjectId, rg, tr, btr)
				End If

				Const nl_coc = True
				Dim ln2 As Line = Nothing
				If nl_coc Then
					Dim rg2 = ToRegion(_e.MBCoc)
					If rg2 Is Nothing Then Continue For
					Dim m32 = create3D.Centroid(rg2)
					' The pedestal rises from z=-Hdm (-1500 in the example) to the outline's
					' level, forming the top of the stack.
					ln2 = New Line(m32.Move(0, 0, -_e.Hdm), m32)
					Dim sd2 As Solid3d = NewSolid3d(ln2, _e.Curve.ObjectId, rg2, tr, btr, 3)
					If sd1 IsNot Nothing AndAlso sd2 IsNot Nothing Then
						' NewSolid3d already put sd2 in the database, so after it is merged into
						' sd1 it must be erased to avoid a duplicate.
						sd1.BooleanOperation(BooleanOperationType.BoolUnite, sd2)
						sd2.Erase()
					ElseIf sd1 Is Nothing Then
						sd1 = sd2
					End If

					' The pedestal outline grown by 50 mm gives the top face of the taper.
					Dim ofset1 = Curves.GetFirstOffset(_e.MBCoc, cff)

					If ofset1 IsNot Nothing Then
						Dim rgo = ToRegion(ofset1)
						If rgo IsNot Nothing Then
							Dim rg1 = ToRegion(_e.Curve)
							Dim f1 = TryCast(rg1.Clone, Region)
							' Intersecting with the footing outline keeps the widened top from
							' poking outside the footing.
							rgo.BooleanOperation(BooleanOperationType.BoolIntersect, f1)
							f1.Dispose()
							f1 = TryCast(rg1.Clone, Region)
							rg1.Dispose()
							' The footing outline goes to the taper bottom (-1800 in the example)
							' and the clipped offset to its top (-1500), so the loft between them
							' is the H1-high sloped section.
							f1.TransformBy(Matrix3d.Displacement(New Geometry.Vector3d(0, 0, -_e.Hdm - _e.H1)))
							rgo.TransformBy(Matrix3d.Displacement(New Geometry.Vector3d(0, 0, -_e.Hdm)))
							Dim loft = New Solid3d
							Dim ln3 = New Line(New Geometry.Point3d(0, 0, -_e.Hdm - _e.H1), New Geometry.Point3d(0, 0, -_e.Hdm))
							loft.CreateLoftedSolid({rgo, f1}, {}, Nothing, New LoftOptions)
							rgo.Dispose()
							f1.Dispose()
							If sd1 IsNot Nothing Then
								sd1.BooleanOperation(BooleanOperationType.BoolUnite, loft)
							Else
								' With no solid yet, the loft becomes the result and is added
								' here; otherwise it is only united into sd1.
								Tbls.SetLayer(loft, "LA_BT")
								loft.ColorIndex = 4
								loft.ToDatabase(tr, btr)
								sd1 = loft
							End If
						End If
					End If
				End If
				If sd1 IsNot Nothing Then
					Dim pa = _e.Curve.GeometricExtents.MinPoint
					Dim pb = _e.Curve.GeometricExtents.MaxPoint
					' The link xdata stores the pedestal path ends when they exist, otherwise the
					' footing curve's extents.
					If ln2 IsNot Nothing Then
						pa = ln2.StartPoint
						pb = ln2.EndPoint
					End If
					Xdatas.AddXdata(sd1, "MIVELIA.MBD.MongDonInfor.3DSOLID", {_e.Curve.ObjectId, pa, pb})
					kq.Add(sd1)
					' Parameters are held in millimetres; multiplying by 0.001 gives metres, e.g.
					' B=1200 becomes 1.2.
					Dim b = _e.B * 0.001
					Dim hx = _e.H * 0.001
					Dim h1d = _e.H1 * 0.001
					Dim h2d = _e.H2 * 0.001
					Dim hdm = _e.Hdm * 0.001
					Dim hcom = _e.Hc * 0.001
					Dim xccot = _e.Bc * 0.001
					' ======== DIAGNOSTIC [QTO-WRITE] - Kiem tra gia tri truoc khi ghi =========
					EDs.ED.WriteMessage(vbLf & String.Format("[QTO-WRITE] Xm={0} Ym={1} Hdm={2} Hcm={3} Hcom={4} Xccot={5} Yccot={6}", b, hx, h1d, h2d, hdm, hcom, xccot))
					Try
						SaveQtoXdata3D.WriteQto_MongDon(sd1, b, hx, h1d, h2d, hdm, hcom, xccot, 1)
						' Verify ngay sau khi ghi - doc lai XData
						Dim verifyRb = sd1.GetXDataForApplication("vallaVan.BIM.QTO")
						If verifyRb IsNot Nothing Then
							EDs.ED.WriteMessage(vbLf & "[QTO-WRITE] OK - vallaVan.BIM.QTO da ghi thanh cong!")
						Else
							EDs.ED.WriteMessage(vbLf & "[QTO-WRITE] THAT BAI - vallaVan.BIM.QTO KHONG ton tai tren solid!")
						End If
					Catch ex As Autodesk.AutoCAD.Runtime.Exception
						EDs.ED.WriteMessage(vbLf & "[QTO-WRITE] LOI: " & ex.Message)
					End Try
				End If
			Next
			tr.Commit()
		End Using
		Return kq
	End Function
	''' <summary>
	''' Sweeps the region along the line and adds the solid to the database; on an AutoCAD error it
	''' prints the exception, adds the region (colour 3) and line (colour 5) to the drawing instead,
	''' and returns Nothing.
	''' </summary>
	Private Function NewSolid3d(ln As Line, mb As ObjectId, rg As Region, tr As Transaction, btr As BlockTableRecord,
		Optional color As Integer = 2) As Solid3d
		If rg IsNot Nothing Then
			Try
				' The region is first centred on the path start so the sweep follows the line from
				' its beginning.
				rg.TransformBy(Matrix3d.Displacement(create3D.Centroid(rg).GetVectorTo(ln.StartPoint)))
				Dim sd As New Solid3d
				sd.CreateSweptSolid(rg, ln, New SweepOptions)
				sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(Curves.MidPoint(ln))))
				If sd IsNot Nothing Then
					Tbls.SetLayer(sd, mdl_setup_sxcad.LA_BT)
					Xdatas.AddXdata(sd, "MIVELIA.MBD.MongDonInfor.3DSOLID", {mb, ln.StartPoint, ln.EndPoint})
					sd.ColorIndex = color
					sd.ToDatabase(tr, btr)
					' The solid is shifted so its lowest face's centroid lands on the line start,
					' putting its bottom at the lower end of the path.
					Dim regs = Curves.Explode(sd).OfType(Of Region).OrderBy(Function(x) create3D.Centroid3d(x).Z).ToList
					Dim rg1 = regs.FirstOrDefault
					Dim m3 = create3D.Centroid3d(rg1)
					sd.TransformBy(Matrix3d.Displacement(m3.GetVectorTo(ln.StartPoint)))
				End If
				Return sd
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				EDs.Princ("NewSolid3d: ee=" & ex.ToString, "")
				rg.ToDatabase(tr, btr, 3)
				ln.ToDatabase(tr, btr, 5)
			End Try
		End If
		Return Nothing
	End Function
	<System.Runtime.CompilerServices.Extension>
	Public Function ToRegion(mb As Curve) As Region
		Try
			Dim ss = Region.CreateFromCurves(Curves.Explode(mb))
			If ss IsNot Nothing Then
				Dim regs = ss.OfType(Of Region).OrderBy(Function(x) -x.Area)
				Return regs.FirstOrDefault
			End If
		Catch ex As Autodesk.AutoCAD.Runtime.Exception

		End Try
		Return Nothing
	End Function
End Module
End Namespace
