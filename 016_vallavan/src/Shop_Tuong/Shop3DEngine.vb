' Builds 3D solids in model space from plan entities (wall and component polylines, lines, and
' column block references) and then trims overlapping solids against each other. Tao3D first
' gathers centerline candidates with GomThanh and closed floor-lot outlines. For each requested id
' it picks a profile: a mitred outline, or a centerline extended by TimKeoDai and thickened by
' PlineKinTuTim. It extrudes that profile through SolidTuVung, cuts openings with boxes from
' HopTheoDoan and registers the solid with ThemKhoi. Each created solid is recorded in a KhoiInfo
' with a rank, and XuLyGiao3D subtracts the kept solid from the losing one of each touching pair
' through TruKhoi, all inside the caller's transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
''' <summary>
''' D?NG 3D PARAMETRIC LI?N K?T "NHU KH?I X?Y" + CH?NG GIAO (h?n h?p = ph?n chung, gi? b?n l?n h?n)
''' </summary>
Public Module Shop3DEngine

    ''' <summary>
    ''' Marker string that ThemKhoi writes as XData and LaKhoi3D looks for; both must use the same
    ''' value and application name for generated solids to be recognized.
    ''' </summary>
    Public Const TAG_3D As String = "CK3D"

    ''' <summary>
    ''' Thickness of TT_CAO/TT_MET finish strips, used both as the footprint width and as the Day
    ''' stored in their KhoiInfo.
    ''' </summary>
    Friend Const DAY_DAI_HT As Double = 20.0

    ''' <summary>
    ''' Gives the extrusion height for a finish item: the component's own Cao for TT_CAO with symbol
    ''' OP, a fixed 100 for TT_MET with symbol LG or LA (symbols compared case-insensitively), and 0
    ''' otherwise, which callers treat as skip.
    ''' </summary>
    Friend Function CaoDaiHoanThien(ByVal lo As LoaiCauKien, ByVal d As CauKienData) As Double
        If lo.TinhChat = "TT_CAO" AndAlso lo.Symbol.Equals("OP", StringComparison.OrdinalIgnoreCase) Then
            Return d.Cao
        ElseIf lo.TinhChat = "TT_MET" AndAlso
                (lo.Symbol.Equals("LG", StringComparison.OrdinalIgnoreCase) OrElse
                 lo.Symbol.Equals("LA", StringComparison.OrdinalIgnoreCase)) Then
            Return 100.0
        End If
        Return 0
    End Function

    ''' <summary>
    ''' True only when the entity carries SXCAD.SHOPCK XData with a string value (type code 1000)
    ''' equal to TAG_3D, as ThemKhoi writes; a non-entity, missing XData or any exception gives
    ''' False.
    ''' </summary>
    Public Function LaKhoi3D(ByVal tr As Transaction, ByVal id As ObjectId) As Boolean
        Try
            Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Return False
            Dim rb As ResultBuffer = ent.GetXDataForApplication("SXCAD.SHOPCK")
            If rb Is Nothing Then Return False
            For Each tv As TypedValue In rb.AsArray()
                If tv.TypeCode = 1000 AndAlso CStr(tv.Value) = TAG_3D Then Return True
            Next
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Per-solid record for XuLyGiao3D: Cap is the rank (0 finish strip, 1 wall, 2 ordinary beam, 3
    ''' column, 4 LaDamDM beam, 5 slab), TimId the source plan entity, Day the thickness DamVao
    ''' uses, Ext/CoExt the cached bounding box, and DaXoa is set once TruKhoi erases the solid.
    ''' </summary>
    Private Class KhoiInfo
        Public Id As ObjectId
        Public Cap As Integer
        Public TimId As ObjectId
        Public Day As Double
        Public Ext As Extents3d
        Public CoExt As Boolean = False
        Public DaXoa As Boolean = False
    End Class

    ''' <summary>
    ''' Centerline candidate collected by GomThanh for TimKeoDai; Nhom matches the rank the member's
    ''' solid gets (1 walls, 4 LaDamDM beams), so extension only snaps to members of the same group.
    ''' </summary>
    Private Class ThanhInfo
        Public Id As ObjectId
        Public Day As Double
        Public Nhom As Integer
    End Class

    ''' <summary>
    ''' Returns the ids of created solids still present after trimming. Entity type and component
    ''' data pick the branch; ids that fit no branch, lack data or have non-positive sizes produce
    ''' nothing. Model space is opened for write once and shared by every ThemKhoi call.
    ''' </summary>
    Public Function Tao3D(ByVal db As Database, ByVal tr As Transaction,
                          ByVal ids As List(Of ObjectId)) As List(Of ObjectId)
        Dim ket As New List(Of ObjectId)
        Dim khois As New List(Of KhoiInfo)

        ' Floor bottom and top elevations anchor walls, finish strips and columns (zDay) and slabs
        ' and LaDamDM beams (zDinh).
        Dim st As WallSettings = WallSettings.Current
        Dim zDay As Double = st.FloorBottomElev
        Dim zDinh As Double = st.FloorTopElev

        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim mms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                                                         OpenMode.ForWrite), BlockTableRecord)
        ' Collected from the whole model space, not only from ids, so a wall can extend into a
        ' neighbour that is not being converted.
        Dim cacThanh As List(Of ThanhInfo) = GomThanh(tr, mms)

        ' Closed floor-lot outlines are gathered once here and reused as candidate holes for every
        ' SAN_DAY slab below.
        Dim cacLoThung As New List(Of Polyline)
        For Each oid As ObjectId In mms
            Dim d As CauKienData = CauKienEngine.DocData(tr, oid)
            If d Is Nothing OrElse Not SanEngine.LaLoThung(d) Then Continue For
            Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
            If pl IsNot Nothing AndAlso pl.Closed Then cacLoThung.Add(pl)
        Next

        For Each id As ObjectId In ids
            ' An exception while handling one id abandons only that id; the loop goes on with the
            ' next.
            Try
                Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If e Is Nothing Then Continue For

                Dim pl As Polyline = TryCast(e, Polyline)
                If pl IsNot Nothing Then
                    Dim wd As WallData = WallEngine.ReadWallData(tr, id)
                    ' Polylines whose wall data has positive width and height are walls; anything
                    ' else falls through to the component-data branch below.
                    If wd IsNot Nothing AndAlso wd.Width > 0 AndAlso wd.Height > 0 Then
                        ' The mitred outline is tried first; only when it returns Nothing is the
                        ' centerline extended into group-1 members and thickened by the wall
                        ' width.
                        Dim cmat As Polyline = WallEngine.TaoOutlineMatMiter(
                            db, tr, pl, wd, id.Handle.ToString())
                        If cmat Is Nothing Then
                            Dim keo As Polyline = TimKeoDai(tr, pl, id, 1, cacThanh)
                            cmat = PlineKinTuTim(keo, wd.Width)
                            keo.Dispose()
                        End If
                        If cmat IsNot Nothing Then
                            Dim s3 As Solid3d = SolidTuVung(cmat, Nothing, wd.Height, zDay)
                            cmat.Dispose()
                            If s3 IsNot Nothing Then
                                ' C?t l? m?: kh?i h?p ph?n c?a s? / c?a xuy?n ngang t??ng,
                                ' boolean-trz t? kh?i (m? t?i l? m?)
                                For Each lm As WallOpening In wd.Openings
                                    Try
                                        ' The opening span is clamped to the wall length:
                                        ' DistAlong -50 with Width 900 on a 600-long wall cuts
                                        ' from 0 to 600. Spans or door heights under 2 are
                                        ' skipped.
                                        Dim m0 As Double = Math.Max(0.0, lm.DistAlong)
                                        Dim m1 As Double = Math.Min(pl.Length,
                                            lm.DistAlong + lm.Width)
                                        If (m1 - m0) < 2.0 OrElse lm.DoorHeight < 2.0 Then _
                                            Continue For
                                        ' Half-width is half the wall thickness plus 2, so the box
                                        ' pokes 2 past each face and cuts right through; it
                                        ' follows the straight chord between the span points, with
                                        ' its base at floor bottom plus sill height.
                                        Dim hop As Solid3d = HopTheoDoan(
                                            pl.GetPointAtDist(m0), pl.GetPointAtDist(m1),
                                            wd.Width / 2.0 + 2.0, lm.DoorHeight,
                                            zDay + lm.SillHeight)
                                        If hop IsNot Nothing Then
                                            Try
                                                ' The box is disposed in Finally whether the cut
                                                ' succeeds or throws; a failed cut is swallowed and
                                                ' the wall is still added uncut.
                                                s3.BooleanOperation(BooleanOperationType.BoolSubtract,
                                                                    hop)
                                            Finally
                                                hop.Dispose()
                                            End Try
                                        End If
                                    Catch
                                    End Try
                                Next
                                s3.ColorIndex = st.WallColor
                                Dim idT As ObjectId = ThemKhoi(db, tr, mms, s3, e.Layer)
                                ket.Add(idT)
                                khois.Add(New KhoiInfo() With {
                                    .Id = idT, .Cap = 1, .TimId = id, .Day = wd.Width})
                            End If
                        End If
                        ' A wall polyline never reaches the component branches, even when no solid
                        ' could be built.
                        Continue For
                    End If

                    Dim cdP As CauKienData = CauKienEngine.DocData(tr, id)
                    If cdP Is Nothing Then Continue For
                    Dim loP As LoaiCauKien = LoaiCauKienStore.FindBySymbol(cdP.Loai)
                    If loP Is Nothing Then Continue For

                    ' The component type's TinhChat chooses how the polyline becomes a solid and
                    ' which rank it gets.
                    Select Case loP.TinhChat
                        Case "DAM"
                            If cdP.Day <= 0 OrElse cdP.Cao <= 0 Then Continue For
                            ' LaDamDM beams have their top flush with the floor top (bottom at
                            ' zDinh minus Cao), are extended into other group-4 beams and get rank
                            ' 4; other beams use CaoDo directly as bottom elevation, keep their
                            ' drawn length and get rank 2.
                            Dim lid As Boolean = DamEngine.LaDamDM(cdP)
                            Dim zDam As Double = If(lid, zDinh - cdP.Cao, cdP.CaoDo)
                            Dim keo As Polyline = If(lid,
                                TimKeoDai(tr, pl, id, 4, cacThanh),
                                CType(pl.Clone(), Polyline))
                            Dim prm As Polyline = PlineKinTuTim(keo, cdP.Day)
                            keo.Dispose()
                            If prm Is Nothing Then Continue For
                            Dim ds As Solid3d = SolidTuVung(prm, Nothing, cdP.Cao, zDam)
                            prm.Dispose()
                            If ds IsNot Nothing Then
                                Dim idD As ObjectId = ThemKhoi(db, tr, mms, ds, e.Layer)
                                ket.Add(idD)
                                khois.Add(New KhoiInfo() With {
                                    .Id = idD, .Cap = If(lid, 4, 2), .TimId = id, .Day = cdP.Day})
                            End If
                        Case "TUONG_KHAC"
                            If cdP.Day <= 0 OrElse Math.Max(cdP.Cao, cdP.CaoChan) <= 0 Then Continue For
                            ' Height is the larger of Cao and CaoChan, with CaoChan floored at 1:
                            ' Cao 0 and CaoChan 300 gives 300.
                            Dim cT As Double = Math.Max(cdP.Cao, Math.Max(1.0, cdP.CaoChan))
                            Dim keo As Polyline = TimKeoDai(tr, pl, id, 1, cacThanh)
                            Dim prm As Polyline = PlineKinTuTim(keo, cdP.Day)
                            keo.Dispose()
                            If prm Is Nothing Then Continue For
                            Dim s3 As Solid3d = SolidTuVung(prm, Nothing, cT, zDay)
                            prm.Dispose()
                            If s3 Is Nothing Then Continue For
                            ' For type TH whose two heights differ by more than 1, the prism is
                            ' cut by a sloping plane from CaoChan above the start point to Cao
                            ' above the end point, e.g. 1200 rising to 3000.
                            If String.Equals(cdP.Loai, "TH", StringComparison.OrdinalIgnoreCase) AndAlso
                               Math.Abs(cdP.Cao - cdP.CaoChan) > 1.0 Then
                                s3 = SliceThuHoi(s3, pl.StartPoint, zDay + cdP.CaoChan, pl.EndPoint, zDay + cdP.Cao)
                            End If
                            If s3 IsNot Nothing Then
                                s3.ColorIndex = st.WallColor
                                Dim idKhoi As ObjectId = ThemKhoi(db, tr, mms, s3, e.Layer)
                                ket.Add(idKhoi)
                                khois.Add(New KhoiInfo() With {
                                    .Id = idKhoi, .Cap = 1, .TimId = id, .Day = cdP.Day})
                            End If
                        Case "TT_CAO", "TT_MET"
                            Dim cao As Double = CaoDaiHoanThien(loP, cdP)
                            If cao <= 0 Then Continue For
                            ' The polyline is thickened to DAY_DAI_HT without extension; rank 0
                            ' makes these strips lose to any touching solid of higher rank.
                            Dim prm As Polyline = PlineKinTuTim(pl, DAY_DAI_HT)
                            If prm Is Nothing Then Continue For
                            Dim s3 As Solid3d = SolidTuVung(prm, Nothing, cao, zDay)
                            prm.Dispose()
                            If s3 IsNot Nothing Then
                                Dim idHt As ObjectId = ThemKhoi(db, tr, mms, s3, e.Layer)
                                ket.Add(idHt)
                                khois.Add(New KhoiInfo() With {
                                    .Id = idHt, .Cap = 0, .TimId = id, .Day = DAY_DAI_HT})
                            End If
                        Case "SAN_DAY"
                            ' Slabs need a closed outline and positive thickness; the top sits at
                            ' zDinh and the body extends Day downward.
                            If cdP.Day <= 0 OrElse Not pl.Closed Then Continue For
                            Dim cacLoA As New List(Of Polyline)
                            ' A floor lot becomes a hole when the centre of its sampled outline
                            ' lies inside this slab's sampled outline; lots with no sample points
                            ' are ignored.
                            Dim diemA As List(Of Point2d) = SanEngine.LayMauCurve(pl)
                            For Each lo As Polyline In cacLoThung
                                Dim dl As List(Of Point2d) = SanEngine.LayMauCurve(lo)
                                If dl.Count > 0 AndAlso
                                   DamEngine.PointInPoly(SanEngine.TamDaGiac(dl), diemA) Then _
                                    cacLoA.Add(lo)
                            Next
                            ' Rank 5 beats every other rank, and two slabs never trim each other.
                            Dim ds As Solid3d = SolidTuVung(pl, cacLoA, cdP.Day, zDinh - cdP.Day)
                            If ds IsNot Nothing Then
                                Dim idDi As ObjectId = ThemKhoi(db, tr, mms, ds, e.Layer)
                                ket.Add(idDi)
                                khois.Add(New KhoiInfo() With {
                                    .Id = idDi, .Cap = 5, .TimId = id, .Day = 0})
                            End If
                    End Select
                    Continue For
                End If

                ' Lines with finish-item data become DAY_DAI_HT-wide strips; the line is copied
                ' into a two-vertex polyline from X and Y only, so its Z values are dropped.
                Dim ln As Line = TryCast(e, Line)
                If ln IsNot Nothing Then
                    Dim cda As CauKienData = CauKienEngine.DocData(tr, id)
                    If cda Is Nothing Then Continue For
                    Dim la As LoaiCauKien = LoaiCauKienStore.FindBySymbol(cda.Loai)
                    If la Is Nothing Then Continue For
                    Dim cao As Double = CaoDaiHoanThien(la, cda)
                    If cao <= 0 Then Continue For
                    Dim prm As New Polyline()
                    prm.AddVertexAt(0, New Point2d(ln.StartPoint.X, ln.StartPoint.Y), 0, 0, 0)
                    prm.AddVertexAt(1, New Point2d(ln.EndPoint.X, ln.EndPoint.Y), 0, 0, 0)
                    Dim kg As Polyline = PlineKinTuTim(prm, DAY_DAI_HT)
                    prm.Dispose()
                    If kg Is Nothing Then Continue For
                    Dim s3l As Solid3d = SolidTuVung(kg, Nothing, cao, zDay)
                    kg.Dispose()
                    If s3l IsNot Nothing Then
                        Dim idD As ObjectId = ThemKhoi(db, tr, mms, s3l, e.Layer)
                        ket.Add(idD)
                        khois.Add(New KhoiInfo() With {
                            .Id = idD, .Cap = 0, .TimId = id, .Day = DAY_DAI_HT})
                    End If
                    Continue For
                End If

                Dim br As BlockReference = TryCast(e, BlockReference)
                If br Is Nothing Then Continue For

                ' A block reference becomes a column only when its type's TinhChat is COT and Cao
                ' is positive.
                Dim cd As CauKienData = CauKienEngine.DocData(tr, id)
                If cd Is Nothing OrElse cd.Cao <= 0 Then Continue For
                Dim lo3 As LoaiCauKien = LoaiCauKienStore.FindBySymbol(cd.Loai)
                If lo3 Is Nothing OrElse lo3.TinhChat <> "COT" Then Continue For

                ' The first outline from HinhCotWorld is the column boundary and each later one is
                ' subtracted as a hole; an empty result skips the block.
                Dim hinhs As List(Of List(Of Point2d)) = DamEngine.HinhCotWorld(tr, br)
                If hinhs.Count = 0 Then Continue For
                Dim bien As Polyline = PlineTuPts(hinhs(0))
                Dim lo_set As New List(Of Polyline)
                For k As Integer = 1 To hinhs.Count - 1
                    lo_set.Add(PlineTuPts(hinhs(k)))
                Next
                ' Unlike walls, the column base is raised by CaoDo above the floor bottom.
                Dim zCot As Double = zDay + cd.CaoDo
                Dim s3c As Solid3d = SolidTuVung(bien, lo_set, cd.Cao, zCot)
                bien.Dispose()
                For Each pk As Polyline In lo_set : pk.Dispose() : Next
                If s3c Is Nothing Then Continue For
                ' c?t l? thi?t b? / x? b?n / b?p b?o ?n trong kh?i c?t
                For Each lo As WallOpening In CauKienEngine.DocLoMo(tr, id)
                    If Not lo.CoViTri OrElse lo.DoorHeight < 2.0 Then Continue For
                    Try
                        ' Opening centre and angle are in block coordinates, so the centre is
                        ' moved by the block transform and the angle turned by the block rotation.
                        Dim tamW As Point3d = New Point3d(
                            lo.TamX, lo.TamY, 0).TransformBy(br.BlockTransform)
                        Dim gocU As Double = lo.GocU + br.Rotation
                        Dim uu As New Vector3d(Math.Cos(gocU), Math.Sin(gocU), 0)
                        ' The box spans Width along uu, centred on the opening: Width 400 at angle
                        ' 0 runs 200 either side of the centre along X.
                        Dim ha As Point3d = tamW - uu * (lo.Width / 2.0)
                        Dim hb As Point3d = tamW + uu * (lo.Width / 2.0)
                        ' Across the box the half-depth is DistAlong plus 500, so DistAlong 0
                        ' reaches 500 either side of the opening line.
                        Dim day As Double = lo.DistAlong + 500.0
                        Dim hopL As Solid3d = HopTheoDoan(ha, hb, day,
                            lo.DoorHeight, zCot + lo.SillHeight)
                        If hopL IsNot Nothing Then
                            Try
                                s3c.BooleanOperation(BooleanOperationType.BoolSubtract, hopL)
                            Finally
                                hopL.Dispose()
                            End Try
                        End If
                    Catch
                    End Try
                Next

                ' Columns get rank 3; two columns never trim each other.
                Dim idSc As ObjectId = ThemKhoi(db, tr, mms, s3c, e.Layer)
                ket.Add(idSc)
                khois.Add(New KhoiInfo() With {
                    .Id = idSc, .Cap = 3, .TimId = id, .Day = 0})
            Catch
            End Try
        Next

        ' Trimming runs after all solids exist, so every solid created in this call is compared
        ' with every other, whatever the id order.
        XuLyGiao3D(tr, khois)

        ' Solids that TruKhoi erased as too thin are removed, so callers receive only live ids.
        ket.RemoveAll(Function(x) x.IsErased)
        Return ket
    End Function

    ''' <summary>
    ''' Lists model-space polylines that can serve as centerlines for TimKeoDai: walls and
    ''' TUONG_KHAC components in group 1, LaDamDM beams in group 4; other beams and components are
    ''' left out, and entities that throw while being read are skipped.
    ''' </summary>
    Private Function GomThanh(ByVal tr As Transaction,
                              ByVal ms As BlockTableRecord) As List(Of ThanhInfo)
        Dim r As New List(Of ThanhInfo)
        For Each oid As ObjectId In ms
            Try
                Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
                If pl Is Nothing Then Continue For
                Dim wd As WallData = WallEngine.ReadWallData(tr, oid)
                If wd IsNot Nothing AndAlso wd.Width > 0 Then
                    r.Add(New ThanhInfo() With {.Id = oid, .Day = wd.Width, .Nhom = 1})
                    Continue For
                End If
                Dim d As CauKienData = CauKienEngine.DocData(tr, oid)
                If d Is Nothing OrElse d.Day <= 0 Then Continue For
                Dim lo As LoaiCauKien = LoaiCauKienStore.FindBySymbol(d.Loai)
                If lo Is Nothing Then Continue For
                If lo.TinhChat = "DAM" AndAlso DamEngine.LaDamDM(d) Then
                    r.Add(New ThanhInfo() With {.Id = oid, .Day = d.Day, .Nhom = 4})
                ElseIf lo.TinhChat = "TUONG_KHAC" Then
                    r.Add(New ThanhInfo() With {.Id = oid, .Day = d.Day, .Nhom = 1})
                End If
            Catch
            End Try
        Next
        Return r
    End Function

    ''' <summary>
    ''' Returns a clone of pl whose straight end segments are lengthened so an end that stops on or
    ''' near a same-group member reaches that member's far face. Closed or single-vertex polylines
    ''' come back unchanged; the caller disposes the clone.
    ''' </summary>
    Private Function TimKeoDai(ByVal tr As Transaction, ByVal pl As Polyline,
                               ByVal selfId As ObjectId, ByVal nhom As Integer,
                               ByVal cacThanh As List(Of ThanhInfo)) As Polyline
        Dim k As Polyline = CType(pl.Clone(), Polyline)
        If k.Closed OrElse k.NumberOfVertices < 2 Then Return k
        For phia As Integer = 0 To 1
            ' phia 0 handles the start (vertex 0, neighbour 1); phia 1 handles the end (last
            ' vertex, previous one), whose segment bulge is stored at index count minus 2.
            Dim iV As Integer = If(phia = 0, 0, k.NumberOfVertices - 1)
            Dim iT As Integer = If(phia = 0, 1, k.NumberOfVertices - 2)
            Dim bg As Double = If(phia = 0, k.GetBulgeAt(0),
                                  k.GetBulgeAt(k.NumberOfVertices - 2))
            ' Arc end segments are never extended.
            If Math.Abs(bg) > 0.0001 Then Continue For
            Dim vT As Point2d = k.GetPoint2dAt(iV)
            Dim v0 As Point2d = k.GetPoint2dAt(iT)
            Dim du As Vector2d = vT - v0
            If du.Length < 0.5 Then Continue For
            du = du.GetNormal()
            Dim dau As New Point3d(vT.X, vT.Y, 0)
            Dim lui As Double = 0
            For Each th As ThanhInfo In cacThanh
                ' A member counts only when it is in the requested group and is not the polyline
                ' being extended.
                If th.Nhom <> nhom OrElse th.Id = selfId Then Continue For
                Try
                    Dim cv As Curve = TryCast(tr.GetObject(th.Id, OpenMode.ForRead), Curve)
                    If cv Is Nothing Then Continue For
                    Dim tren As Point3d = cv.GetClosestPointTo(dau, False)
                    Dim xa As Double = tren.DistanceTo(dau)
                    ' The end must lie within half that member's thickness plus 2 of its
                    ' centerline.
                    If xa > th.Day / 2.0 + 2.0 Then Continue For
                    Dim tg As Vector3d = cv.GetFirstDerivative(cv.GetParameterAtPoint(tren))
                    If tg.Length > 0.0001 Then
                        ' Members nearly parallel to the end direction (sine of the angle under
                        ' 0.2, about 11.5 degrees) are skipped, so collinear continuations are not
                        ' treated as butting members.
                        If New Vector3d(du.X, du.Y, 0).CrossProduct(tg.GetNormal()).Length < 0.2 Then _
                            Continue For
                    End If
                    ' Distance to the centerline plus half the thickness reaches the far face: an
                    ' end 50 short of a 200-thick wall's centerline is pushed 150. The largest
                    ' extension over all members wins.
                    lui = Math.Max(lui, xa + th.Day / 2.0)
                Catch
                End Try
            Next
            ' Extensions of 0.5 or less are ignored.
            If lui > 0.5 Then k.SetPointAt(iV, vT + du * lui)
        Next
        Return k
    End Function

    ''' <summary>
    ''' Caches each solid's extents, then visits every pair once in list order, skipping pairs where
    ''' either solid is already erased or the boxes do not touch, and subtracts the kept solid from
    ''' the losing one.
    ''' </summary>
    Private Sub XuLyGiao3D(ByVal tr As Transaction, ByVal cacKhoi As List(Of KhoiInfo))
        For Each k As KhoiInfo In cacKhoi
            Try
                Dim s3 As Solid3d = TryCast(tr.GetObject(k.Id, OpenMode.ForRead), Solid3d)
                If s3 IsNot Nothing Then
                    k.Ext = s3.GeometricExtents
                    k.CoExt = True
                End If
            Catch
            End Try
        Next
        For i As Integer = 0 To cacKhoi.Count - 2
            For j As Integer = i + 1 To cacKhoi.Count - 1
                Dim a As KhoiInfo = cacKhoi(i)
                Dim b As KhoiInfo = cacKhoi(j)
                If a.DaXoa OrElse b.DaXoa Then Continue For
                If Not BboxCham(a, b) Then Continue For
                Dim thua As KhoiInfo
                Dim giu As KhoiInfo
                ' The higher Cap keeps its shape: a wall (1) touching a slab (5) is cut by the
                ' slab.
                If a.Cap > b.Cap Then
                    thua = b : giu = a
                ElseIf b.Cap > a.Cap Then
                    thua = a : giu = b
                Else
                    ' Equal-rank slabs or columns are left overlapping.
                    If a.Cap = 5 OrElse a.Cap = 3 Then Continue For
                    ' Between two LaDamDM beams, the one whose centerline end runs into the other
                    ' is trimmed; when both or neither run in, and for every other equal rank, the
                    ' later solid in the list is trimmed by the earlier.
                    If a.Cap = 4 AndAlso DamVao(tr, b, a) AndAlso Not DamVao(tr, a, b) Then
                        thua = b : giu = a
                    ElseIf a.Cap = 4 AndAlso DamVao(tr, a, b) AndAlso Not DamVao(tr, b, a) Then
                        thua = a : giu = b
                    Else
                        thua = b : giu = a
                    End If
                End If
                TruKhoi(tr, thua, giu)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Axis-aligned box test with tolerance 1 on each axis, so solids under 1 apart still count;
    ''' solids without cached extents never match.
    ''' </summary>
    Private Function BboxCham(ByVal a As KhoiInfo, ByVal b As KhoiInfo) As Boolean
        If Not a.CoExt OrElse Not b.CoExt Then Return False
        Dim ea As Extents3d = a.Ext
        Dim eb As Extents3d = b.Ext
        Return (ea.MinPoint.X <= eb.MaxPoint.X + 1.0 AndAlso
                eb.MinPoint.X <= ea.MaxPoint.X + 1.0 AndAlso
                ea.MinPoint.Y <= eb.MaxPoint.Y + 1.0 AndAlso
                eb.MinPoint.Y <= ea.MaxPoint.Y + 1.0 AndAlso
                ea.MinPoint.Z <= eb.MaxPoint.Z + 1.0 AndAlso
                eb.MinPoint.Z <= ea.MaxPoint.Z + 1.0)
    End Function

    ''' <summary>
    ''' True when either end of a's source curve lies within half of b's thickness plus 2 of b's
    ''' source curve; non-curve sources, b.Day of zero or less, and exceptions all give False.
    ''' </summary>
    Private Function DamVao(ByVal tr As Transaction, ByVal a As KhoiInfo,
                            ByVal b As KhoiInfo) As Boolean
        Try
            Dim ca As Curve = TryCast(tr.GetObject(a.TimId, OpenMode.ForRead), Curve)
            Dim cb As Curve = TryCast(tr.GetObject(b.TimId, OpenMode.ForRead), Curve)
            If ca Is Nothing OrElse cb Is Nothing OrElse b.Day <= 0 Then Return False
            Dim xa As Double = b.Day / 2.0 + 2.0
            For Each pt As Point3d In New Point3d() {ca.StartPoint, ca.EndPoint}
                If cb.GetClosestPointTo(pt, False).DistanceTo(pt) <= xa Then Return True
            Next
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Replaces the losing solid with itself minus the kept solid. The work is done on clones, so a
    ''' failed subtraction or area query leaves the losing solid unchanged.
    ''' </summary>
    Private Sub TruKhoi(ByVal tr As Transaction, ByVal thua As KhoiInfo,
                        ByVal giu As KhoiInfo)
        Try
            Dim sa As Solid3d = TryCast(tr.GetObject(thua.Id, OpenMode.ForWrite), Solid3d)
            Dim sb As Solid3d = TryCast(tr.GetObject(giu.Id, OpenMode.ForRead), Solid3d)
            If sa Is Nothing OrElse sb Is Nothing Then Return
            Dim t As Solid3d = CType(sa.Clone(), Solid3d)
            Dim tb As Solid3d = CType(sb.Clone(), Solid3d)
            Try
                t.BooleanOperation(BooleanOperationType.BoolSubtract,
                                   tb)
            Catch
                t.Dispose() : Return
            Finally
                tb.Dispose()
            End Try
            Dim quaMong As Boolean = False
            Try
                ' A surface area under 1 means almost nothing remains, so the loser is erased and
                ' marked DaXoa so later pairs skip it.
                If t.Area < 1.0 Then quaMong = True
            Catch
                t.Dispose() : Return
            End Try
            If quaMong Then
                t.Dispose()
                sa.Erase()
                thua.DaXoa = True
            Else
                ' CopyFrom writes the trimmed geometry back into the existing entity, keeping its
                ' id valid in the result list.
                sa.CopyFrom(t)
                t.Dispose()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends the solid to model space inside the transaction and tags it with TAG_3D XData,
    ''' ensuring the application name is registered first because AutoCAD rejects XData under an
    ''' unregistered name. A failed layer assignment is ignored.
    ''' </summary>
    Private Function ThemKhoi(ByVal db As Database, ByVal tr As Transaction,
                              ByVal ms As BlockTableRecord, ByVal s3d As Solid3d,
                              ByVal tenLayer As String) As ObjectId
        Try
            s3d.Layer = tenLayer
        Catch
        End Try
        ms.AppendEntity(s3d)
        tr.AddNewlyCreatedDBObject(s3d, True)

        CauKienEngine.EnsureRegAppCK(db, tr)
        s3d.XData = New ResultBuffer(
            New TypedValue(1001, "SXCAD.SHOPCK"),
            New TypedValue(1000, TAG_3D))
        Return s3d.ObjectId
    End Function

    ''' <summary>
    ''' Builds a closed band of width w around pl: offset by +w/2 and -w/2, take only the first
    ''' curve of each, walk the first forward, then the second backward with each bulge negated and
    ''' taken from the preceding index. A line (0,0)-(1000,0) with w 200 gives a 4-vertex rectangle
    ''' 100 either side. Returns Nothing if either offset fails or is not a polyline.
    ''' </summary>
    Friend Function PlineKinTuTim(ByVal pl As Polyline, ByVal w As Double) As Polyline
        Dim a As Polyline = Nothing, b As Polyline = Nothing
        Try
            Dim oA As DBObjectCollection = pl.GetOffsetCurves(w / 2.0)
            If oA.Count > 0 Then a = TryCast(oA(0), Polyline)
            Dim oB As DBObjectCollection = pl.GetOffsetCurves(-w / 2.0)
            If oB.Count > 0 Then b = TryCast(oB(0), Polyline)
        Catch
        End Try
        If a Is Nothing OrElse b Is Nothing Then
            If a IsNot Nothing Then a.Dispose()
            If b IsNot Nothing Then b.Dispose()
            Return Nothing
        End If
        Dim vong As New Polyline()
        Dim idx As Integer = 0
        For i As Integer = 0 To a.NumberOfVertices - 1
            vong.AddVertexAt(idx, a.GetPoint2dAt(i),
                If(i < a.NumberOfVertices - 1, a.GetBulgeAt(i), 0.0), 0, 0)
            idx += 1
        Next
        For i As Integer = b.NumberOfVertices - 1 To 0 Step -1
            vong.AddVertexAt(idx, b.GetPoint2dAt(i),
                If(i > 0, -b.GetBulgeAt(i - 1), 0.0), 0, 0)
            idx += 1
        Next
        vong.Closed = True
        a.Dispose() : b.Dispose()
        Return vong
    End Function

    ''' <summary>
    ''' Closed straight-edged polyline through the given points in order.
    ''' </summary>
    Private Function PlineTuPts(ByVal pts As List(Of Point2d)) As Polyline
        Dim p As New Polyline()
        For i As Integer = 0 To pts.Count - 1
            p.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        p.Closed = True
        Return p
    End Function

    ''' <summary>
    ''' Makes a region from vung, subtracts each hole region, extrudes by cao with no taper, then
    ''' lifts by zDay. Any exception returns Nothing; a hole whose subtraction fails is skipped.
    ''' </summary>
    Private Function SolidTuVung(ByVal vung As Polyline,
                                 ByVal cacLo As List(Of Polyline),
                                 ByVal cao As Double,
                                 ByVal zDay As Double) As Solid3d
        Try
            Dim rg As Region = TaoRegion(vung)
            If rg Is Nothing Then Return Nothing
            If cacLo IsNot Nothing Then
                For Each lo As Polyline In cacLo
                    Dim rl As Region = TaoRegion(lo)
                    If rl IsNot Nothing Then
                        Try
                            rg.BooleanOperation(BooleanOperationType.BoolSubtract, rl)
                        Catch
                            rl.Dispose()
                        End Try
                    End If
                Next
            End If
            Dim s3 As New Solid3d()
            s3.Extrude(rg, cao, 0.0)
            rg.Dispose()
            If Math.Abs(zDay) > 0.0001 Then
                s3.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, zDay)))
            End If
            Return s3
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works on a clone, so the source entity is not consumed; returns the first region made, or
    ''' Nothing when none could be built.
    ''' </summary>
    Private Function TaoRegion(ByVal cv As Curve) As Region
        Try
            Dim c2 As Curve = CType(cv.Clone(), Curve)
            Dim col As New DBObjectCollection()
            col.Add(c2)
            Dim rgs As DBObjectCollection = Region.CreateFromCurves(col)
            c2.Dispose()
            If rgs.Count > 0 Then Return CType(rgs(0), Region)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Box whose footprint runs along p1-p2 and extends nuaRong either side, extruded cao from
    ''' zDay; only X and Y of the points are used, and segments shorter than 0.5 give Nothing.
    ''' </summary>
    Private Function HopTheoDoan(ByVal p1 As Point3d, ByVal p2 As Point3d,
                                 ByVal nuaRong As Double, ByVal cao As Double,
                                 ByVal zDay As Double) As Solid3d
        Dim u As Vector3d = p2 - p1
        If u.Length < 0.5 Then Return Nothing
        u = u.GetNormal()
        Dim vg As New Vector3d(-u.Y, u.X, 0)
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(p1.X + vg.X * nuaRong, p1.Y + vg.Y * nuaRong), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(p2.X + vg.X * nuaRong, p2.Y + vg.Y * nuaRong), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(p2.X - vg.X * nuaRong, p2.Y - vg.Y * nuaRong), 0, 0, 0)
        pl.AddVertexAt(3, New Point2d(p1.X - vg.X * nuaRong, p1.Y - vg.Y * nuaRong), 0, 0, 0)
        pl.Closed = True
        Dim s3 As Solid3d = SolidTuVung(pl, Nothing, cao, zDay)
        pl.Dispose()
        Return s3
    End Function

    ''' <summary>
    ''' Cuts the solid with a plane through the points above pA at zA and above pB at zB, level
    ''' across the segment, and keeps the half with the lower centroid; degenerate input returns the
    ''' solid unchanged.
    ''' </summary>
    Private Function SliceThuHoi(ByVal s3d As Solid3d,
                                 ByVal pA As Point3d, ByVal zA As Double,
                                 ByVal pB As Point3d, ByVal zB As Double) As Solid3d
        Try
            Dim cA As New Point3d(pA.X, pA.Y, zA)
            Dim cB As New Point3d(pB.X, pB.Y, zB)
            Dim huong As Vector3d = New Point3d(pB.X, pB.Y, 0) - New Point3d(pA.X, pA.Y, 0)
            If huong.Length < 0.5 Then Return s3d
            Dim vg As New Vector3d(-huong.GetNormal.Y, huong.GetNormal.X, 0)
            Dim nhoT As Vector3d = cB - cA
            ' The normal is perpendicular to both the sloping line and the horizontal cross
            ' direction, then flipped to point upward.
            Dim phapT As Vector3d = nhoT.CrossProduct(vg)
            If phapT.Length < 0.0001 Then Return s3d
            phapT = phapT.GetNormal()
            If phapT.Z < 0 Then phapT = -phapT
            Dim mat As New Plane(cA, phapT)
            ' Slice trims s3d to one side and returns the other part as a new solid; if the
            ' centroid comparison throws, s3d is kept and the other part disposed.
            Dim second As Solid3d = s3d.Slice(mat, True)
            If second Is Nothing Then Return s3d
            Dim keptHalf As Solid3d = s3d
            Dim droppedHalf As Solid3d = second
            Try
                If second.MassProperties.Centroid.Z < s3d.MassProperties.Centroid.Z Then
                    keptHalf = second
                    droppedHalf = s3d
                End If
            Catch
            End Try
            droppedHalf.Dispose()
            Return keptHalf
        Catch
        End Try
        Return s3d
    End Function

End Module
End Namespace
