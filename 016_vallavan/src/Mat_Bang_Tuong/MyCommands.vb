' Implements AutoCAD commands for a structural drafting add-in: showing a palette set of WPF
' panels, drawing or converting walls, columns and other segments, cutting a 2D wall section from
' a picked line, and deleting or building 3D solids. The draw commands read the selected row of
' the lbLoaiKhac list on the shared _TaoCKWPF panel and dispatch on the matching entry of its
' ItemTypes array. Panels and the palette set live in shared fields, so every command works on the
' same instances. SectionName is shared state: each finished section consumes it, advances it, and
' writes it back into the txtMC boxes of two panels.
Imports System.Windows.Controls.Primitives
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Mat_Bang_Tuong
Public Class MyCommands
    ''' <summary>
    ''' Created only when a command first needs it; later commands reuse the same palette set and
    ''' only make it visible.
    ''' </summary>
    Public Shared _WallPaletteSet As WallPaletteSet
    ''' <summary>
    ''' These panels are built when the class is first used; the Is Nothing checks in the commands
    ''' recreate one only if something has set its field to Nothing.
    ''' </summary>
    Public Shared _TaoTuongWPF As TaoTuongWPF = New TaoTuongWPF
    Public Shared _TaoCKWPF As TaoCKWPF = New TaoCKWPF
    Public Shared _ShopTuongWPF As TuongWPF = New TuongWPF
    Public Shared _CauKienWPF As CauKienWPF = New CauKienWPF
    Public Shared _CaiDatShopTuongWPF As CaiDatShopTuongWPF = New CaiDatShopTuongWPF

    ''' <summary>
    ''' Calls Khoi_Tao_sxcad before touching any panel, then shows the palette set without choosing
    ''' a palette.
    ''' </summary>
    <CommandMethod("KLT_SXCAD")>
    Public Shared Sub Cautao_tuong_cmd()
        Khoi_Tao_sxcad()
        If _TaoTuongWPF Is Nothing Then _TaoTuongWPF = New TaoTuongWPF
        If _WallPaletteSet Is Nothing Then _WallPaletteSet = New WallPaletteSet
        _WallPaletteSet.Visible = True
    End Sub

    ''' <summary>
    ''' Same setup as KLT_SXCAD, but it also makes sure the wall and component panels exist and
    ''' activates the palette at index 2.
    ''' </summary>
    <CommandMethod("TUONG_SXCAD")>
    Public Shared Sub TUONG_SXCAD()
        Khoi_Tao_sxcad()
        If _ShopTuongWPF Is Nothing Then _ShopTuongWPF = New TuongWPF
        If _CauKienWPF Is Nothing Then _CauKienWPF = New CauKienWPF
        If _WallPaletteSet Is Nothing Then _WallPaletteSet = New WallPaletteSet
        _WallPaletteSet.Visible = True
        _WallPaletteSet.Activate(2)
    End Sub

    ''' <summary>
    ''' Not registered as a command, so it can be called from other code; it repeats the TUONG_SXCAD
    ''' setup but activates the palette at index 3.
    ''' </summary>
    Public Shared Sub MoTabCauKien()
        Khoi_Tao_sxcad()
        If _ShopTuongWPF Is Nothing Then _ShopTuongWPF = New TuongWPF
        If _CauKienWPF Is Nothing Then _CauKienWPF = New CauKienWPF
        If _WallPaletteSet Is Nothing Then _WallPaletteSet = New WallPaletteSet
        _WallPaletteSet.Visible = True
        _WallPaletteSet.Activate(3)
    End Sub
