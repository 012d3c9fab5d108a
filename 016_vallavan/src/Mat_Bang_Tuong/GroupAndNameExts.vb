' Groups and labels the elements of a floor summary in the working AutoCAD drawing, then writes
' the resulting names back as text labels, dimension texts or entity data. CalculateAndNameObjects
' first replaces null lists with empty ones. It then sends each non-empty list through one of
' three GroupAndNamed overloads, which serve floor-like areas, segments and columns. Finally it
' reorders each returned list by the integer taken from the name's increment. Each overload locks
' the current document, does all drawing edits in one transaction of its own and commits it at the
' end. Each overload returns one representative per group, whose ObjectIdCollection lists the
' drawing objects it stands for.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports vallavan.mdl_MongDonNew
Imports vallavan.Mat_Bang_Dam
Imports vallavan.mdl_MatBangLuoi
Imports vallavan.Xdatas
Imports vallavan.EDs
Imports vallavan.Commons

Namespace Mat_Bang_Tuong
Module GroupAndNameExts
	''' <summary>
	''' The summary's lists are replaced in place by the grouped results, so after this call they
	''' hold representatives rather than every input item.
	''' </summary>
	Public Sub CalculateAndNameObjects(ByVal fls As FloorSumary)
		' Empty lists stand in for null ones so the Count checks below never see Nothing; an empty
		' list is left as it is and no drawing query runs for it.
		If (fls.Columns Is Nothing) Then
			fls.Columns = New List(Of ColumnInfor)
		End If
		If (fls.Doors Is Nothing) Then
			fls.Doors = New List(Of ItemSegment)
		End If
		If (fls.Floors Is Nothing) Then
			fls.Floors = New List(Of FloorInfor)
		End If
		If (fls.Layers Is Nothing) Then
			fls.Layers = New List(Of ItemSegment)
		End If
		If (fls.LTS Is Nothing) Then
			fls.LTS = New List(Of Rectangle)
		End If
		If (fls.Ceilings Is Nothing) Then
			fls.Ceilings = New List(Of FloorInfor)
		End If
		If (fls.FBeams Is Nothing) Then
			fls.FBeams = New List(Of FloorInfor)
		End If
		If (fls.LanhTos Is Nothing) Then
			fls.LanhTos = New List(Of FloorInfor)
		End If
		If (fls.Sans Is Nothing) Then
			fls.Sans = New List(Of FloorInfor)
		End If
		If (fls.OutSides Is Nothing) Then
			fls.OutSides = New List(Of ItemSegment)
		End If
		' Only the FloorInfor overload receives LTS, and it uses the rectangles only for Floor,
		' Ceiling and SanBT, so passing them for beams and lintels leaves areas untouched.
		If (fls.FBeams.Count > 0) Then
			fls.FBeams = GroupAndNameExts.GroupAndNamed(fls.FBeams, ItemSegmentType.Beam, fls.LTS).OrderBy(Function(ByVal x As FloorInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.LanhTos.Count > 0) Then
			fls.LanhTos = GroupAndNameExts.GroupAndNamed(fls.LanhTos, ItemSegmentType.Melronia, fls.LTS).OrderBy(Function(ByVal x As FloorInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.Sans.Count > 0) Then
			fls.Sans = GroupAndNameExts.GroupAndNamed(fls.Sans, ItemSegmentType.SanBT, fls.LTS).OrderBy(Function(ByVal x As FloorInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.Floors.Count > 0) Then
			fls.Floors = GroupAndNameExts.GroupAndNamed(fls.Floors, ItemSegmentType.Floor, fls.LTS).OrderBy(Function(ByVal x As FloorInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.Ceilings.Count > 0) Then
			fls.Ceilings = GroupAndNameExts.GroupAndNamed(fls.Ceilings, ItemSegmentType.Ceiling, fls.LTS).OrderBy(Function(ByVal x As FloorInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		' Doors sort by type before number because the segment overload can turn some doors into
		' windows, which keeps doors and windows in separate runs.
		If (fls.Doors.Count > 0) Then
			fls.Doors = GroupAndNameExts.GroupAndNamed(fls.Doors).OrderBy(Function(ByVal x As ItemSegment)
			Return x.ItemSegmentType
		End Function).ThenBy(Function(ByVal x As ItemSegment)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.Layers.Count > 0) Then
			fls.Layers = GroupAndNameExts.GroupAndNamed(fls.Layers).OrderBy(Function(ByVal x As ItemSegment)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.OutSides.Count > 0) Then
			fls.OutSides = GroupAndNameExts.GroupAndNamed(fls.OutSides).OrderBy(Function(ByVal x As ItemSegment)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
		If (fls.Columns.Count > 0) Then
			fls.Columns = GroupAndNameExts.GroupAndNamed(fls.Columns).OrderBy(Function(ByVal x As ColumnInfor)
			Return Mat_Bang_Dam.Maths.ToInt(x.Name.GetIncrement, 0)
		End Function).ToList
		End If
	End Sub

	<System.Runtime.CompilerServices.Extension>
	Public Function GetPrefix(ByVal its As ItemSegmentType) As String
		Dim left As ItemSegmentType = its
		Dim str As String = "D"
		Select Case left
			Case ItemSegmentType.Door
				str = "CD"
			Case ItemSegmentType.Window
				str = "CS"
			Case ItemSegmentType.Wall
				str = "TU"
			Case ItemSegmentType.Layer
				str = "OP"
			Case ItemSegmentType.Floor
				str = "LA"
			Case ItemSegmentType.Ceiling
				str = "TR"
			Case ItemSegmentType.Column
				str = "CO"
			Case ItemSegmentType.Hole
				str = "LT"
			Case ItemSegmentType.Beam
				str = "DA"
			Case ItemSegmentType.Melronia
				str = "LTO"
			Case ItemSegmentType.SanBT
				str = "SA"
			Case ItemSegmentType.OutsideWall
				str = "TRA"
			Case Else
				str = "D"
		End Select
		Return str
	End Function

	<System.Runtime.CompilerServices.Extension>
	Public Function GroupAndNamed(ByVal fls As List(Of FloorInfor), ByVal its As ItemSegmentType, Optional ByVal lts As List(Of Rectangle) = Nothing) As List(Of FloorInfor)
		If (fls.Count <> 0) Then
			' Existing labels on this type's layer that carry the MIVELIA.CDS.FLO xdata are collected
			' so they are updated rather than duplicated.
			Dim fltis As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(EDs.ED(), New Object() { 0, "*Text", 8, ItemSegment.Layers.Item(its), -3, 1001, "MIVELIA.CDS.FLO" })
			Dim doorText As List(Of DBText) = New List(Of DBText)
			Dim fls2 As List(Of FloorInfor) = New List(Of FloorInfor)
			Dim ms As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
			' The label height defaults to 300 unless the text box parses above 0.001; CInt
			' rounds, so "250.6" gives 251.
			Dim chieucao As Integer = 300
			If (mdl_MatBangLuoi.ToDouble(MyCommands._TaoTuongWPF.tbChieuCaoText.Text, 0) > 0.001) Then
				chieucao = CInt(mdl_MatBangLuoi.ToDouble(MyCommands._TaoTuongWPF.tbChieuCaoText.Text, 0))
			End If
			Dim Prefix As String = GroupAndNameExts.GetPrefix(its)
			Using Curs.Document.LockDocument()
				Using tr As Transaction = ms.TransactionManager.StartTransaction
					Dim btr As BlockTableRecord = TryCast(tr.GetObject(ms.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
					For Each currFlt In fltis
						' Labels on locked layers can still be opened for writing, and labels with
						' an empty string are ignored and never reused.
						Dim hole As DBText = TryCast(tr.GetObject(currFlt, OpenMode.ForWrite, False, True), DBText)
						If (hole IsNot Nothing AndAlso hole.TextString.Length > 0) Then
							doorText.Add(hole)
						End If
					Next
					Dim flag As Boolean
					' Areas are recalculated only for Ceiling, Floor and SanBT, and only when at
					' least one rectangle was passed.
					If (its = ItemSegmentType.Ceiling OrElse its = ItemSegmentType.Floor OrElse its = ItemSegmentType.SanBT) Then
						flag = If(lts Is Nothing, False, lts.Any)
					Else
						flag = False
					End If
					If (flag) Then
						For Each flr As FloorInfor In fls
							' LTArea starts as the gross curve area and ends as gross minus net,
							' which is the area removed by openings. For a 100 curve reduced to 80
							' by subtraction, Area is 80 and LTArea is 20; with no Region, LTArea
							' is 0 and Area stays gross.
							flr.LTArea = flr.Curve.Area
							flr.Area = flr.Curve.Area
							If (flr.Region Is Nothing) Then
								flr.LTArea = 0
								Continue For
							End If
							For Each lt As Rectangle In lts.Where(Function(ByVal x As Rectangle)
								Return x.Region IsNot Nothing
							End Function)
								' A clone is subtracted so the rectangle's own region is not
								' consumed and can be taken from every following floor as well.
								flr.Region.BooleanOperation(BooleanOperationType.BoolSubtract, DirectCast(CType(lt.Region, RXObject).Clone, Region))
								flr.Area = flr.Region.Area
							Next
							flr.LTArea = flr.LTArea - flr.Area
						Next
					End If
					' Numbering restarts at 1 for each prefix, and items are visited by centroid X
					' and then Y, both rounded to 0.1.
					For Each flg In fls.GroupBy(Function(ByVal x As FloorInfor)
						Return x.Prefix
					End Function)
						Dim i As Integer = 1
						For Each flt In flg.OrderBy(Function(ByVal x As FloorInfor)
							Return Math.Round(x.Centroid.X, 1)
						End Function).ThenBy(Function(ByVal x As FloorInfor)
							Return Math.Round(x.Centroid.Y, 1)
						End Function)
							Dim fltt As FloorInfor = flt
							' IsCount marks items already absorbed into an earlier match group, so
							' each item is labelled once and belongs to one representative.
							If (fltt.IsCount) Then
								Continue For
							End If
							Dim flts As List(Of FloorInfor) = flg.Where(Function(ByVal x As FloorInfor)
								Return x.IsMatchTo(fltt) AndAlso x.Prefix = fltt.Prefix AndAlso x.Name = fltt.Name AndAlso x.HasWall = fltt.HasWall
							End Function).ToList
							fls2.Add(fltt)
							fltt.Count = flts.Count
							' Only names that are empty or equal to the prefix are generated, and
							' i advances only for such groups. With prefix LA and groups unnamed,
							' "LA-X" and unnamed, the names become LA1, LA-X and LA2.
							Dim isAutoName As Boolean = String.IsNullOrEmpty(fltt.Name) OrElse fltt.Name = fltt.Prefix
							If (isAutoName) Then
								fltt.Name = fltt.Prefix & i
							End If
							For Each flt2 In flts
								flt2.IsCount = True
								' A label is reused when its middle centre lies inside the item's
								' coordinates; otherwise a new centred text is made at the curve's
								' middle centre, with colour ByLayer (256), on the type's layer.
								Dim text As DBText = doorText.FirstOrDefault(Function(ByVal x As DBText)
									Return Mat_Bang_Dam.Coords.Inside(x.MiddleCenter, flt2.Coordinates)
								End Function)
								fltt.ObjectIdCollection.Add(flt2.ObjectId)
								If (isAutoName) Then
									flt2.Name = flt2.Prefix & i
								End If
								If (text Is Nothing) Then
									text = New DBText
									flt2.IsCount = True
									text.TextString = flt2.Name
									text.Height = chieucao
									text.Position = flt2.Curve.MiddleCenter
									text.HorizontalMode = TextHorizontalMode.TextCenter
									text.VerticalMode = TextVerticalMode.TextVerticalMid
									text.AlignmentPoint = flt2.Curve.MiddleCenter
									text.ColorIndex = 256
									Tbls.SetLayer(text, ItemSegment.Layers.Item(its))
									flt2.SaveTo(text)
									' The new text is appended to the current space record opened
									' above, inside the same transaction.
									DatabaseExtensions.ToDatabase(text, tr, btr)
								Else
									text.TextString = flt2.Name
									flt2.SaveTo(text)
								End If
								' The linked segment takes the same name, and its curve is
								' rewritten only when it has a real ObjectId that opens as a
								' Curve.
								If (flt2.ItemSegment IsNot Nothing) Then
									flt2.ItemSegment.Name = flt2.Name
									If Not (flt2.ItemSegment.ObjectId.IsNull) Then
										Dim ent As Curve = TryCast(tr.GetObject(flt2.ItemSegment.ObjectId, OpenMode.ForWrite, False, True), Curve)
										If (ent IsNot Nothing) Then
											flt2.ItemSegment.SaveTo(ent)
										End If
									End If
								End If
							Next
							If (isAutoName) Then
								i = i + (1)
							End If
						Next

					Next
					tr.Commit
				End Using
			End Using
			GroupAndNamed = fls2
		Else
			GroupAndNamed = fls
		End If
		Return GroupAndNamed
	End Function

	''' <summary>
	''' Handles doors, windows, layers and outside walls. It merges equal segments per type, names
	''' them and matches or creates a rotated dimension for every member.
	''' </summary>
	Public Function GroupAndNamed(ByVal inputclis As List(Of ItemSegment)) As List(Of ItemSegment)
		' Only rotated dimensions measuring more than 1 are kept as candidates for reuse.
		Dim fltis As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(EDs.ED(), New Object() { 0, "*DIMENSION*" })
		Dim fltrds As List(Of RotatedDimension) = New List(Of RotatedDimension)
		Dim fls2 As List(Of ItemSegment) = New List(Of ItemSegment)
		Dim ms As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
		Using Curs.Document.LockDocument()
			Using tr As Transaction = ms.TransactionManager.StartTransaction
				For Each currFlt In fltis
					Dim rd As RotatedDimension = TryCast(tr.GetObject(currFlt, OpenMode.ForWrite, False, True), RotatedDimension)
					If (rd IsNot Nothing AndAlso rd.Measurement > 1) Then
						fltrds.Add(rd)
					End If
				Next
				For Each cli As ItemSegment In inputclis
					' A door becomes a window when its name, block name or block reference real
					' name contains one of the marker strings. Any error while reading the real
					' name leaves it a door.
					If (cli.ItemSegmentType = ItemSegmentType.Door) Then
						Dim isWindow As Boolean = False
						If (Not String.IsNullOrEmpty(cli.Name) AndAlso cli.Name.Any("So", "sổ")) Then
							isWindow = True
						End If
						If (Not isWindow AndAlso Not String.IsNullOrEmpty(cli.BlockName) AndAlso cli.BlockName.Any("So", "sổ", "Window")) Then
							isWindow = True
						End If
						If (Not isWindow AndAlso cli.BlockReference IsNot Nothing) Then
							Try
								Dim bname As String = cli.BlockReference.RealName
								If (Not String.IsNullOrEmpty(bname) AndAlso bname.Any("So", "sổ", "Window")) Then
									isWindow = True
								End If
							Catch exception As System.Exception
							End Try
						End If
						If (isWindow) Then
							cli.ItemSegmentType = ItemSegmentType.Window
						End If
					End If
				Next
				' Grouping happens after reclassification, so reclassified windows are numbered
				' with the window prefix.
				For Each cli As IGrouping(Of ItemSegmentType, ItemSegment) In inputclis.GroupBy(Function(ByVal x As ItemSegment)
					Return x.ItemSegmentType
				End Function)
					Dim clis As List(Of ItemSegment) = New List(Of ItemSegment)
					For Each item As ItemSegment In cli
						Dim v As ItemSegment = item
						' Segments merge when the trimmed name matches and B and H agree within
						' 0.1. The first segment of a match becomes the representative, and its
						' Items list includes itself.
						Dim itm As ItemSegment = clis.FirstOrDefault(Function(ByVal x As ItemSegment)
							Return x.Name = If(v.Name, "").Trim AndAlso x.B.Eq(v.B, 0.1) AndAlso x.H.Eq(v.H, 0.1)
						End Function)
						If (itm IsNot Nothing) Then
							itm.Count += 1
							itm.Items.Add(v)
							itm.ObjectIdCollection.Add(v.ObjectId)
						Else
							v.ObjectIdCollection.Add(v.ObjectId)
							v.Items.Add(v)
							clis.Add(v)
						End If
					Next
					Dim i As Integer = 1
					Dim Prefix As String = GroupAndNameExts.GetPrefix(cli.Key)
					' Sorting uses the names before auto-naming, so empty names tie and B decides.
					' Two unnamed doors of width 800 and 900 become CD1 and CD2 in that order, and
					' the prefix comparison ignores case.
					For Each cl As ItemSegment In clis.OrderBy(Function(ByVal x As ItemSegment)
						Return x.Name
					End Function).ThenBy(Function(ByVal x As ItemSegment)
						Return x.B
					End Function).ThenBy(Function(ByVal x As ItemSegment)
						Return x.H
					End Function)
						' Segments without a curve get a line from P01 to P02, so the distance
						' test and dimension generation below have a curve to work with.
						If (cl.Curve Is Nothing) Then
							cl.Curve = New Autodesk.AutoCAD.DatabaseServices.Line(cl.P01, cl.P02)
						End If
						cl.Name = If(String.IsNullOrEmpty(cl.Name), Prefix, cl.Name)
						If (cl.Name.ToUpper = Prefix.ToUpper.Trim) Then
							Dim itemsegment As ItemSegment = cl
							itemsegment.Name = itemsegment.Name & i
							i = i + (1)
						End If
						For Each item As ItemSegment In cl.Items
							Dim Vt As ItemSegment = item
							Vt.Name = cl.Name
							If (Vt.Curve Is Nothing) Then
								Vt.Curve = New Autodesk.AutoCAD.DatabaseServices.Line(Vt.P01, Vt.P02)
							End If
							' A dimension matches when its extension points lie within 10 of the
							' segment's ends in either direction and its dimension line is within
							' 100 of the curve.
							Dim rd As RotatedDimension = fltrds.FirstOrDefault(Function(ByVal x As RotatedDimension)
								If (Not (x.XLine1Point.Dist2d(Vt.P01) < 10 AndAlso x.XLine2Point.Dist2d(Vt.P02) < 10 OrElse x.XLine1Point.Dist2d(Vt.P02) < 10 AndAlso x.XLine2Point.Dist2d(Vt.P01) < 10)) Then
									Return False
								End If
								Return TimGiaoCat.MinDist(x.DimLinePoint, Vt.Curve, False) < 100
							End Function)
							If (rd Is Nothing) Then
								' The offset is at least 120. For example, T of 220 gives 130,
								' while T of 150 gives 95 and is raised to 120.
								rd = DrawMBWOffsets.GenerateRD(Vt, Vt.Name, ItemSegment.Layers.Item(cl.ItemSegmentType), Math.Max(120, 0.5 * Vt.T + 20))
								DatabaseExtentstions.ToDatabase(rd, tr, Nothing, -1)
							End If
							If (rd IsNot Nothing) Then
								' Found and generated dimensions alike show the group name instead
								' of the measured value.
								rd.DimensionText = cl.Name
							End If
						Next
					Next
					fls2.AddRange(clis)
				Next
				tr.Commit
			End Using
		End Using
		GroupAndNamed = fls2
		Return GroupAndNamed
	End Function

	''' <summary>
	''' Merges columns by prefix, name, size and height, then numbers unnamed groups and rewrites
	''' their entities and tagged texts.
	''' </summary>
	Public Function GroupAndNamed(ByVal inputclis As List(Of ColumnInfor)) As List(Of ColumnInfor)
		Dim fltis As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(EDs.ED(), New Object() { 0, "TEXT", -3, 1001, "MIVELIA.VHH.COL.TXT" })
		Dim fls2 As List(Of ColumnInfor) = New List(Of ColumnInfor)
		Dim ms As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
		Using Curs.Document.LockDocument()
			Using tr As Transaction = ms.TransactionManager.StartTransaction
				For Each item As ColumnInfor In inputclis
					Dim v As ColumnInfor = item
					' B, H and Height must each agree within 0.1, while prefix and name use Eq
					' without a tolerance.
					Dim itm As ColumnInfor = fls2.FirstOrDefault(Function(ByVal x As ColumnInfor)
						If (Not (x.Prefix.Eq(v.Prefix) AndAlso x.Name.Eq(v.Name) AndAlso x.B.Eq(v.B, 0.1) AndAlso x.H.Eq(v.H, 0.1))) Then
							Return False
						End If
						Return x.Height.Eq(v.Height, 0.1)
					End Function)
					If (itm IsNot Nothing) Then
						itm.Count += 1
						itm.ObjectIdCollection.Add(v.ObjectId)
						itm.Cols.Add(v)
					Else
						v.ObjectIdCollection.Add(v.ObjectId)
						fls2.Add(v)
					End If
				Next
				' Each tagged text is keyed by the ObjectId that IDNth reads from it. When several
				' texts give the same id, only the first one found is updated.
				Dim cods As Dictionary(Of ObjectId, DBText) = New Dictionary(Of ObjectId, DBText)
				For Each currFlt In fltis
					Dim hole As DBText = TryCast(tr.GetObject(currFlt, OpenMode.ForWrite, False, True), DBText)
					If (hole IsNot Nothing AndAlso hole.GetXDataForApplication("MIVELIA.VHH.COL.TXT") IsNot Nothing) Then
						Dim id As ObjectId = hole.IDNth(1, "")
						If (id <> ObjectId.Null AndAlso Not cods.ContainsKey(id)) Then
							cods.Add(id, hole)
						End If
					End If
				Next
				Dim i As Integer = 1
				' Columns are visited by name, then X, then Y from top to bottom through the
				' negated value, all rounded to two decimals.
				For Each flt In fls2.OrderBy(Function(ByVal x As ColumnInfor)
					Return x.Name
				End Function).ThenBy(Function(ByVal x As ColumnInfor)
					Return Math.Round(x.Location.X, 2)
				End Function).ThenBy(Function(ByVal x As ColumnInfor)
					Return Math.Round(-x.Location.Y, 2)
				End Function)
					' Only columns whose name is empty or equals the prefix are renamed and saved.
					' Already-named groups are returned but their entities and texts are left as
					' they are.
					If (flt.Name.Eq(flt.Prefix) OrElse String.IsNullOrEmpty(flt.Name)) Then
						flt.Name = flt.Prefix & i
						i = i + (1)
						For Each item As ObjectId In flt.ObjectIdCollection
							' Every merged member's entity receives the new data, and its linked
							' text, if any, shows FullName.
							flt.Save(DirectCast(tr.GetObject(item, OpenMode.ForWrite, False, True), Entity))
							If (item <> ObjectId.Null AndAlso cods.ContainsKey(item)) Then
								cods.Item(item).TextString = flt.FullName()
							End If
						Next

					End If
				Next

				tr.Commit
			End Using
		End Using
		GroupAndNamed = fls2
		Return GroupAndNamed
	End Function

End Module
End Namespace
