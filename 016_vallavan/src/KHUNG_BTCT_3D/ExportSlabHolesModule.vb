' Draws closed outlines into the given block table record, inside the given transaction, for two
' kinds of area in one story: slab holes and slab offset regions, each shrunk to the faces of the
' beams around it. DrawSlabHoles and DrawSlabLows each pick a path. A grid with any GridLines goes
' to an oblique routine that walks the cell polygons and matches absolute-position beams by
' endpoint. Otherwise adjacent axis pairs are walked, all four boundary beams are required, and
' each cell is drawn either as a rectangle or, when sub-cells exist, as one polygon per sub-cell.
' All four offset routines share the same method of building each new vertex by intersecting two
' shifted edge lines.
Imports Acad = Autodesk.AutoCAD.DatabaseServices
Imports AcadGe = Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace KHUNG_BTCT_3D
''' <summary>
''' Straight grids are drawn cell by cell from AxesX and AxesY, while grids with GridLines are drawn
''' from the cell polygons. Holes are tagged MIVELIA.MBD.LT at ByLayer color, and offset outlines
''' are tagged MIVELIA.MBD.ST at color 13.
''' </summary>
Module ExportSlabHolesModule

    ''' <summary>
    ''' Draw slab holes (outline + diagonal) for a story.
    ''' - Grid-aligned cells: only drawn if ALL 4 bounding beams are found
    '''   and no active slab with thickness lies in the cell.
    ''' - Subdivided cells: drawn per sub-cell, skipping active sub-cells with thickness.
    ''' </summary>
    Public Sub DrawSlabHoles(storyId As String, slabs As SlabCellCollection,
                              members As MemberCollection, grid As GridSystem,
                              origin As AcadGe.Point3d, tr As Acad.Transaction,
                              btr As Acad.BlockTableRecord)
        ' Oblique grid: use the polygon-based algorithm
        If grid.GridLines.Count > 0 Then
            ' Any GridLines at all sends the whole story down the polygon path. The Return keeps
            ' the axis loops below from drawing the same holes a second time.
            DrawSlabHolesOblique(storyId, slabs, members, origin, tr, btr)
            Return
        End If
        ' Each iteration takes one pair of adjacent axes in each direction. For example, 4 X axes
        ' and 3 Y axes give 3 × 2 = 6 cells, and a grid with fewer than two axes in either
        ' direction draws nothing.
        For ix = 0 To grid.AxesX.Count - 2
            For iy = 0 To grid.AxesY.Count - 2
                Dim axL = grid.AxesX(ix)
                Dim axR = grid.AxesX(ix + 1)
                Dim ayB = grid.AxesY(iy)
                Dim ayT = grid.AxesY(iy + 1)

                ' beamBot and beamTop lie on the X axes axL and axR and span ayB to ayT. beamLft
                ' and beamRgt lie on the Y axes ayB and ayT and span axL to axR. FindBeam accepts
                ' either end order.
                Dim beamBot = FindBeam(members, storyId, axL.Id, ayB.Id, ayT.Id)
                Dim beamTop = FindBeam(members, storyId, axR.Id, ayB.Id, ayT.Id)
                Dim beamLft = FindBeam(members, storyId, ayB.Id, axL.Id, axR.Id)
                Dim beamRgt = FindBeam(members, storyId, ayT.Id, axL.Id, axR.Id)

                ' If any one of the four beams is missing, the cell is skipped entirely, including
                ' any sub-cells it may have.
                If beamBot Is Nothing OrElse beamTop Is Nothing OrElse
                   beamLft Is Nothing OrElse beamRgt Is Nothing Then Continue For

                ' Check if cell was subdivided -- draw per sub-cell
                Dim cellPrefix = "SL_" & storyId & "_" & axL.Id & "_" & ayB.Id
                ' The trailing underscore makes only longer ids match. With story "S1" and axes
                ' "1" and "A", the prefix is "SL_S1_1_A_", which matches "SL_S1_1_A_2" but not
                ' "SL_S1_1_A" itself.
                Dim subCells = slabs.Cells.
                    Where(Function(c) c.StoryId = storyId AndAlso c.Id.StartsWith(cellPrefix & "_")).ToList()

                If subCells.Count > 0 Then
                    ' Subdivided cell: draw boundary-conformed hole per sub-cell
                    For Each sc In subCells
                        If sc.IsActive AndAlso sc.Thickness > 0 Then Continue For ' skip active, they cover beam area
                        If sc.PolyX.Count < 3 Then Continue For
                        DrawSubdividedCellHole(sc, members, grid, storyId, origin, tr, btr)
                    Next
                Else
                    ' The cell is matched only by its lower axis ids, AxisX1Id and AxisY1Id. An
                    ' active cell with positive thickness here means the slab covers the area, so
                    ' no hole is drawn.
                    Dim hasActiveCell = slabs.Cells.Any(Function(c) c.StoryId = storyId AndAlso c.IsActive AndAlso c.Thickness > 0 AndAlso c.AxisX1Id = axL.Id AndAlso c.AxisY1Id = ayB.Id)
                    If hasActiveCell Then Continue For
                    ' Extract beam rectangle (hole area)
                    Dim hX1 = ayB.Coordinate + BeamB2(beamLft)
                    Dim hY1 = ayT.Coordinate - BeamB1(beamRgt)
                    Dim hX2 = axL.Coordinate + BeamB2(beamBot)
                    Dim hY2 = axR.Coordinate - BeamB1(beamTop)
                    ' Beams wide enough to meet or overlap leave no positive-size rectangle, so
                    ' nothing is drawn.
                    If hY1 <= hX1 OrElse hY2 <= hX2 Then Continue For

                    ' The Y-axis value is passed first and the X-axis value second. The sub-cell
                    ' routines pass PolyY and PolyX to ToAcad in the same order.
                    Dim hP1 = ExportHelper.ToAcad(hX1, hX2, origin)
                    Dim hP2 = ExportHelper.ToAcad(hY1, hY2, origin)
                    Dim poly = [Mat_Bang_Dam].Curves.FromExtents2Closed(hP1, hP2)
                    SetLayer(poly, LA_BT()) : poly.ColorIndex = 256
                    ' Only the outline carries the MIVELIA.MBD.LT tag; the diagonal on layer MC
                    ' gets none. ColorIndex 256 is ByLayer.
                    Xdatas.AddXdata(poly, "MIVELIA.MBD.LT", "MIVELIA.MBD.LT")
                    ' The entity is appended to the block record first and then registered with
                    ' the transaction. This lets the transaction commit or discard it together
                    ' with everything else drawn here.
                    btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)
                    ' Diagonal
                    Dim pMid = MidPointTo(hP1, hP2, 0.5)
                    ' The point from MidPointTo is shifted by minus a quarter of the X extent and
                    ' plus a quarter of the Y extent, which bends the three-vertex line. For a 100
                    ' by 200 extent, the shift is (-25, +50).
                    pMid = [Mat_Bang_Dam].Point3dExtensions.Move(pMid, -0.25 * (hP2.X - hP1.X), 0.25 * (hP2.Y - hP1.Y), 0)
                    Dim pLine = [Mat_Bang_Dam].Curves.FromVertexs({hP1, pMid, hP2})
                    SetLayer(pLine, LA_MC()) : pLine.ColorIndex = 256
                    btr.AppendEntity(pLine) : tr.AddNewlyCreatedDBObject(pLine, True)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draw slab holes for an oblique grid: each 4-vertex cell whose 4 edges
    ''' all carry a beam is offset to the beam faces and drawn with a diagonal.
    ''' </summary>
    Private Sub DrawSlabHolesOblique(storyId As String, slabs As SlabCellCollection,
                                      members As MemberCollection,
                                      origin As AcadGe.Point3d, tr As Acad.Transaction,
                                      btr As Acad.BlockTableRecord)
        ' Every cell of the story is considered on its own. On this path there is no grouping by
        ' axes and no sub-cell lookup.
        For Each cell In slabs.Cells
            If cell.StoryId <> storyId Then Continue For
            If cell.IsActive AndAlso cell.Thickness > 0 Then Continue For
            ' Only the first four vertices are used. Cells with more vertices are still drawn, but
            ' only as the quadrilateral formed by vertices 0 to 3.
            If cell.PolyX.Count < 4 Then Continue For

            ' The edges searched are S = vertex 0 to 1, N = 3 to 2, W = 0 to 3 and E = 1 to 2.
            ' FindBeamObl matches either direction, so the order of the ends does not affect which
            ' beam is found.
            Dim beamS = FindBeamObl(members, storyId, cell.PolyX(0), cell.PolyY(0), cell.PolyX(1), cell.PolyY(1))
            Dim beamN = FindBeamObl(members, storyId, cell.PolyX(3), cell.PolyY(3), cell.PolyX(2), cell.PolyY(2))
            Dim beamW = FindBeamObl(members, storyId, cell.PolyX(0), cell.PolyY(0), cell.PolyX(3), cell.PolyY(3))
            Dim beamE = FindBeamObl(members, storyId, cell.PolyX(1), cell.PolyY(1), cell.PolyX(2), cell.PolyY(2))

            If beamS Is Nothing OrElse beamN Is Nothing OrElse
               beamW Is Nothing OrElse beamE Is Nothing Then Continue For

            ' ToAcadObl takes the X value first, unlike the ToAcad calls in this module, which
            ' pass the Y value first.
            Dim pts As AcadGe.Point3d() = {
                ExportHelper.ToAcadObl(cell.PolyX(0), cell.PolyY(0), origin),
                ExportHelper.ToAcadObl(cell.PolyX(1), cell.PolyY(1), origin),
                ExportHelper.ToAcadObl(cell.PolyX(2), cell.PolyY(2), origin),
                ExportHelper.ToAcadObl(cell.PolyX(3), cell.PolyY(3), origin)}
            ' offs(i) is the shift for the edge from pts(i) to pts(i+1). Edge 0 is S, 1 is E, 2 is
            ' N (walked from 2 to 3) and 3 is W (walked from 3 to 0). S and W use the B2 part of
            ' the width, while E and N use the B1 part.
            Dim offs As Double() = {BeamB2Obl(beamS), BeamB1Obl(beamE), BeamB1Obl(beamN), BeamB2Obl(beamW)}

            Dim offPts(3) As AcadGe.Point3d
            Dim allOK = True
            For i = 0 To 3
                ' Each pass fills vertex nextI, where shifted edge i meets shifted edge i+1. The
                ' pass with i = 3 fills vertex 0, so after four passes all of offPts is set.
                Dim nextI = (i + 1) Mod 4
                Dim nextI2 = (i + 2) Mod 4

                Dim eCur = (pts(nextI) - pts(i)).GetNormal()
                ' (-y, x) is the left-hand normal of the edge direction. A positive offset moves
                ' the edge line to the left when travelling from pts(i) to pts(i+1).
                Dim nCur = New AcadGe.Vector3d(-eCur.Y, eCur.X, 0)
                Dim beamPtCur = New AcadGe.Point3d(
                    pts(i).X + nCur.X * offs(i),
                    pts(i).Y + nCur.Y * offs(i), 0)

                Dim eNext = (pts(nextI2) - pts(nextI)).GetNormal()
                Dim nNext = New AcadGe.Vector3d(-eNext.Y, eNext.X, 0)
                Dim beamPtNext = New AcadGe.Point3d(
                    pts(nextI).X + nNext.X * offs(nextI),
                    pts(nextI).Y + nNext.Y * offs(nextI), 0)

                ' Intersect
                Dim cross = eCur.X * (-eNext.Y) + eCur.Y * eNext.X
                ' cross is the negated 2D cross product of two unit directions, which is the sine
                ' of the turn angle with its sign flipped. Below 0.0001, the edges count as
                ' collinear and no intersection is computed.
                If Math.Abs(cross) < 0.0001 Then
                    offPts(nextI) = beamPtCur
                Else
                    ' Solving beamPtCur + t·eCur = beamPtNext + s·eNext for t gives t = (d ×
                    ' eNext) / (eCur × eNext), where d = beamPtNext − beamPtCur. The sign flips in
                    ' both terms cancel out.
                    Dim t = ((beamPtNext.X - beamPtCur.X) * (-eNext.Y) +
                             (beamPtNext.Y - beamPtCur.Y) * eNext.X) / cross
                    offPts(nextI) = New AcadGe.Point3d(beamPtCur.X + t * eCur.X, beamPtCur.Y + t * eCur.Y, 0)
                End If

                ' A NaN vertex abandons the whole cell, so no partial outline is ever appended.
                ' Only the X coordinate is checked.
                If Double.IsNaN(offPts(nextI).X) Then
                    allOK = False : Exit For
                End If
            Next

            If Not allOK Then Continue For

            ' The four vertices are added with zero bulge and zero widths, giving straight
            ' segments. Closed adds the segment from vertex 3 back to vertex 0.
            Dim poly = New Acad.Polyline(4)
            For i = 0 To 3
                poly.AddVertexAt(i, New AcadGe.Point2d(offPts(i).X, offPts(i).Y), 0, 0, 0)
            Next
            poly.Closed = True
            SetLayer(poly, LA_BT()) : poly.ColorIndex = 256
            Xdatas.AddXdata(poly, "MIVELIA.MBD.LT", "MIVELIA.MBD.LT")
            btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)

            ' Diagonal
            Dim pMid = MidPointTo(offPts(0), offPts(2), 0.5)
            ' The diagonal runs from offset vertex 0 to offset vertex 2 and is bent in the same
            ' way as the rectangular case.
            pMid = [Mat_Bang_Dam].Point3dExtensions.Move(pMid, -0.25 * (offPts(2).X - offPts(0).X), 0.25 * (offPts(2).Y - offPts(0).Y), 0)
            Dim pLine = [Mat_Bang_Dam].Curves.FromVertexs({offPts(0), pMid, offPts(2)})
            SetLayer(pLine, LA_MC()) : pLine.ColorIndex = 256
            btr.AppendEntity(pLine) : tr.AddNewlyCreatedDBObject(pLine, True)
        Next
    End Sub

    ''' <summary>Finds an absolute-position beam whose ends match the given edge (either direction) within 50.</summary>
    Private Function FindBeamObl(members As MemberCollection, storyId As String,
                                 mx1 As Double, my1 As Double, mx2 As Double, my2 As Double) As Member
        ' All four coordinates must lie within 50 units of the edge ends, in one orientation or
        ' the other. For example, a beam at (0,0)-(6000,0) matches the edge (30,-20)-(5990,10) but
        ' not (0,60)-(6000,0). The first match in collection order wins.
        Return members.Members.FirstOrDefault(
            Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                        m.StoryId = storyId AndAlso m.UseAbsolutePos AndAlso m.B >= 1 AndAlso
                        ((Math.Abs(m.PosX1 - mx1) < 50 AndAlso Math.Abs(m.PosY1 - my1) < 50 AndAlso
                          Math.Abs(m.PosX2 - mx2) < 50 AndAlso Math.Abs(m.PosY2 - my2) < 50) OrElse
                         (Math.Abs(m.PosX1 - mx2) < 50 AndAlso Math.Abs(m.PosY1 - my2) < 50 AndAlso
                          Math.Abs(m.PosX2 - mx1) < 50 AndAlso Math.Abs(m.PosY2 - my1) < 50)))
    End Function

    Private Function BeamB1Obl(m As Member) As Double
        ' If OffsetB1 is not positive, the beam is treated as centred. B = 300 gives B1 = 150,
        ' while OffsetB1 = 100 gives B1 = 100.
        Return If(m.OffsetB1 > 0, m.OffsetB1, m.B / 2)
    End Function

    Private Function BeamB2Obl(m As Member) As Double
        ' The remainder of the width, so B1 + B2 always equals B. B = 300 with OffsetB1 = 100
        ' gives B2 = 200.
        Return m.B - BeamB1Obl(m)
    End Function

    ''' <summary>Finds a grid beam on axis axPerpId spanning between axes axAId and axBId (either direction).</summary>
    Private Function FindBeam(members As MemberCollection, storyId As String,
                              axPerpId As String, axAId As String, axBId As String) As Member
        ' Beams are matched purely by axis ids, and UseAbsolutePos is not checked. The first
        ' active beam of the story with B of at least 1 is returned.
        Return members.Members.FirstOrDefault(
            Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                        m.StoryId = storyId AndAlso m.B >= 1 AndAlso m.AxisIdPerp = axPerpId AndAlso
                        ((m.AxisIdStart = axAId AndAlso m.AxisIdEnd = axBId) OrElse
                         (m.AxisIdStart = axBId AndAlso m.AxisIdEnd = axAId)))
    End Function

    Private Function BeamB1(m As Member) As Double
        ' Same formula as BeamB1Obl, used for the axis-based beams.
        Return If(m.OffsetB1 > 0, m.OffsetB1, m.B / 2)
    End Function

    Private Function BeamB2(m As Member) As Double
        ' Same formula as BeamB2Obl. B1 and B2 together always sum to B.
        Return m.B - BeamB1(m)
    End Function

    ''' <summary>
    ''' Draws the slab offset outline (XDATA MIVELIA.MBD.ST, color 13) for active cells
    ''' with thickness and a non-zero slab offset, bounded by all 4 beams.
    ''' Subdivided cells are drawn per sub-cell.
    ''' </summary>
    Friend Sub DrawSlabLows(storyId As String,
                            slabs As SlabCellCollection,
                            members As MemberCollection,
                            grid As GridSystem,
                            origin As AcadGe.Point3d,
                            tr As Acad.Transaction,
                            btr As Acad.BlockTableRecord)
        ' This uses the same GridLines test as the hole pass, so both passes always follow the
        ' same path for a given grid.
        If grid.GridLines.Count > 0 Then
            DrawSlabLowsOblique(storyId, slabs, members, origin, tr, btr)
            Return
        End If
        For ix = 0 To grid.AxesX.Count - 2
            For iy = 0 To grid.AxesY.Count - 2
                Dim axL = grid.AxesX(ix)
                Dim axR = grid.AxesX(ix + 1)
                Dim ayB = grid.AxesY(iy)
                Dim ayT = grid.AxesY(iy + 1)

                Dim beamBot = FindBeam(members, storyId, axL.Id, ayB.Id, ayT.Id)
                Dim beamTop = FindBeam(members, storyId, axR.Id, ayB.Id, ayT.Id)
                Dim beamLft = FindBeam(members, storyId, ayB.Id, axL.Id, axR.Id)
                Dim beamRgt = FindBeam(members, storyId, ayT.Id, axL.Id, axR.Id)

                If beamBot Is Nothing OrElse beamTop Is Nothing OrElse
                   beamLft Is Nothing OrElse beamRgt Is Nothing Then Continue For

                ' Check if cell was subdivided -> draw per sub-cell
                Dim cellPrefix = "SL_" & storyId & "_" & axL.Id & "_" & ayB.Id
                Dim subCells = slabs.Cells.
                    Where(Function(c) c.StoryId = storyId AndAlso c.Id.StartsWith(cellPrefix & "_")).ToList()

                If subCells.Count > 0 Then
                    For Each sc In subCells
                        ' Unlike the hole pass, any non-zero thickness qualifies here, including a
                        ' negative one, and a non-zero SlabOffset is also required.
                        If Not (sc.IsActive AndAlso sc.Thickness <> 0 AndAlso sc.SlabOffset <> 0) Then Continue For
                        If sc.PolyX.Count < 3 Then Continue For
                        DrawSubdividedCellLow(sc, members, grid, storyId, origin, tr, btr)
                    Next
                Else
                    ' tCell supplies the offset and thickness written to the xdata. If several
                    ' cells share these lower axis ids, the first in collection order is used.
                    Dim tCell = slabs.Cells.FirstOrDefault(
                    Function(c) c.StoryId = storyId AndAlso c.IsActive AndAlso c.Thickness > 0 AndAlso c.AxisX1Id = axL.Id AndAlso c.AxisY1Id = ayB.Id AndAlso c.SlabOffset <> 0)
                    If tCell Is Nothing Then Continue For

                    Dim hX1 = ayB.Coordinate + BeamB2(beamLft)
                    Dim hY1 = ayT.Coordinate - BeamB1(beamRgt)
                    Dim hX2 = axL.Coordinate + BeamB2(beamBot)
                    Dim hY2 = axR.Coordinate - BeamB1(beamTop)
                    ' Uses the same beam-face bounds and degenerate-rectangle guard as
                    ' DrawSlabHoles, so an offset outline coincides with where a hole would be
                    ' drawn.
                    If hY1 <= hX1 OrElse hY2 <= hX2 Then Continue For

                    Dim hP1 = ExportHelper.ToAcad(hX1, hX2, origin)
                    Dim hP2 = ExportHelper.ToAcad(hY1, hY2, origin)
                    Dim poly = [Mat_Bang_Dam].Curves.FromExtents2Closed(hP1, hP2)
                    SetLayer(poly, LA_BT()) : poly.ColorIndex = 13
                    ' The values are stored after the tag: SlabOffset first, then Thickness.
                    Xdatas.AddXdata(poly, "MIVELIA.MBD.ST", tCell.SlabOffset, tCell.Thickness)
                    btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the slab offset outline for an oblique grid: each active 4-vertex cell
    ''' with thickness and a non-zero slab offset whose 4 edges all carry a beam.
    ''' </summary>
    Private Sub DrawSlabLowsOblique(storyId As String, slabs As SlabCellCollection,
                                     members As MemberCollection,
                                     origin As AcadGe.Point3d, tr As Acad.Transaction,
                                     btr As Acad.BlockTableRecord)
        For Each cell In slabs.Cells
            If cell.StoryId <> storyId Then Continue For
            ' Skips inactive cells, zero-thickness cells and cells without a slab offset. A
            ' negative thickness is accepted.
            If Not (cell.IsActive AndAlso cell.Thickness <> 0) OrElse cell.SlabOffset = 0 Then Continue For
            If cell.PolyX.Count < 4 Then Continue For

            Dim beamS = FindBeamObl(members, storyId, cell.PolyX(0), cell.PolyY(0), cell.PolyX(1), cell.PolyY(1))
            Dim beamN = FindBeamObl(members, storyId, cell.PolyX(3), cell.PolyY(3), cell.PolyX(2), cell.PolyY(2))
            Dim beamW = FindBeamObl(members, storyId, cell.PolyX(0), cell.PolyY(0), cell.PolyX(3), cell.PolyY(3))
            Dim beamE = FindBeamObl(members, storyId, cell.PolyX(1), cell.PolyY(1), cell.PolyX(2), cell.PolyY(2))

            If beamS Is Nothing OrElse beamN Is Nothing OrElse
               beamW Is Nothing OrElse beamE Is Nothing Then Continue For

            Dim pts As AcadGe.Point3d() = {
                ExportHelper.ToAcadObl(cell.PolyX(0), cell.PolyY(0), origin),
                ExportHelper.ToAcadObl(cell.PolyX(1), cell.PolyY(1), origin),
                ExportHelper.ToAcadObl(cell.PolyX(2), cell.PolyY(2), origin),
                ExportHelper.ToAcadObl(cell.PolyX(3), cell.PolyY(3), origin)}
            ' Uses the same edge-to-offset mapping as DrawSlabHolesOblique, so both outlines sit
            ' on the same beam faces.
            Dim offs As Double() = {BeamB2Obl(beamS), BeamB1Obl(beamE), BeamB1Obl(beamN), BeamB2Obl(beamW)}

            Dim offPts(3) As AcadGe.Point3d
            Dim allOK = True
            For i = 0 To 3
                Dim nextI = (i + 1) Mod 4
                Dim nextI2 = (i + 2) Mod 4

                Dim eCur = (pts(nextI) - pts(i)).GetNormal()
                Dim eNext = (pts(nextI2) - pts(nextI)).GetNormal()
                Dim nCur = New AcadGe.Vector3d(-eCur.Y, eCur.X, 0)
                Dim nNext = New AcadGe.Vector3d(-eNext.Y, eNext.X, 0)
                Dim beamPtCur = New AcadGe.Point3d(
                    pts(i).X + nCur.X * offs(i),
                    pts(i).Y + nCur.Y * offs(i), 0)
                Dim beamPtNext = New AcadGe.Point3d(
                    pts(nextI).X + nNext.X * offs(nextI),
                    pts(nextI).Y + nNext.Y * offs(nextI), 0)

                ' Intersect
                Dim cross = eCur.X * (-eNext.Y) + eCur.Y * eNext.X
                If Math.Abs(cross) < 0.0001 Then
                    offPts(nextI) = beamPtCur
                Else
                    Dim t = ((beamPtNext.X - beamPtCur.X) * (-eNext.Y) +
                             (beamPtNext.Y - beamPtCur.Y) * eNext.X) / cross
                    offPts(nextI) = New AcadGe.Point3d(beamPtCur.X + t * eCur.X, beamPtCur.Y + t * eCur.Y, 0)
                End If

                If Double.IsNaN(offPts(nextI).X) Then
                    allOK = False : Exit For
                End If
            Next

            If Not allOK Then Continue For

            Dim poly = New Acad.Polyline(4)
            For i = 0 To 3
                poly.AddVertexAt(i, New AcadGe.Point2d(offPts(i).X, offPts(i).Y), 0, 0, 0)
            Next
            poly.Closed = True
            SetLayer(poly, LA_BT()) : poly.ColorIndex = 13
            ' The xdata values come from this cell, with SlabOffset first and then Thickness.
            Xdatas.AddXdata(poly, "MIVELIA.MBD.ST", cell.SlabOffset, cell.Thickness)
            btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)
        Next
    End Sub

    ''' <summary>
    ''' Draws the slab offset outline for a subdivided sub-cell, offset inward to the beam faces.
    ''' Layer BT, color 13, XDATA MIVELIA.MBD.ST, no diagonal.
    ''' </summary>
    Private Sub DrawSubdividedCellLow(cell As SlabCell,
                                       members As MemberCollection,
                                       grid As GridSystem,
                                       storyId As String,
                                       origin As AcadGe.Point3d,
                                       tr As Acad.Transaction,
                                       btr As Acad.BlockTableRecord)
        Dim nV = cell.PolyX.Count
        ' A polygon needs at least three vertices. The callers already check this, so this return
        ' only guards direct calls.
        If nV < 3 Then Return

        ' Step 1: Convert to ACAD coords
        Dim acadPts(nV - 1) As AcadGe.Point3d
        For i = 0 To nV - 1
            ' PolyY is passed first, as in the rectangular path, where Y-axis coordinates come
            ' first.
            acadPts(i) = ExportHelper.ToAcad(cell.PolyY(i), cell.PolyX(i), origin)
        Next

        ' Step 2: Find beam half-width B for each polygon edge
        Dim halfB(nV - 1) As Double
        For i = 0 To nV - 1
            Dim nextI = (i + 1) Mod nV
            Dim beamFound As Member = Nothing

            ' Two vertices whose PolyX values are within 1 unit of each other count as sharing an
            ' X. The PolyX test is tried first, so a near-zero-length edge takes this branch.
            If Math.Abs(cell.PolyX(i) - cell.PolyX(nextI)) < 1 Then
                ' Vertical edge (same X in Bocad) -> search horizontal beam
                Dim ax = grid.AxesX.OrderBy(Function(a) Math.Abs(a.Coordinate - cell.PolyX(i))).FirstOrDefault()
                If ax IsNot Nothing Then _
                        beamFound = members.Members.FirstOrDefault(
                        Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                                    m.StoryId = storyId AndAlso Not m.UseAbsolutePos AndAlso
                                    m.AxisIdPerp = ax.Id AndAlso m.B >= 1)
            ElseIf Math.Abs(cell.PolyY(i) - cell.PolyY(nextI)) < 1 Then
                ' Horizontal edge (same Y in Bocad) -> search vertical beam
                Dim ay = grid.AxesY.OrderBy(Function(a) Math.Abs(a.Coordinate - cell.PolyY(i))).FirstOrDefault()
                If ay IsNot Nothing Then _
                        beamFound = members.Members.FirstOrDefault(
                        Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                                    m.StoryId = storyId AndAlso Not m.UseAbsolutePos AndAlso
                                    m.AxisIdPerp = ay.Id AndAlso m.B >= 1)
            Else
                ' Oblique edge -> find abs beam by axis proximity
                Dim mx As Double = (cell.PolyX(i) + cell.PolyX(nextI)) / 2.0
                Dim my As Double = (cell.PolyY(i) + cell.PolyY(nextI)) / 2.0
                ' The edge midpoint is matched against absolute-position beams. BeamAxisContains
                ' measures distance to the infinite line through the beam, so a beam beyond the
                ' edge's ends can still match.
                beamFound = members.Members.FirstOrDefault(
            Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                        m.StoryId = storyId AndAlso m.UseAbsolutePos AndAlso m.B >= 1 AndAlso
                        BeamAxisContains(m, mx, my, 50.0))
            End If

            ' Only half the width is used here; OffsetB1 is ignored. With no beam found, the shift
            ' is 0 and that edge stays on the cell boundary.
            halfB(i) = If(beamFound IsNot Nothing, beamFound.B / 2.0, 0.0)
        Next

        ' Step 3: Offset polygon inward by B/2
        Dim offPts(nV - 1) As AcadGe.Point3d
        Dim allOK = True
        For i = 0 To nV - 1
            Dim nextI2 = (i + 1) Mod nV
            Dim nextI3 = (i + 2) Mod nV

            ' Here the normal is the right-hand one, (y, -x), the opposite of the left-hand normal
            ' used in the oblique routines.
            Dim eCur = (acadPts(nextI2) - acadPts(i)).GetNormal()
            Dim eNext = (acadPts(nextI3) - acadPts(nextI2)).GetNormal()

            ' Inward normals
            Dim nCur = New AcadGe.Vector3d(eCur.Y, -eCur.X, 0)
            Dim nNext = New AcadGe.Vector3d(eNext.Y, -eNext.X, 0)

            ' Beam-face line points
            Dim beamPtCur = New AcadGe.Point3d(
                acadPts(i).X + nCur.X * halfB(i),
                acadPts(i).Y + nCur.Y * halfB(i), 0)
            Dim beamPtNext = New AcadGe.Point3d(
                acadPts(nextI2).X + nNext.X * halfB(nextI2),
                acadPts(nextI2).Y + nNext.Y * halfB(nextI2), 0)

            ' Intersect
            Dim cross = eCur.X * (-eNext.Y) + eCur.Y * eNext.X
            ' For parallel edges, the vertex is taken as the shifted start of the current edge
            ' rather than an intersection.
            If Math.Abs(cross) < 0.0001 Then
                offPts(nextI2) = beamPtCur
            Else
                Dim t = ((beamPtNext.X - beamPtCur.X) * (-eNext.Y) +
                         (beamPtNext.Y - beamPtCur.Y) * eNext.X) / cross
                offPts(nextI2) = New AcadGe.Point3d(beamPtCur.X + t * eCur.X, beamPtCur.Y + t * eCur.Y, 0)
            End If

            If Double.IsNaN(offPts(nextI2).X) Then
                allOK = False : Exit For
            End If
        Next

        ' The sub-cell is dropped whole when any vertex comes out NaN.
        If Not allOK Then Return

        ' Step 4: Draw polyline with XDATA
        Dim poly = New Acad.Polyline(nV)
        For i = 0 To nV - 1
            poly.AddVertexAt(i, New AcadGe.Point2d(offPts(i).X, offPts(i).Y), 0, 0, 0)
        Next
        poly.Closed = True
        ' Color 13 and the ST tag mark this as an offset outline. With no diagonal drawn, each
        ' sub-cell produces exactly one entity.
        SetLayer(poly, LA_BT()) : poly.ColorIndex = 13
        Xdatas.AddXdata(poly, "MIVELIA.MBD.ST", cell.SlabOffset, cell.Thickness)
        btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)

        ' NO DIAGONAL for Slab Offset blocks.
    End Sub

    ''' <summary>
    ''' Draw the hole boundary around a subdivided sub-cell.
    ''' For each cell edge, find the adjacent beam and move the edge inward
    ''' by beam.B/2 to create hole matching beam width (not slab thickness).
    ''' </summary>
    Private Sub DrawSubdividedCellHole(cell As SlabCell, members As MemberCollection,
                                        grid As GridSystem, storyId As String,
                                        origin As AcadGe.Point3d, tr As Acad.Transaction,
                                        btr As Acad.BlockTableRecord)
        Dim nV = cell.PolyX.Count
        ' Guard mirrors DrawSubdividedCellLow; callers already reject fewer than three vertices.
        If nV < 3 Then Return

        ' Step 1: Convert slab vertices to ACAD coords
        Dim acadPts(nV - 1) As AcadGe.Point3d
        For i = 0 To nV - 1
            ' PolyY is passed first, as in every ToAcad call in this module.
            acadPts(i) = ExportHelper.ToAcad(cell.PolyY(i), cell.PolyX(i), origin)
        Next

        ' Step 2: Find beam half-width for each edge (B/2 = inward offset)
        Dim halfB(nV - 1) As Double

        For i = 0 To nV - 1
            Dim nextI = (i + 1) Mod nV
            Dim beamFound As Member = Nothing

            If Math.Abs(cell.PolyX(i) - cell.PolyX(nextI)) < 1 Then
                ' Vertical edge (same X in Bocad) -> search horizontal beam
                Dim ax = grid.AxesX.OrderBy(Function(a) Math.Abs(a.Coordinate - cell.PolyX(i))).FirstOrDefault()
                If ax IsNot Nothing Then _
                    beamFound = members.Members.FirstOrDefault(
                        Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                                    m.StoryId = storyId AndAlso Not m.UseAbsolutePos AndAlso
                                    m.AxisIdPerp = ax.Id AndAlso m.B >= 1)
            ElseIf Math.Abs(cell.PolyY(i) - cell.PolyY(nextI)) < 1 Then
                ' Horizontal edge (same Y in Bocad) -> search vertical beam
                Dim ay = grid.AxesY.OrderBy(Function(a) Math.Abs(a.Coordinate - cell.PolyY(i))).FirstOrDefault()
                If ay IsNot Nothing Then _
                    beamFound = members.Members.FirstOrDefault(
                        Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                                    m.StoryId = storyId AndAlso Not m.UseAbsolutePos AndAlso
                                    m.AxisIdPerp = ay.Id AndAlso m.B >= 1)
            Else
                ' Oblique edge -> find abs beam by axis proximity
                Dim mx As Double = (cell.PolyX(i) + cell.PolyX(nextI)) / 2.0
                Dim my As Double = (cell.PolyY(i) + cell.PolyY(nextI)) / 2.0
                beamFound = members.Members.FirstOrDefault(
            Function(m) m.IsActive AndAlso m.Type = MemberType.BEAM AndAlso
                        m.StoryId = storyId AndAlso m.UseAbsolutePos AndAlso m.B >= 1 AndAlso
                        BeamAxisContains(m, mx, my, 50.0))
            End If

            ' Each edge moves by half its beam width, or stays on the boundary if no beam was
            ' found. For example, B = 250 gives a shift of 125.
            halfB(i) = If(beamFound IsNot Nothing, beamFound.B / 2.0, 0.0)
        Next

        ' Step 3: Offset polygon inward by B/2
        ' Compute inward normal for each edge, compute intersection of adjacent offset lines.
        Dim offPts(nV - 1) As AcadGe.Point3d
        Dim allOK = True

        For i = 0 To nV - 1
            Dim nextI2 = (i + 1) Mod nV
            Dim nextI3 = (i + 2) Mod nV

            Dim eCur = (acadPts(nextI2) - acadPts(i)).GetNormal()
            Dim eNext = (acadPts(nextI3) - acadPts(nextI2)).GetNormal()

            ' Inward normals (CW hole -> (y, -x))
            Dim nCur = New AcadGe.Vector3d(eCur.Y, -eCur.X, 0)
            Dim nNext = New AcadGe.Vector3d(eNext.Y, -eNext.X, 0)

            ' Beam-face line points
            Dim beamPtCur = New AcadGe.Point3d(
                acadPts(i).X + nCur.X * halfB(i),
                acadPts(i).Y + nCur.Y * halfB(i), 0)
            Dim beamPtNext = New AcadGe.Point3d(
                acadPts(nextI2).X + nNext.X * halfB(nextI2),
                acadPts(nextI2).Y + nNext.Y * halfB(nextI2), 0)

            ' Intersect infinite lines
            Dim cross = eCur.X * (-eNext.Y) + eCur.Y * eNext.X
            If Math.Abs(cross) < 0.0001 Then
                ' Parallel -> take the offset point of the current edge
                offPts(nextI2) = beamPtCur
            Else
                Dim t = ((beamPtNext.X - beamPtCur.X) * (-eNext.Y) +
                         (beamPtNext.Y - beamPtCur.Y) * eNext.X) / cross
                offPts(nextI2) = New AcadGe.Point3d(
                    beamPtCur.X + t * eCur.X,
                    beamPtCur.Y + t * eCur.Y, 0)
            End If

            ' NaN in any vertex abandons the hole, so no outline and no diagonal are drawn.
            If Double.IsNaN(offPts(nextI2).X) Then allOK = False : Exit For
        Next

        If Not allOK Then Return

        ' Step 4: Draw polyline on BT layer
        Dim poly = New Acad.Polyline(nV)
        For i = 0 To nV - 1
            poly.AddVertexAt(i, New AcadGe.Point2d(offPts(i).X, offPts(i).Y), 0, 0, 0)
        Next
        poly.Closed = True
        SetLayer(poly, LA_BT()) : poly.ColorIndex = 256
        ' Only the outline gets the LT tag. The diagonal drawn next on layer MC carries none.
        Xdatas.AddXdata(poly, "MIVELIA.MBD.LT", "MIVELIA.MBD.LT")
        btr.AppendEntity(poly) : tr.AddNewlyCreatedDBObject(poly, True)

        ' Step 5: Draw diagonal
        Dim p1 = offPts(0)
        ' Because nV is at least 3 here, this is always vertex 2, so the diagonal runs from vertex
        ' 0 to vertex 2 whatever the vertex count.
        Dim p2 = offPts(Math.Min(2, nV - 1))
        Dim pMid = MidPointTo(p1, p2, 0.5)
        ' The same quarter-extent shift as the other holes. For p1 = (0,0) and p2 = (400,200), the
        ' shift is (-100, +50).
        pMid = [Mat_Bang_Dam].Point3dExtensions.Move(pMid, -0.25 * (p2.X - p1.X), 0.25 * (p2.Y - p1.Y), 0)
        Dim pLine = [Mat_Bang_Dam].Curves.FromVertexs({p1, pMid, p2})
        SetLayer(pLine, LA_MC()) : pLine.ColorIndex = 256
        btr.AppendEntity(pLine) : tr.AddNewlyCreatedDBObject(pLine, True)
    End Sub

    ''' <summary>Checks if a beam axis passes within tol of a Bocad point.</summary>
    Private Function BeamAxisContains(m As Member, mx As Double, my As Double, tol As Double) As Boolean
        ' The perpendicular distance from the point to the infinite line through the beam ends is
        ' the magnitude of the 2D cross product divided by the beam length.
        Dim bdx = m.PosX2 - m.PosX1, bdy = m.PosY2 - m.PosY1
        Dim bLen = Math.Sqrt(bdx * bdx + bdy * bdy)
        ' Beams shorter than 1 unit are rejected, which avoids dividing by a near-zero length.
        If bLen < 1 Then Return False
        ' For example, a beam from (0,0) to (1000,0) and the point (500,30) give |1000·(0−30) − 0|
        ' / 1000 = 30, which is within the 50 passed by the callers.
        Dim dist = Math.Abs(bdx * (m.PosY1 - my) - bdy * (m.PosX1 - mx)) / bLen
        Return dist < tol
    End Function

End Module
End Namespace