#Region "Wall commands"
    <CommandMethod("SXCAD_WREC")>
    Public Shared Sub DrawWallRectangle()
        If _TaoCKWPF Is Nothing Then Cautao_tuong_cmd()
        ' If nothing is selected, SelectedIndex would be -1 and indexing ItemTypes would fail, so
        ' the first entry is selected before dispatching.
        If String.IsNullOrEmpty(_TaoCKWPF.lbLoaiKhac.Text) Then _TaoCKWPF.lbLoaiKhac.SelectedIndex = 0
        ' The segment is always requested as type Other; only the last branch replaces that type
        ' with the one chosen in the list.
        Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
        If _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Wall Then
            ' Builds the wall description from the component name and the segment width and height
            ' formatted with "0.##", so 200.456 becomes "200.46" and 200 becomes "200"; the last
            ' argument is empty.
            Dim cot As WallInfor = WallInfor.ReadColumn(_TaoCKWPF.lbTenCKKhac.Text, sg.B.ToString("0.##"), sg.H.ToString("0.##"), "")
            cot.Name = sg.Name
            cot.Prefix = sg.Prefix
            DrawMBWOffsets.DrawWallPlineRectangle(cot)
        ElseIf _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Column Then
            ' Columns are drawn with the segment's own H as their height.
            InsertColumns.DrawColumn(sg, sg.H)
        Else
            ' Only this branch locks the document around the drawing call, and only this branch
            ' skips work when no segment is returned.
            Using EDs.DOC.LockDocument
                If sg IsNot Nothing Then
                    sg.ItemSegmentType = _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex)
                    ' Passes True here, while the polyline command passes False for the same call.
                    DrawMBWOffsets.DrawPline(sg, True)
                End If
            End Using
        End If
    End Sub

    <CommandMethod("SXCAD_WPL")>
    Public Shared Sub DrawWallPline()
        If _TaoCKWPF Is Nothing Then Cautao_tuong_cmd()
        If String.IsNullOrEmpty(_TaoCKWPF.lbLoaiKhac.Text) Then _TaoCKWPF.lbLoaiKhac.SelectedIndex = 0
        If _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Wall Then
            Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
            Dim cot As WallInfor = WallInfor.ReadColumn(_TaoCKWPF.lbTenCKKhac.Text, sg.B.ToString("0.##"), sg.H.ToString("0.##"), "")
            cot.Name = sg.Name
            cot.Prefix = sg.Prefix
            DrawMBWOffsets.DrawWallPline(cot)
        ElseIf _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Column Then
            Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
            ' Unlike the rectangle command, the column height here is the fixed value 3600, not
            ' sg.H.
            InsertColumns.DrawColumn(sg, 3600)
        Else
            Using EDs.DOC.LockDocument
                Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
                If sg IsNot Nothing Then
                    DrawMBWOffsets.DrawPline(sg, False)
                End If
            End Using
        End If
    End Sub

    <CommandMethod("SXCAD_WCVT")>
    Public Shared Sub DrawWallConvert()
        ' Uses _TaoCKWPF directly, without the Cautao_tuong_cmd fallback that the two draw
        ' commands use.
        If String.IsNullOrEmpty(_TaoCKWPF.lbLoaiKhac.Text) Then _TaoCKWPF.lbLoaiKhac.SelectedIndex = 0
        If _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Wall Then
            Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
            Dim cot As WallInfor = WallInfor.ReadColumn(_TaoCKWPF.lbTenCKKhac.Text, sg.B.ToString("0.##"), sg.H.ToString("0.##"), "")
            cot.Name = sg.Name
            cot.Prefix = sg.Prefix
            ' Works on existing geometry instead of drawing new outlines; the second argument is
            ' Nothing, and the other-type branch passes an empty id list.
            DrawMBWOffsets.ConvertWallPline(cot, Nothing)
        ElseIf _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex) = ItemSegmentType.Column Then
            Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
            InsertColumns.ConvertColumn(sg)
        Else
            Using EDs.DOC.LockDocument
                Dim sg As ItemSegment = _TaoCKWPF.GetCurrentItemSegment(ItemSegmentType.Other)
                If sg IsNot Nothing Then
                    sg.ItemSegmentType = _TaoCKWPF.ItemTypes(_TaoCKWPF.lbLoaiKhac.SelectedIndex)
                    DrawMBWOffsets.ConvertPline(sg, New List(Of ObjectId), False)
                End If
            End Using
        End If
    End Sub
#End Region

