' Collects structural elements from the active AutoCAD drawing for ETABS: columns, beams, slabs,
' concrete and masonry walls with their openings, grid lines, and an origin point. Most readers
' pick entities by type plus a registered XData application name, then open them read-only inside
' a document lock and a transaction. Each entity becomes a model object, entities that fail name
' or size checks are dropped, and the transaction is committed. TongHopDSDamVaSan also derives
' slab panels from the largest region built from tagged curves. It then moves beams and slabs by
' -p0, so coordinates are relative to an origin such as the one ChonGocToaDo returns.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace ETABS

''' <summary>
''' The module keeps no fields of its own; every function reads the current drawing through Curs,
''' the working database or the active document each time it is called.
''' </summary>
Public Module EtabsCadReader

    ''' <summary>
    ''' Quét và tổng hợp danh sách Cột từ các đối tượng Polyline có Xdata "MIVELIA.VHH.COL"
    ''' </summary>
    ''' <returns>List của ColumnInfor</returns>
    Public Function TongHopDSCot() As List(Of ColumnInfor)
        Dim ed = Curs.Editor
        ' The wildcard "*POLYLINE" admits every polyline kind, and the XDataStart entry must come
        ' before the application name for the XData part of the filter to apply.
        Dim pSR = ed.GetSelection(New SelectionFilter(New TypedValue() {
            New TypedValue(DxfCode.Start, "*POLYLINE"),
            New TypedValue(DxfCode.XDataStart),
            New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.VHH.COL")}))

        ' A cancelled or empty selection returns an empty list, never Nothing, so callers can
        ' always iterate the result.
        If pSR.Status <> PromptStatus.OK Then
            Return New List(Of ColumnInfor)()
        End If

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim columns As New List(Of ColumnInfor)()

        ' The lock makes the transaction valid even when this runs outside a command context, for
        ' example from a modeless window.
        Using Curs.Document.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each objId As SelectedObject In pSR.Value
                    Dim crv = TryCast(tr.GetObject(objId.ObjectId, OpenMode.ForRead), Curve)
                    If crv Is Nothing Then Continue For

                    Dim colInfo As New ColumnInfor(crv)

                    ' A ColumnInfor built from the curve without a Name is not counted as a
                    ' column.
                    If String.IsNullOrEmpty(colInfo.Name) Then Continue For

                    columns.Add(colInfo)

                Next
                ' Nothing is modified, so committing only closes the read-only transaction.
                tr.Commit()
            End Using
        End Using

        EDs.Princ($"ETABS: Đã quét {columns.Count} cột", "")
        Return columns
    End Function

    Public Function TongHopDSDam(Optional ids As List(Of ObjectId) = Nothing) As List(Of vallavan.Mat_Bang_Dam.BeamInfor)

        Dim ed = Curs.Editor
        ' Both Nothing and an empty list fall through to the interactive selection below, so
        ' callers cannot ask for "no beams".
        If ids Is Nothing Then ids = New List(Of ObjectId)
        If ids.Count = 0 Then
            ' -3 and 1001 are the DXF group codes for XData start and registered application name,
            ' so this filters dimensions and lines tagged "MIVELIA.MBD.BEA".
            ids = vallavan.Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line", -3, 1001, "MIVELIA.MBD.BEA")
        End If

        If ids.Count = 0 Then Return New List(Of vallavan.Mat_Bang_Dam.BeamInfor)

        Dim beamList As New List(Of vallavan.Mat_Bang_Dam.BeamInfor)


        Using Curs.Document.LockDocument()

            Dim db As Database = Curs.Document.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                For Each objId As ObjectId In ids

                    Dim obj = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                    ' Entities without bounds, such as degenerate geometry, are skipped before any
                    ' beam data is read.
                    If obj Is Nothing OrElse Not obj.Bounds.HasValue Then Continue For

                    Dim dim1 = TryCast(obj, RotatedDimension)
                    Dim beamInfo As vallavan.Mat_Bang_Dam.BeamInfor

                    ' Only rotated dimensions yield beams; any other selected entity passes
                    ' through the loop without adding anything.
                    If dim1 IsNot Nothing Then
                        If dim1.Measurement < 1.0 Then Continue For

                        beamInfo = vallavan.Mat_Bang_Dam.BeamInfor.ReadFrom(dim1)
                        ' Both section sizes must exceed 1, e.g. B=220, H=500 is kept while B=0 is
                        ' dropped.
                        If beamInfo.B > 1 AndAlso beamInfo.H > 1 Then
                            beamList.Add(beamInfo)
                        End If
                    End If
                Next

                tr.Commit()

            End Using
        End Using

        EDs.Princ($"ETABS: Đã quét {beamList.Count} dầm", "")
        Return beamList

    End Function

    Public Function TongHopDSSan(Optional ids As List(Of ObjectId) = Nothing) As List(Of vallavan.Mat_Bang_Dam.FloorSumary)
        Dim ed As Editor = Curs.Editor
        Dim pSR As PromptSelectionResult = Nothing
        ' A supplied list, even an empty one, suppresses the prompt, unlike TongHopDSDam; an empty
        ' list simply yields an empty result.
        If ids Is Nothing Then
            pSR = ed.GetSelection(New SelectionFilter(New TypedValue() {
                New TypedValue(DxfCode.Start, "*POLYLINE"),
                New TypedValue(DxfCode.XDataStart),
                New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.CDS.FLO")}))

            If pSR.Status <> PromptStatus.OK Then
                Return New List(Of vallavan.Mat_Bang_Dam.FloorSumary)()
            End If
        End If

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim doorList As New List(Of vallavan.Mat_Bang_Dam.FloorSumary)


        Using Curs.Document.LockDocument()

            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim objIds As ObjectId() = If(ids Is Nothing, pSR.Value.GetObjectIds(), ids.ToArray())
                For Each objId As ObjectId In objIds


                    Dim crv = TryCast(trans.GetObject(objId, OpenMode.ForRead), Curve)
                    If crv Is Nothing Then Continue For

                    Dim FloorInfor As New vallavan.Mat_Bang_Dam.FloorInfor(crv)

                    ' A slab outline needs a name and at least three vertices to enclose an area,
                    ' so two-point or unnamed curves are skipped.
                    If String.IsNullOrEmpty(FloorInfor.Name) OrElse FloorInfor.Coordinates Is Nothing OrElse FloorInfor.Coordinates.Count < 3 Then Continue For

                    Dim doorInfor = New vallavan.Mat_Bang_Dam.FloorSumary()

                    doorInfor.Name = FloorInfor.Name
                    ' Clone gives a copy that is not database-resident, so the FloorSumary stays
                    ' usable after the transaction ends and the caller owns it.
                    doorInfor.Boundaries.Add(CType(crv.Clone(), Curve))
                    doorInfor.Thickness = FloorInfor.Thickness

                    doorList.Add(doorInfor)
                Next

                trans.Commit()
            End Using
        End Using


        Return doorList

    End Function

    ''' <summary>
    ''' Kết quả tổng hợp dầm và sàn
    ''' </summary>
    Public Class DSDamSanResult
        ''' <summary>
        ''' Both lists start empty, so a new result never holds Nothing until TongHopDSDamVaSan
        ''' assigns its own lists.
        ''' </summary>
        Public Property Beams As New List(Of vallavan.Mat_Bang_Dam.BeamInfor)
        Public Property Floors As New List(Of vallavan.Mat_Bang_Dam.FloorSumary)
    End Class

    ''' <summary>
    ''' Chọn đối tượng và tổng hợp danh sách dầm, sàn
    ''' </summary>
    Public Function TongHopDSDamVaSanInteractive(p0 As Point3d) As DSDamSanResult
        Dim ed As Editor = Curs.Editor
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = vbLf & "Quét chọn toàn bộ mặt bằng dầm và ranh giới sàn: "
        ' The selection has no filter; classification into beams, outlines, floors and columns
        ' happens later in TongHopDSDamVaSan.
        Dim pss As PromptSelectionResult = ed.GetSelection(pso)

        If pss.Status = PromptStatus.OK Then
            Dim ids As List(Of ObjectId) = pss.Value.GetObjectIds().ToList()
            Return TongHopDSDamVaSan(ids, p0)
        End If

        ' A cancelled prompt returns Nothing rather than an empty result, so callers must test for
        ' it.
        Return Nothing
    End Function


    ''' <summary>
    ''' Tổng hợp danh sách dầm và sàn, dời tọa độ về gốc p0
    ''' </summary>
    Public Function TongHopDSDamVaSan(idsList As List(Of ObjectId), p0 As Point3d) As DSDamSanResult


        Dim db = HostApplicationServices.WorkingDatabase
        ' This editor is used for the drawing-wide SelectAll scans below, which ignore the user's
        ' selection.
        Dim mainEd = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim data As New DSDamSanResult

        Dim beamsList As New List(Of vallavan.Mat_Bang_Dam.BeamInfor)()
        ' Thu thập các PLine/Curve có ai = "MIVELIA.MBD.BEA.MIA"

        Dim plineWalls As New List(Of Curve)()
        ' Various collections for Plan
        Dim floorIds As New List(Of ObjectId)()
        Dim columnVcIds As New List(Of ObjectId)()
        Dim columIds As New List(Of ObjectId)()

        Using doc = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            ' Thu thập dữ liệu
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' First pass: sort the given entities into beams (dimensions) and outline, floor
                ' or column curves by their XData tags.
                For Each objId As ObjectId In idsList

                    Dim obj = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                    If obj Is Nothing Then Continue For

                    Dim dim1 = TryCast(obj, RotatedDimension)
                    Dim polyline = TryCast(obj, Curve)

                    Dim beamInfo As vallavan.Mat_Bang_Dam.BeamInfor

                    ' A rotated dimension is taken as a beam here only if its measurement exceeds
                    ' 1; other dimensions fall through to the curve branch.
                    If dim1 IsNot Nothing AndAlso dim1.Measurement > 1.0 Then
                        ' Đây là một Dimension dầm
                        beamInfo = vallavan.Mat_Bang_Dam.BeamInfor.ReadFrom(dim1)
                        ' The beam's curve must also be longer than 10 units, e.g. an 8-unit stub
                        ' is dropped even with valid B and H.
                        If beamInfo.B > 1 AndAlso beamInfo.H > 1 AndAlso beamInfo.Curve IsNot Nothing AndAlso vallavan.Mat_Bang_Dam.Curves.Length(beamInfo.Curve) > 10 Then
                            beamsList.Add(beamInfo)
                        End If
                    ElseIf polyline IsNot Nothing Then
                        ' Đây là một Polyline cột hoặc ranh giới sàn
                        If polyline.GetXDataForApplication("MIVELIA.MBD.BEA.MIA") IsNot Nothing Then
                            ' These are database-resident curves opened in this transaction, so
                            ' the region built from them below must be made before the transaction
                            ' ends.
                            plineWalls.Add(polyline)
                        End If
                        If polyline.GetXDataForApplication("MIVELIA.MBD.LT") IsNot Nothing Then
                            floorIds.Add(objId)
                        End If
                        If polyline.GetXDataForApplication("MIVELIA.MBD.ST") IsNot Nothing Then
                            columIds.Add(objId)
                        End If
                    End If
                Next

                ' Get all line on layer LA.BT

                Dim layer As String = "LA.BT"

                Try
                    ' The layer name comes from the setup module; if that call throws, the default
                    ' "LA.BT" stays.
                    layer = mdl_setup_sxcad.LA_BT()
                Catch
                End Try

                Dim ftlacot = New SelectionFilter(New TypedValue() {
                   New TypedValue(DxfCode.Start, "*LINE"),
                    New TypedValue(DxfCode.LayerName, layer)
                    })

                ' SelectAll scans the whole drawing, so these ids can include entities outside
                ' idsList.
                Dim pSR As PromptSelectionResult = mainEd.SelectAll(ftlacot)
                If pSR.Status = PromptStatus.OK Then
                    columnVcIds.AddRange(pSR.Value.GetObjectIds().Cast(Of ObjectId)())
                End If

                ftlacot = New SelectionFilter(New TypedValue() {
                   New TypedValue(DxfCode.Start, "*LINE"),
                    New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.MBD.LT")
                    })
                pSR = mainEd.SelectAll(ftlacot)
                If pSR.Status = PromptStatus.OK Then
                    ' When the scan finds tagged lines, this replaces rather than extends the
                    ' floor ids gathered from the selection; when it finds none, the earlier ids
                    ' remain.
                    floorIds = pSR.Value.GetObjectIds().ToList()
                End If

                ftlacot = New SelectionFilter(New TypedValue() {
                   New TypedValue(DxfCode.Start, "*LINE"),
                    New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.MBD.ST")
                    })
                pSR = mainEd.SelectAll(ftlacot)
                If pSR.Status = PromptStatus.OK Then
                    ' The same replace-or-keep rule applies to the column ids.
                    columIds = pSR.Value.GetObjectIds().ToList()
                End If

                Dim floorSumaries As New List(Of vallavan.Mat_Bang_Dam.FloorSumary)()

                If plineWalls.Count > 0 Then
                    ' CreateFromCurves returns new, non-database Region objects built from the
                    ' closed loops formed by the tagged curves.
                    Dim floorRegion = Region.CreateFromCurves(vallavan.Mat_Bang_Dam.DBObjectCollections.ToCollection(Of Curve)(plineWalls))
                    Dim regions = floorRegion.OfType(Of Region).ToList()
                    Dim mainFloor As Curve = Nothing
                    ' tempObjs tracks every temporary object made below so they can all be
                    ' disposed once the summaries have their own clones.
                    Dim tempObjs As New List(Of DBObject)(floorRegion.OfType(Of DBObject)())

                    If regions.Count > 0 Then
                        ' Sorting ascending by area makes the last region the largest, which is
                        ' taken as the building outline.
                        regions = regions.OrderBy(Function(x) x.Area).ToList()
                        Dim lastRegion As Region = regions.LastOrDefault()
                        ' An outline of area 10 or less is ignored, leaving mainFloor as Nothing
                        ' and producing no slabs.
                        If lastRegion.Area > 10 Then
                            Dim exploded = vallavan.Mat_Bang_Dam.Curves.Explode(lastRegion)
                            ' The exploded edges and the TryCombine result (tolerance 0.01) are
                            ' both temporaries; the largest-area curve in that result becomes the
                            ' outline.
                            Dim x10 = vallavan.Mat_Bang_Dam.Curves.TryCombine(exploded, False, 0.01)
                            tempObjs.AddRange(exploded.OfType(Of DBObject)())
                            tempObjs.AddRange(x10.OfType(Of DBObject)())
                            If x10.Count > 0 Then
                                ' Negating the area sorts largest first; only a curve with area
                                ' above 1 qualifies, otherwise mainFloor stays Nothing.
                                mainFloor = x10.OfType(Of Curve)().OrderBy(Function(x) -x.Area).FirstOrDefault(Function(x) x.Area > 1)
                            End If

                        End If
                    End If

                    If mainFloor IsNot Nothing Then
                        ' Tạo Plan cần nguồn từ ranh giới nhà
                        Dim sePlan = vallavan.Mat_Bang_Dam.MBSve3D.GetPlan(mainFloor, columIds, columnVcIds, floorIds, New List(Of ObjectId))
                        If sePlan IsNot Nothing Then
                            ' The default thickness is 120 unless the first beam's Thick is at
                            ' least 10, e.g. Thick=150 gives 150 and Thick=0 keeps 120.
                            Dim FThick = 120.0

                            If beamsList.Count > 0 AndAlso beamsList.FirstOrDefault().Thick >= 10 Then FThick = beamsList.FirstOrDefault().Thick

                            If sePlan.EdgeBoundaries IsNot Nothing Then
                                For i As Integer = 0 To sePlan.EdgeBoundaries.Count - 1
                                    Dim boundary = sePlan.EdgeBoundaries(i)
                                    ' Tạo FloorSumary mới
                                    Dim floorSumary As New vallavan.Mat_Bang_Dam.FloorSumary()
                                    ' Names run F1, F2, … from the current count, so they stay
                                    ' unique within this result.
                                    floorSumary.Name = $"F{floorSumaries.Count + 1}"
                                    floorSumary.Thickness = FThick
                                    floorSumary.Boundaries.Add(CType(boundary.Clone(), Curve))
                                    floorSumaries.Add(floorSumary)
                                Next
                            End If

                            If sePlan.LowerFloors IsNot Nothing Then
                                For i As Integer = 0 To sePlan.LowerFloors.Count - 1


                                    ' Tạo FloorSumary mới
                                    Dim lowerFloor As Curve = sePlan.LowerFloors(i)
                                    Dim maxH As Double = 0

                                    ' This picks beams whose start point lies within their own
                                    ' width B of the lower slab's curve.
                                    Dim lowerFloorBeams = From x In beamsList Where x.Curve IsNot Nothing AndAlso vallavan.Mat_Bang_Dam.TimGiaoCat.MinDist(x.Curve.StartPoint, lowerFloor, False) < x.B

                                    ' This is the smallest beam depth less the slab thickness,
                                    ' e.g. beam depths 500 and 600 with FThick=120 give 380.
                                    If lowerFloorBeams.Any() Then maxH = lowerFloorBeams.Min(Function(x) x.H) - FThick

                                    Dim floorSumary As New vallavan.Mat_Bang_Dam.FloorSumary()
                                    ' Lower-slab numbering continues from the F slabs, e.g. after
                                    ' F1–F3 the first lower slab is LFS4.
                                    floorSumary.Name = $"LFS{floorSumaries.Count + 1}"
                                    floorSumary.Thickness = FThick
                                    floorSumary.Boundaries.Add(CType(lowerFloor.Clone(), Curve))
                                    floorSumaries.Add(floorSumary)

                                Next
                            End If


                        End If

                    End If
                    ' Distinct ensures no object is disposed twice; the summaries hold clones, so
                    ' disposing these temporaries does not affect them.
                    For Each o In tempObjs.Distinct()
                        o.Dispose()
                    Next
                End If

                data.Floors = floorSumaries

                ' The shift is in XY only, e.g. with p0=(1000,2000,50) a point (1500,2500,0) moves
                ' to (500,500,0) and Z is unchanged.
                Dim wtr As Matrix3d = Matrix3d.Displacement(New Vector3d(-p0.X, -p0.Y, 0))

                ' Transform the beams coordinate
                For Each it In beamsList
                    ' Point3d is a value type and TransformBy returns a new point, so the
                    ' properties must be reassigned.
                    it.P01 = it.P01.TransformBy(wtr)
                    it.P02 = it.P02.TransformBy(wtr)
                    If it.Curve IsNot Nothing Then
                        ' Curve.TransformBy changes the curve itself rather than returning a copy.
                        it.Curve.TransformBy(wtr)
                    End If
                Next


                ' Transform the floor boundaries coordinate
                For Each floorSumary In floorSumaries

                    ' Slab boundaries are the clones made above, so shifting them in place leaves
                    ' the drawing untouched.
                    For x = 0 To floorSumary.Boundaries.Count - 1
                        ' Transform the boundary curves
                        floorSumary.Boundaries(x).TransformBy(wtr)

                    Next

                Next


                data.Beams = beamsList

                tr.Commit()
            End Using


        End Using

        ' When no outline curves were tagged, Floors is an empty list, while Beams still holds the
        ' shifted beams.
        Return data

    End Function

    ''' <summary>
    ''' Quét và tổng hợp danh sách Vách BTCT từ PolyLine (đã gán Xdata vallaVan.MBT.BEA)
    ''' </summary>
    ''' <returns>List của WallInfor</returns>
    Public Function TongHopDSVach() As List(Of WallInfor)
        Dim ed As Editor = Curs.Editor
        Dim list As New List(Of WallInfor)()

        Try
            ' Lines, polylines and dimensions tagged "vallaVan.MBT.BEA" are all accepted; the wall
            ' data is read from whichever type matched.
            Dim pSR As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {
                New TypedValue(DxfCode.Start, "*POLYLINE,*LINE,DIMENSION"),
                New TypedValue(DxfCode.XDataStart),
                New TypedValue(DxfCode.ExtendedDataRegAppName, "vallaVan.MBT.BEA")}))

            If pSR.Status = PromptStatus.OK Then
                Dim db As Database = HostApplicationServices.WorkingDatabase
                Using Curs.Document.LockDocument()
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For Each objId As SelectedObject In pSR.Value
                            Dim crv = TryCast(tr.GetObject(objId.ObjectId, OpenMode.ForRead), Entity)
                            If crv Is Nothing Then Continue For
                            Dim rt = TryCast(crv, RotatedDimension)
                            Dim cv = TryCast(crv, Curve)

                            Dim p As WallInfor = Nothing
                            ' Rotated dimensions are tested first; other entities are read as
                            ' curves, and anything else leaves p as Nothing.
                            If rt IsNot Nothing Then
                                p = WallInfor.ReadFrom(rt)
                            ElseIf cv IsNot Nothing Then
                                p = WallInfor.ReadFrom(cv)
                            End If

                            If p IsNot Nothing Then
                                ' Chỉ lấy Vách BTCT (B >= 150mm)
                                Dim checkB = If(p.B < 1.0, p.B * 1000.0, p.B)
                                If checkB >= 150 Then
                                    list.Add(p)
                                End If
                            End If
                        Next
                        tr.Commit()
                    End Using
                End Using
            End If
        Catch ex As System.Exception
            EDs.Princ("ETABS TongHopDSVach error: " & ex.Message, "")
        End Try

        EDs.Princ($"ETABS: Đã quét {list.Count} vách BTCT", "")
        Return list
    End Function

    ''' <summary>
    ''' Quét và tổng hợp danh sách Tường xây từ PolyLine (đã gán Xdata vallaVan.MBT.BEA)
    ''' </summary>
    ''' <returns>List của WallInfor</returns>
    Public Function TongHopDSTuong(ByRef outSegments As List(Of vallavan.Mat_Bang_Dam.ItemSegment)) As List(Of WallInfor)
        Dim ed As Editor = Curs.Editor
        Dim list As New List(Of WallInfor)()
        ' The out list is assigned before the Try, so it is never Nothing at the summary print,
        ' even after a cancel or an error.
        outSegments = New List(Of vallavan.Mat_Bang_Dam.ItemSegment)()

        Try
            Dim pSR As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {
                New TypedValue(DxfCode.Start, "*POLYLINE,*LINE,DIMENSION"),
                New TypedValue(DxfCode.XDataStart),
                New TypedValue(DxfCode.ExtendedDataRegAppName, "vallaVan.MBT.BEA")}))

            If pSR.Status = PromptStatus.OK Then
                Dim db As Database = HostApplicationServices.WorkingDatabase
                Dim wallIds = pSR.Value.GetObjectIds().ToList()

                ' 1. Tổng hợp list.ItemSegment (norlazo gồm tường, cửa và lỗ rỗng)
                outSegments = vallavan.Mat_Bang_Tuong.TongHopTuongs.TongHopItemsegmentSimple(True, Nothing)
                If outSegments Is Nothing Then outSegments = New List(Of vallavan.Mat_Bang_Dam.ItemSegment)()

                ' 2. Tổng hợp WallInfor danh sách
                Using Curs.Document.LockDocument()
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For Each objId As ObjectId In wallIds
                            Dim crv = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                            If crv Is Nothing Then Continue For
                            Dim rt = TryCast(crv, RotatedDimension)
                            Dim cv = TryCast(crv, Curve)

                            Dim p As WallInfor = Nothing
                            If rt IsNot Nothing Then
                                p = WallInfor.ReadFrom(rt)
                            ElseIf cv IsNot Nothing Then
                                p = WallInfor.ReadFrom(cv)
                            End If

                            ' Unlike TongHopDSVach there is no width threshold, so every wall read
                            ' from the selection is kept.
                            If p IsNot Nothing Then
                                list.Add(p)
                            End If
                        Next
                        tr.Commit()
                    End Using
                End Using
            End If
        Catch ex As System.Exception
            EDs.Princ("ETABS TongHopDSTuong error: " & ex.Message, "")
        End Try

        EDs.Princ($"ETABS: Đã quét {list.Count} tường xây, {outSegments.Count} cửa/lỗ", "")
        Return list
    End Function

    ''' <summary>
    ''' Quét và tổng hợp lưới trục
    ''' </summary>
    ''' <returns>List của GridInfor</returns>
    Public Function TongHopLuoiTruc() As List(Of Mat_Bang_Dam.GridInfor)
        Try
            ' Any failure while reading grids yields an empty list after the error is printed.
            Dim grids = Mat_Bang_Dam.GridInfor.GetGrids()
            EDs.Princ($"ETABS: Đã quét {grids.Count} lưới trục", "")
            Return grids
        Catch ex As System.Exception
            EDs.Princ("ETABS TongHopLuoiTruc error: " & ex.Message, "")
            Return New List(Of Mat_Bang_Dam.GridInfor)()
        End Try
    End Function

    ''' <summary>
    ''' Lệnh tương tác với AutoCAD để chọn gốc tọa độ
    ''' </summary>
    ''' <returns>Point3d của gốc tọa độ được chọn</returns>
    Public Function ChonGocToaDo() As Point3d
        Dim ed As Editor = Curs.Editor
        Dim opt = New PromptPointOptions(vbCrLf & "Chọn gốc tọa độ (Origin): ")
        Dim res = ed.GetPoint(opt)

        If res.Status = PromptStatus.OK Then
            Return res.Value
        End If

        ' A cancelled prompt returns the WCS origin, which callers cannot tell apart from a picked
        ' point at (0,0,0).
        Return Point3d.Origin
    End Function
End Module
End Namespace