#Region "Draws Walls"

    ''' <summary>
    ''' Label of the next section mark; it starts at "1" and DrawWall_SECTIONS advances it after
    ''' each section that gets dimensions.
    ''' </summary>
    Public Shared Property SectionName As String = "1"
    Public Shared Property SectionTextHeight As Double = 150


    ''' <summary>
    ''' Builds a 2D section through walls from a picked line. It collects the walls near the line,
    ''' draws cut walls as rectangles with hatched regions, and draws walls seen beyond the cut as
    ''' elevation rectangles. It then lays everything flat, lets the user place it, and adds
    ''' dimensions, a title and hatches.
    ''' </summary>
    <CommandMethod("WSEC_SXCAD")>
    Public Shared Sub DrawWall_SECTIONS()
        Dim ed As Editor = Curs.Editor

        '-----Chon duong score
        Dim selection As Line = Voids.GetLine(ed)
        ' Lines shorter than 100 drawing units are treated as no selection.
        If selection Is Nothing OrElse selection.Length < 100 Then Return

        '-----Ve chu tieu de ben duoi tu MC
        Dim xth = 1.5 * CDbl(GetSetting("sxCAD", "TaoTuongWPF", "tbChieuCaoText", CStr(150.0)))
        Dim nearpt As Point3d = Point3d.Origin
        If JigViewSide.GetDirectionalPoint(selection.StartPoint, selection.EndPoint, nearpt) <> PromptStatus.OK Then Return          'Chon 1 diem tren hoac duoi
        ' The negated vector runs from the closest point on the section line to the picked point,
        ' so side is a unit vector pointing toward the picked side.
        Dim side As Vector3d = (-nearpt.GetVectorTo(nearpt.GetClosestPointTo(selection, True))).GetNormal()
        EDs.Princ($"nearpt={nearpt.ToXY}", "")

        ' When the start point lies on the wrong side relative to side, the line is rotated 180
        ' degrees about its midpoint, which swaps its ends so the direction along the section
        ' matches side.
        If selection.StartPoint.IsLeft(selection.MidPoint - side, selection.MidPoint + side) Then        'Neu duong section ma di qua ben trai thi dao nguoc lai
            selection.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, selection.MidPoint))
        End If

        Dim mDirectProfile = selection.StartPoint.GetVectorTo(selection.EndPoint).GetNormal

        ' dbsecs0 collects cut wall regions that get hatched at the end; dbsecs collects outlines
        ' that are jigged and written. Some entities end up in both.
        Dim dbsecs0 As New DBObjectCollection
        Dim dbsecs As New DBObjectCollection
        '------------Tao mat cat
        Dim center As Line = CType(selection.Clone, Line)
        Tbls.SetLayer(center, mdl_setup_sxcad.LA_TRUC)
        center.Linetype = "ByLayer"
        center.ColorIndex = 7
        dbsecs.Add(center)
        ' A copy of the section line moved to the picked point; with the original it bounds the
        ' strip of drawing being viewed.
        Dim leftTxt As Line = CType(selection.Clone, Line)
        AddDims.Move(leftTxt, nearpt)

        Dim extWin = selection.Bounds.Value
        extWin.AddExtents(leftTxt.Bounds.Value)
        extWin = Utils.GetOffset(extWin, 0.1 * selection.Length)
        ' The copy's end and start are listed in reverse order so the four points form a
        ' quadrilateral that does not cross itself; it is then enlarged by 10% of the line length,
        ' for example 500 for a 5000 line.
        Dim polyWin As Polyline = Curves.FromVertexs(New Point3d() {selection.StartPoint, selection.EndPoint, leftTxt.EndPoint, leftTxt.StartPoint})
        polyWin.Closed = True
        polyWin = CType(Curves.GetFirstOffset(polyWin, 0.1 * selection.Length), Polyline)
        Dim psr = ed.SelectCrossingPolygon(polyWin.Coordinates)
        If psr.Status <> PromptStatus.OK Then Return
        Dim ids As List(Of ObjectId) = psr.Value.GetObjectIds.ToList
        Dim other As FloorSumary = TinhKLTuongExts.TongHopKLTuong(ids, False)
        ' TongHopKLTuong groups the selected objects into wall groups, each with child segments,
        ' plus a Mias list; the command stops when no wall groups are found.
        If other.Walls.Count = 0 Then Return

        '-------TIM CAC DUONG LONG-----
        For Each items As ItemSegment In other.Walls
            For Each sw As ItemSegment In items.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                If other.Mias.Count > 0 Then
                    ' For each wall child, looks for a Mias curve that overlaps its left or right
                    ' edge within the given tolerances, and otherwise falls back to the edge
                    ' itself; the projection of viewed walls later uses these curves.
                    sw.RCLeft = other.Mias.FirstOrDefault(Function(x) cmdWSections.IsOverrideBoth(x, sw.CLeft, 0.001, 0.01))
                    sw.RCRight = other.Mias.FirstOrDefault(Function(x) cmdWSections.IsOverrideBoth(x, sw.CRight, 0.001, 0.01))
                End If
                If sw.RCLeft Is Nothing Then sw.RCLeft = sw.CLeft
                If sw.RCRight Is Nothing Then sw.RCRight = sw.CRight
            Next
        Next

        '----------CAC DUONG LINE DO CHINH-----
        Dim dbmcs = cmdWSections.CreateLineMC(EDs.DOC, selection, SectionName, side)

        '--------TREN MAT CAT, CAC TUONG CAT QUA----
        Dim walls1 = other.Walls.Where(Function(x) Curves.IntersectP(x.Line, selection, Intersect.OnBothOperands))

        '--------LIST AND SPLIT AND separate FROM OTHERS----
        Dim splits As New List(Of List(Of Point3d))
        ' allpts gathers points along the section for the horizontal dimension chain; each splits
        ' entry holds base, sill and head points for a vertical opening dimension.
        Dim allpts As New List(Of Point3d)
        For Each items In walls1
            Dim sw = items.Items.FirstOrDefault(Function(x) x.ItemSegmentType = ItemSegmentType.Wall AndAlso Curves.IntersectP(x.Line, selection, Intersect.OnBothOperands))
            If sw Is Nothing OrElse sw.H < 0.001 Then Continue For
            ' Heights under 10 are taken as metres and scaled in place, so 3.3 becomes 3300; this
            ' changes the segment object itself.
            If sw.H < 10 Then sw.H *= 1000
            Dim tg0 = TimGiaoCat.IntersectWithTol(sw.CLeft, selection, 200)
            Dim tg1 = TimGiaoCat.IntersectWithTol(sw.CRight, selection, 200)
            ' The cut needs exactly one crossing on each wall edge, with a tolerance of 200;
            ' otherwise the wall is skipped.
            If tg0.Count = 1 AndAlso tg1.Count = 1 Then
                ' Orders the two crossings by distance from the section start, so near0 to far0
                ' spans the wall thickness in section direction.
                Dim near0 As Point3d = Coords.Near(selection.StartPoint, tg0(0), tg1(0))
                Dim far0 As Point3d = Coords.Far(selection.StartPoint, tg0(0), tg1(0))
                allpts.Add(near0)
                allpts.Add(far0)
                If near0.Dist2d(far0) > 10 Then
                    ' Cut wall outline spanning the thickness and raised along side by the wall
                    ' height, for example 200 by 3300.
                    Dim ext As Polyline = Curves.FromExtents(near0, far0 + side * sw.H)
                    Tbls.SetLayer(ext, ItemSegment.Layers(sw.ItemSegmentType))
                    ext.ColorIndex = 7
                    dbsecs.Add(ext)
                    Dim pos As Double = 0
                    Dim hei As Double = 0
                    Dim dbsec1 As New List(Of Curve)
                    ' Only the first door or window of the group that crosses the section is used,
                    ' because of the Exit For.
                    For Each door1 In items.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window)
                        If Curves.IntersectP(door1.Line, selection, Intersect.OnBothOperands) Then
                            ' Elevation and height are in metres here: E = 0.9 and H = 1.2 give a
                            ' sill at 900 and a head at 2100.
                            pos = door1.E * 1000
                            hei = door1.E * 1000 + door1.H * 1000
                            '-------Kiem tra lai tai Pos-hei co gian cua cua khong----
                            If Not Maths.Eq(pos, hei, 0.1) Then
                                ' Sill and head lines are added only when they do not fall on the
                                ' wall's bottom or top edge, within 1 unit.
                                If pos > 1 Then
                                    Dim ext1 As Polyline = Curves.FromExtents(near0 + side * pos, far0 + side * pos)
                                    Tbls.SetLayer(ext1, ItemSegment.Layers(door1.ItemSegmentType))
                                    ext1.ColorIndex = 7
                                    dbsecs.Add(ext1)
                                End If
                                If hei < sw.H - 1 Then
                                    Dim ext2 As Polyline = Curves.FromExtents(near0 + side * hei, far0 + side * hei)
                                    Tbls.SetLayer(ext2, ItemSegment.Layers(door1.ItemSegmentType))
                                    ext2.ColorIndex = 7
                                    dbsecs.Add(ext2)
                                End If
                                If pos < sw.H - 1 Then
                                    Dim ext2 As Polyline = Curves.FromExtents(near0 + side * pos, far0 + side * hei)
                                    ' Subtracts the opening rectangle from the wall rectangle as
                                    ' regions; the pieces left with area over 1 become the hatched
                                    ' parts of the cut.
                                    Dim reg4 = ext.ToRegion
                                    Dim reg3 = ext2.ToRegion
                                    If reg4.IsNN AndAlso reg3.IsNN Then
                                        reg4.BooleanOperation(BooleanOperationType.BoolSubtract, reg3)
                                        If reg4.IsNN Then
                                            If reg4.Area > 1 Then
                                                Dim cps = Curves.TryCombine(Curves.Explode(reg4), False, 0.01)
                                                For Each cu As Curve In cps
                                                    If cu.Area > 1 Then
                                                        Tbls.SetLayer(cu, ItemSegment.Layers(sw.ItemSegmentType))
                                                        cu.ColorIndex = 7
                                                        dbsec1.Add(cu)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    Dim pt1 As New List(Of Point3d)
                                    ' Re-takes the end nearer the section start so the vertical
                                    ' dimension always sits on the same side of the opening.
                                    near0 = Coords.Near(selection.StartPoint, near0, far0)
                                    pt1.Add(near0)
                                    pt1.Add(near0 + side * door1.E * 1000)
                                    pt1.Add(near0 + side * (door1.E * 1000 + door1.H * 1000))
                                    splits.Add(pt1)
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    ' With no opening cut, the whole wall rectangle is hatched, so the same entity
                    ' is in both dbsecs and dbsecs0.
                    If dbsec1.Count = 0 Then
                        dbsec1.Add(ext)
                    End If
                    DBObjectCollections.Add(dbsecs0, dbsec1.ToArray())
                End If
            End If
        Next

        '-------DUA CAU KIEN BI CAT QUA DUONG LINE ra xa-----
        Dim ot As List(Of ItemSegment) = other.Walls.Except(walls1).Where(Function(x) Math.Abs(mDirectProfile.DotProduct(cmdWSections.GetAsVector(x.Line))) > 0.01 AndAlso x.Line.MidPoint.Dist2d(selection.MidPoint + side) < x.Line.MidPoint.Dist2d(selection.MidPoint - side)).OrderBy(Function(x) TimGiaoCat.MinDist(x.Line.MidPoint, selection, True)).ToList
        Dim ci As List(Of ItemSegment) = other.Walls.Except(walls1).Except(ot).ToList

        For Each items In ot
            ' nears are the other viewed groups more than 1 unit closer to the section;
            ' EditByNearWalls receives them with each projected span.
            Dim nears As List(Of ItemSegment) = ot.Where(Function(x) x IsNot items AndAlso TimGiaoCat.MinDist(x.Line.MidPoint, selection, True) < TimGiaoCat.MinDist(items.Line.MidPoint, selection, True) - 1).ToList
            For Each sw In items.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                ' Projects the wall ends onto the section line; when both resolved edge curves
                ' exist, the ends of the edge curve nearest the section midpoint are projected
                ' instead.
                Dim pos As Point3d = sw.P01.Project(selection.StartPoint, selection.EndPoint, True)
                Dim hei As Point3d = sw.P02.Project(selection.StartPoint, selection.EndPoint, True)
                If VbLanguageExts.AnA(sw.RCLeft.IsNN, sw.RCRight.IsNN) Then
                    Dim cu As Curve = cmdWSections.NearCurve(selection.MidPoint, sw)
                    pos = Coords.Near(sw.P01, cu.StartPoint, cu.EndPoint).Project(selection.StartPoint, selection.EndPoint, True)
                    hei = Coords.Near(sw.P02, cu.StartPoint, cu.EndPoint).Project(selection.StartPoint, selection.EndPoint, True)
                Else
                    EDs.Princ($"Not found with: w.p01/p02={sw.P01.ToXY(sw.P02)}", "")
                End If
                cmdWSections.EditByNearWalls(selection, nears, pos, hei)
                If pos.Dist2d(hei) > 10 Then
                    allpts.Add(pos)
                    allpts.Add(hei)
                    ' Viewed walls are drawn from elevation E to E + H, both scaled from metres.
                    Dim ext As Polyline = Curves.FromExtents(pos + side * sw.E * 1000, hei + side * (sw.E * 1000 + sw.H * 1000))
                    Tbls.SetLayer(ext, ItemSegment.Layers(sw.ItemSegmentType))
                    ext.ColorIndex = 7
                    dbsecs.Add(ext)
                End If
            Next
            For Each door In items.Items
                If door.ItemSegmentType = ItemSegmentType.Wall Then
                    Continue For
                ElseIf door.ItemSegmentType = ItemSegmentType.Window OrElse door.ItemSegmentType = ItemSegmentType.Door Then
                    Dim pos As Point3d = door.P01.Project(selection.StartPoint, selection.EndPoint, True)
                    Dim hei As Point3d = door.P02.Project(selection.StartPoint, selection.EndPoint, True)
                    cmdWSections.EditByNearWalls(selection, nears, pos, hei)
                    If pos.Dist2d(hei) > 10 Then
                        allpts.Add(pos)
                        allpts.Add(hei)
                        Dim ext As Polyline = Curves.FromExtents(pos + side * door.E * 1000, hei + side * (door.E * 1000 + door.H * 1000))
                        Tbls.SetLayer(ext, ItemSegment.Layers(door.ItemSegmentType))
                        ' Colour 256 is ByLayer, so openings take the layer colour while walls are
                        ' forced to colour 7.
                        ext.ColorIndex = 256
                        dbsecs.Add(ext)
                        Dim pt1 As New List(Of Point3d)
                        pos = Coords.Near(selection.StartPoint, pos, hei)
                        pt1.Add(pos)
                        pt1.Add(pos + side * door.E * 1000)
                        pt1.Add(pos + side * (door.E * 1000 + door.H * 1000))
                        splits.Add(pt1)
                    End If
                End If
            Next
        Next

        ' Stops before placement when neither cut nor viewed parts produced any points.
        If allpts.Count = 0 Then Return
        '-------SAP XEP CAC DIEM THEO UNG TU MC MAT CAT----
        Dim sec As Point3d = selection.StartPoint + selection.EndPoint.GetVectorTo(selection.StartPoint)
        allpts = allpts.OrderBy(Function(x) x.Dist2d(sec)).ToList


        '------CAP NHAT HINH NAY NEU VUA TAO MAT CAT-----
        Dim mx As Matrix3d = Matrix3d.AlignCoordinateSystem(allpts(0), mDirectProfile, side, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
        For Each ent As Entity In dbsecs
            ent.TransformBy(mx)
        Next
        For Each ent As Entity In dbsecs0
            ' Entities shared with dbsecs were already moved in the loop above; this check keeps
            ' them from being moved twice.
            If Not (dbsecs.Contains(ent)) Then ent.TransformBy(mx)
        Next
        allpts = allpts.Select(Function(x) x.TransformBy(mx)).ToList
        If splits.Count > 0 Then
            For n As Integer = 0 To splits.Count - 1
                splits(n) = splits(n).Select(Function(x) x.TransformBy(mx)).ToList
            Next
        End If
        Dim sec0 As Point3d = Point3d.Origin
        Dim btName As String = ""

        ' The user drags the outlines into place. Cancelling returns before anything in dbsecs or
        ' dbsecs0 is written.
        If Jigs.JigTranslationWithoutBasePoint(dbsecs, sec0, "", btName, "Xác định vị trí đặt") <> PromptStatus.OK Then Return

        ' Since the geometry was aligned to the origin, moving by the picked point's vector puts
        ' it exactly where the jig left it.
        mx = Matrix3d.Displacement(sec0.GetAsVector)
        allpts = allpts.Select(Function(x) x.TransformBy(mx)).ToList
        Dim dbsecs1 As New List(Of Curve)
        For Each ent As Entity In dbsecs
            ent.TransformBy(mx)
            Dim crv = TryCast(ent, Curve)
            ' Only curves taller than 10 units are kept for the vertical dimension chains at the
            ' two ends.
            If crv.IsNN AndAlso crv.Bounds.Value.Height > 10 Then dbsecs1.Add(crv)
        Next
        For Each ent As Entity In dbsecs0
            If Not ((dbsecs.Contains(ent))) Then ent.TransformBy(mx)
        Next

        If splits.Count > 0 Then
            For n As Integer = 0 To splits.Count - 1
                splits(n) = splits(n).Select(Function(x) x.TransformBy(mx)).ToList
            Next
            For Each sp In splits
                Dim b As List(Of Point3d) = sp
                Dim other1 As New List(Of Point3d)
                ' Each opening's vertical chain is placed 1000 units left of the midpoint of its
                ' points, using the title text height.
                other1.Add(mdl_ve.MidPointTo(b(0), b.Last, 0.5).Move(-1000, 0, 0))
                Dim dims11 = DimKhoangCachVoids.SplitDimension(b, other1, xth, 10)
                dims11.ToDatabase
            Next
        End If
        If allpts.Count > 1 Then
            ' Horizontal chain 1000 units below the points; the overall dimension is placed
            ' further down by three text heights of the first dimension.
            Dim dims As DBObjectCollection = DimKhoangCachVoids.SplitDimension(allpts, New List(Of Point3d) From {mdl_ve.MidPointTo(allpts(0), allpts.Last, 0.5).Move(0, -1000, 0)}, 1200, 10)
            dims.ToDatabase
            Dim dim1 As RotatedDimension = CType((dims(0)), RotatedDimension)
            If allpts.Count > 1 Then
                Dim dai1 As New List(Of Point3d) From {allpts(0), allpts.Last}
                dims = DimKhoangCachVoids.SplitDimension(dai1, New List(Of Point3d) From {mdl_ve.MidPointTo(allpts(0), allpts.Last, 0.5).Move(0, -1000, 0)}, 1200 + 3 * dim1.Dimtxt, 10)
                dims.ToDatabase
            End If
            ' %%U underlines the title, which is placed under the chains at a depth of 1800 plus
            ' 1.5 text heights.
            Dim txm As String = "%%U" & "MẶT CẮT " + SectionName + "-" + SectionName
            MatCatDam.CreatText(EDs.DOC, txm, xth, mdl_ve.MidPointTo(allpts(0), allpts.Last, 0.5).Move(0, -1800 - 1.5 * xth, 0), 0.7, 256, "LA.TEXT", AttachmentPoint.TopCenter)
            ' The next section label is advanced and shown in both panels that have a txtMC box.
            SectionName = Maths.Increase(SectionName, 1)
            If _TaoTuongWPF.IsNN Then _TaoTuongWPF.txtMC.Text = SectionName
            If _TaoCKWPF.IsNN Then _TaoCKWPF.txtMC.Text = SectionName
        End If
        If dbsecs1.Count > 0 Then
            ' Takes the leftmost kept curve and projects each of its vertices onto the vertical
            ' through the first point; points within 1 unit of an existing one are skipped. The
            ' result is dimensioned 10000 units to the left.
            Dim secs1 = dbsecs1.OrderBy(Function(x) x.Bounds.Value.MinPoint.X).FirstOrDefault
            Dim Others As New List(Of Point3d) From {
                allpts(0)
            }
            For Each pt In secs1.Coordinates
                Dim to_ As Point3d = CType(pt, Point3d)
                Dim fr As Point3d = allpts(0)
                Dim pt0 As New Point3d(fr.X, to_.Y, 0)
                If Not TimGiaoCat.Any(Others, pt0, 1) Then Others.Add(pt0)
            Next
            If Others.Count > 1 Then
                Dim dims = DimKhoangCachVoids.SplitDimension(Others, New List(Of Point3d) From {allpts(0).Move(-10000, 0, 0)}, 1200, 10)
                dims.ToDatabase
            End If

            If dbsecs1.Count > 1 Then
                ' The same is done for the rightmost curve at the last point, dimensioned 10000
                ' units to the right.
                Dim secs2 = dbsecs1.OrderBy(Function(x) -x.Bounds.Value.MaxPoint.X).FirstOrDefault
                Others = New List(Of Point3d) From {
                    allpts.Last
                }
                For Each pt As Point3d In secs2.Coordinates
                    Dim to_ As Point3d = pt
                    Dim fr As Point3d = allpts.Last
                    Dim pt0 As New Point3d(fr.X, to_.Y, 0)
                    If Not TimGiaoCat.Any(Others, pt0, 1) Then Others.Add(pt0)
                Next
                If Others.Count > 1 Then
                    Dim dims = DimKhoangCachVoids.SplitDimension(Others, New List(Of Point3d) From {allpts.Last.Move(10000, 0, 0)}, 1200, 10)
                    dims.ToDatabase
                End If
            End If
        End If


        dbsecs.ToDatabase

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using Trans As Transaction = db.TransactionManager.StartTransaction
            Dim curSpace = TryCast(Trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each ent As Entity In dbsecs0
                ' Regions not yet in the database are appended to the current space; those shared
                ' with dbsecs already have ids from the write above. Every region with an id gets
                ' an ANSI31 hatch.
                Dim entId As ObjectId = If(ent.ObjectId = ObjectId.Null, ent.ToDatabase(Trans, curSpace), ent.ObjectId)
                If ent.ObjectId <> ObjectId.Null Then AddHatchs.NewHatch(entId, Trans, curSpace, "ANSI31", 8, 500, 0)
            Next
            Trans.Commit()
        End Using

    End Sub
#End Region

#Region "Del3d/Make3d"
    <CommandMethod("MBWDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub Del3d_MBW_Solid()
        Dim ed As Editor = Curs.Editor
        ' Selects every solid or line-type entity carrying xdata under either of the two
        ' registered application names in the filter (group -3 starts the xdata filter and 1001
        ' holds the application name).
        Dim ss As List(Of ObjectId) = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.PRC.3DSOLID,MIVELIA.PRC.3DLINE")
        If ss.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ss.Delete
        End Using
    End Sub

    <CommandMethod("MBWMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub PRCMakeMBW3d()
        Dim ed As Editor = Curs.Editor
        Dim ss As List(Of ObjectId) = ed.Select(0, "*")
        If ss.Count = 0 Then Return
        ' When the story list comes back empty, 3D creation is refused with a message.
        Dim hasStory As List(Of Story) = mdl_ve_pic.Lay_Danh_sach_Tang(False, False)
        If hasStory.IsNN AndAlso hasStory.Count = 0 Then
            ed.WriteMessage(vbLf & "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.")
            Return
        End If
        Using Curs.Document.LockDocument
            Try
                Dim wpr As ResultBuffer = Nothing
                ' The centre of the selection extents is used both to look up the story block and
                ' as the reference point for moving by stories.
                Dim sb As Point3d = ss.GetExtents.MiddleCenter
                Dim idst As ObjectId = StoryManages.FindStoryBlock(Curs.Database, sb, wpr)
                ' Records the last entity in the drawing before DrawW3d runs; that id is passed to
                ' MoveByStories.
                Dim idSolid As ObjectId = Autodesk.AutoCAD.Internal.Utils.EntLast()
                createW3D.DrawW3d(ss, True)
                MBDve3D.MoveByStories(ed, hasStory, sb, idSolid, False, False, False, Nothing)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage(vbLf & ex.Message)
            End Try
        End Using
    End Sub
#End Region

End Class
End Namespace
