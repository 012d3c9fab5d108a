' Splits a selected drawing into overlapping pieces whose length comes from two picked points,
' lays the pieces out in a row or column, and clips a copy of the drawing to each piece's frame.
' TaoGhepKhung collects the selection, the options and the two points, then builds one block from
' the selection. CreateArranged returns the frame polylines, break-line polylines and one
' displacement matrix per frame, with matrices and frames in the same order so the caller can pair
' them by index. The options are stored with SaveSetting under the same application name and
' section that CreateArranged reads again, so they carry across calls.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Tao_Thep
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Public Class cls_dua_vao_khung
    ''' <summary>
    ''' Application name for GetSetting/SaveSetting, shared by the command and CreateArranged so
    ''' both read the same stored Zigzag, Khung and Over values.
    ''' </summary>
    Const AppName = "GHEPKHUNG_VALLAVAN"
    <CommandMethod("GHK_VALLAVAN")>
    Public Sub Ghep_Khung_Dam_Cot()
        TaoGhepKhung()
    End Sub

    ''' <summary>
    ''' Runs the whole command: selection, option loop, two points, block and layout in one
    ''' transaction, then clipping once that transaction has committed.
    ''' </summary>
    Public Shared Sub TaoGhepKhung()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        Dim ed = doc.Editor()
        Dim db = doc.Database()
        ed.WriteMessage(vbLf & "Chia và ghép bản vẽ vào khung tên.")
        Dim psr = ed.GetSelection
        If psr.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Dim ppo = New PromptPointOptions(vbLf & "Chọn điểm đầu tiên: ")
        ppo.Keywords.Add("Zigzag")
        ppo.Keywords.Add("Pick")
        ppo.Keywords.Add("Over")
        ppo.Keywords.Add("Khung")
        ppo.Keywords.Default = "Pick"
        ' Stored options default to False/False/0 the first time; toggles and distances below
        ' write straight back to storage.
        Dim Zigzag As Boolean = CBool(GetSetting(AppName, "GhepKhung_vallaVan", "Zigzag", CStr(False)))
        Dim Khung As Boolean = CBool(GetSetting(AppName, "GhepKhung_vallaVan", "Khung", CStr(False)))
        Dim Over As Double = CDbl(GetSetting(AppName, "GhepKhung_vallaVan", "Over", CStr(0)))
        ' Picked points come back in UCS coordinates, so this UCS-to-WCS matrix converts each one
        ' before geometry uses it.
        Dim matrix As Matrix3d = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        Dim PPR = ed.GetPoint(ppo)
        Dim HasPick = False
        Dim pickp1 = Point3d.Origin
        Dim pickp2 = Point3d.Origin
        ' Each keyword is handled, then the first-point prompt is shown again, so options can be
        ' changed any number of times before a point is given.
        While PPR.Status = PromptStatus.Keyword
            ' Pick records the two points of the break-line span; cancelling or pressing Enter at
            ' either prompt ends the command.
            If PPR.StringResult = "Pick" Then
                Dim pp = New PromptPointOptions(vbLf & "Chọn điểm đầu Zigzag: ")
                pp.AllowNone = True
                Dim rp As PromptPointResult = ed.GetPoint(pp)
                If rp.Status = PromptStatus.OK Then
                    pickp1 = rp.Value.TransformBy(matrix)
                    pp = New PromptPointOptions(vbLf & "Chọn điểm thứ hai Zigzag: ")
                    pp.AllowNone = True
                    rp = ed.GetPoint(pp)
                    If rp.Status = PromptStatus.OK Then
                        pickp2 = rp.Value.TransformBy(matrix)
                        HasPick = True
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            ElseIf PPR.StringResult = "Over" Then
                Dim pdo = New PromptDistanceOptions(vbLf & "Chọn khoảng chồng đoạn chia.")
                pdo.AllowNone = True
                pdo.AllowNegative = False
                pdo.DefaultValue = Over
                pdo.UseDefaultValue = True
                Dim prd = ed.GetDistance(pdo)
                ' Cancel leaves the keyword loop, and the status check below then ends the command
                ' because the result is no longer a point.
                If prd.Status = PromptStatus.Cancel Then
                    Exit While
                ElseIf prd.Status = PromptStatus.OK Then
                    Over = prd.Value
                    SaveSetting(AppName, "GhepKhung_vallaVan", "Over", CStr(Over))
                Else
                    Exit Sub
                End If
            ElseIf PPR.StringResult = "Zigzag" Then
                ' Zigzag only affects CreateArranged, which reads it from storage, so it must be
                ' saved before that call.
                Zigzag = Not Zigzag
                SaveSetting(AppName, "GhepKhung_vallaVan", "Zigzag", CStr(Zigzag))
                ed.WriteMessage(vbLf & "Zigzag=" & If(Zigzag, "ON", "OFF"))
            ElseIf PPR.StringResult = "Khung" Then
                Khung = Not Khung
                SaveSetting(AppName, "GhepKhung_vallaVan", "Khung", CStr(Khung))
                ed.WriteMessage(vbLf & "Khung=" & If(Khung, "ON", "OFF"))
            End If
            PPR = ed.GetPoint(ppo)
        End While
        If PPR.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Dim p1 As Point3d = PPR.Value.TransformBy(matrix)

        ppo = New PromptPointOptions(vbLf & "Chọn điểm thứ 2: ")
        ' The base point stays in UCS because the prompt draws its rubber band in the current UCS.
        ppo.BasePoint = PPR.Value
        ppo.UseBasePoint = True

        PPR = ed.GetPoint(ppo)
        While PPR.Status = PromptStatus.Keyword
            Dim Over_pdo = New PromptDoubleOptions(vbLf & "Chọn khoảng chồng lấn")
            Over_pdo.AllowNone = True
            Over_pdo.AllowNegative = False
            Over_pdo.DefaultValue = Over
            Dim prd = ed.GetDouble(Over_pdo)
            If prd.Status = PromptStatus.Cancel Then
                Exit While
            ElseIf prd.Status = PromptStatus.OK Then
                Over = prd.Value
                SaveSetting(AppName, "GhepKhung_vallaVan", "Over", CStr(Over))
            Else
                Exit Sub
            End If
            PPR = ed.GetPoint(ppo)
        End While
        If PPR.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Dim p2 As Point3d = PPR.Value.TransformBy(matrix)
        ' Points under one drawing unit apart would give no usable piece length, so the command
        ' stops.
        If p1.DistanceTo(p2) < 1 Then
            Exit Sub
        End If
        Dim Create_New_Ents As New Dictionary(Of ObjectId, ObjectId)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim EXT3d = New Extents3d
            Dim ents As New List(Of Entity)
            ' The block receives every selected object, while the extents below skip objects
            ' without bounds.
            Dim ObjIds As New ObjectIdCollection(psr.Value.GetObjectIds)
            For Each _oid As SelectedObject In psr.Value
                Dim ent = TryCast(tr.GetObject(_oid.ObjectId, OpenMode.ForRead), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then
                    Continue For
                End If
                Dim mtxt = TryCast(ent, MText)
                ' For MText only its insertion point widens the extents, not its full bounds.
                If (mtxt IsNot Nothing) Then
                    EXT3d.AddPoint(mtxt.Location)
                Else
                    EXT3d.AddExtents(ent.Bounds.Value)
                End If
            Next
            Dim str = ""
            Dim btrid = Utils.NewBlockTableRecord(ObjIds, EXT3d.MinPoint(), str)
            ' Template reference at the extents' minimum point; it is cloned for each piece and
            ' then disposed, never added to the database.
            Dim blkrf = New BlockReference(EXT3d.MinPoint, btrid)
            blkrf.ColorIndex = 8

            Dim zigzagPls As New List(Of Polyline)
            Dim m3ds As New List(Of Matrix3d)
            ' pls and m3ds come back the same length, one entry per piece, which the loop below
            ' needs for pls(I).
            Dim pls = CreateArranged(EXT3d, p1, p2, zigzagPls, m3ds, HasPick, pickp1, pickp2)
            For Each pl In zigzagPls
                ToDatabase(pl, tr, btr)
            Next
            For I = 0 To m3ds.Count - 1
                Dim blkrf1 = TryCast(blkrf.Clone, BlockReference)
                blkrf1.TransformBy(m3ds(I))
                ' Maps each clipped reference to its frame polyline so XCLIP can use the frame as
                ' the boundary after commit.
                Create_New_Ents.Add(ToDatabase(blkrf1, tr, btr), ToDatabase(pls(I), tr, btr))
            Next
            blkrf.Dispose()
            tr.Commit()
        End Using

        ' NOMUTT=1 quiets command prompts while XCLIP runs once per piece; it is reset to 0
        ' afterwards.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("NOMUTT", 1)
        For Each Bref_PolLne In Create_New_Ents
            ' Clips the reference to its frame; when Khung is off the frame is only a clip
            ' boundary and is deleted.
            ed.Command("_XCLIP", Bref_PolLne.Key, "", "_NEW", "_SELECT", Bref_PolLne.Value)
            If Khung = False Then
                Utils.Delete(Bref_PolLne.Value)
            End If
        Next
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("NOMUTT", 0)
        ed.WriteMessage(vbLf & "Create new " & CStr(Create_New_Ents.Count) & " object(s).")
    End Sub

    ''' <summary>
    ''' Tiles the extents into overlapping pieces. Pieces run along X when the points differ in X by
    ''' more than 0.5% of the smaller extent side, otherwise along Y. Each piece yields a frame, a
    ''' displacement matrix (ByRef m3ds) and break lines (ByRef zigzag) on edges shared with a
    ''' neighbour. Pieces are capped at 100.
    ''' </summary>
    Public Shared Function CreateArranged(_e3d As Extents3d, p1 As Point3d, p2 As Point3d, ByRef zigzag As List(Of Polyline), ByRef m3ds As List(Of Matrix3d), HasPick As Boolean, p3 As Point3d, p4 As Point3d) As List(Of Polyline)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        Dim ed = doc.Editor()
        Dim db = doc.Database()
        ' Margin is the larger of 0.5% of the longer side and 10% of the shorter: a 1000 by 200
        ' drawing gives max(5, 20) = 20.
        Dim off = Math.Max(0.005 * Math.Max(_e3d.Width, _e3d.Height), 0.1 * Math.Min(_e3d.Width, _e3d.Height))
        Dim _e3d_off = Utils.GetOffset(_e3d, off)
        Dim Curves As New List(Of Polyline)
        ' A piece shorter than half the smaller side returns an empty list, so the caller creates
        ' nothing.
        If p1.DistanceTo(p2) < 0.5 * Math.Min(_e3d_off.Height, _e3d_off.Width) Then
            Return Curves
        End If
        Dim W3d3d = _e3d_off.MaxPoint.X - _e3d_off.MinPoint.X
        Dim H3d3d = _e3d_off.MaxPoint.Y - _e3d_off.MinPoint.Y
        Dim Min3d = Math.Min(W3d3d, H3d3d)
        Dim KTD2D_i = Math.Abs(p1.X - p2.X) > 0.005 * Min3d
        Dim dir As New Vector3d
        Dim Ktd = p1.GetVectorTo(p2)
        dir = Ktd.GetNormal
        Dim long_d2d As Double = p1.DistanceTo(p2)
        Dim _Zigzag As Boolean = CBool(GetSetting(AppName, "GhepKhung_vallaVan", "Zigzag", CStr(False)))
        Dim _Over As Double = CDbl(GetSetting(AppName, "GhepKhung_vallaVan", "Over", CStr(0)))
        ' Overlap over half the span is replaced by 20%: span 100 with Over 60 gives 20.
        If _Over > 0.5 * long_d2d Then
            _Over = 0.2 * long_d2d
        End If
        ' Both ends are pulled in by 1.5% and the far end also by the overlap: span 100 with Over
        ' 10 moves p1 by 1.5 and p2 by 11.5, giving a step length of 87.
        p1 += dir * long_d2d * 0.015
        p2 -= dir * (long_d2d * 0.015 + _Over)
        long_d2d = p1.DistanceTo(p2)
        If KTD2D_i Then
            Dim dirOne As Vector3d = Vector3d.XAxis * long_d2d
            ' Horizontal pieces are stacked downward at 1.2 times the extents' height, all
            ' anchored under p1.
            Dim dirMove As Vector3d = -H3d3d * Vector3d.YAxis * 1.2
            Dim Idx = 0
            ' With Pick on, break-line ends are shifted vertically by these amounts, taken from
            ' the picked points relative to the extents and the margin.
            Dim _y01 = -(_e3d.MinPoint.Y - Math.Min(p3.Y, p4.Y)) + off
            Dim _y02 = -(_e3d.MaxPoint.Y - Math.Max(p3.Y, p4.Y)) - off
            While Idx < 100 AndAlso (_e3d_off.MinPoint + Idx * dirOne).X < _e3d_off.MaxPoint.X - off + 0.001
                ' Each piece spans one step plus Over along X at full height, so neighbours
                ' overlap by Over.
                Dim _ext3d As New Extents3d(_e3d_off.MinPoint + Idx * dirOne, New Point3d(_e3d_off.MinPoint.X + _Over, _e3d_off.MaxPoint.Y, 0) + (Idx + 1) * dirOne)
                Dim pl = Tao_Thep.Curves.ToPolyline(_ext3d)
                Dim pl_EXT = pl.Bounds.Value
                Dim pl_Pt3d = New Point3d(pl_EXT.MinPoint.X, 0.5 * (pl_EXT.MinPoint.Y + pl_EXT.MaxPoint.Y), 0)
                ' Moves the frame's left-middle point to its layout slot; the same matrix is later
                ' applied to the block copy so drawing and frame stay aligned.
                Dim matrix As Matrix3d = Matrix3d.Displacement(pl_Pt3d.GetVectorTo(p1 + Idx * dirMove))
                pl.TransformBy(matrix)
                m3ds.Add(matrix)
                Dim pts = pl.Coordinates
                ' A break line goes on the trailing edge only when another piece follows, and on
                ' the leading edge only when Idx > 0.
                If (_e3d_off.MinPoint + (1 + Idx) * dirOne).X < _e3d_off.MaxPoint.X - off + 0.001 Then
                    Dim zigzagObj = If(HasPick, CreateZigzag(Tao_Thep.Coords.Move(pts(2), 0, _y02, 0), Tao_Thep.Coords.Move(pts(3), 0, _y01, 0), 0, 1), CreateZigzag(pts(2), pts(3)))
                    zigzag.Add(zigzagObj)
                    Dim zigzagPts = CreateZigzagPTS(pts(2), pts(3))
                    If _Zigzag Then
                        ' Only the four interior zigzag points are inserted; the insert index
                        ' grows with NumberOfVertices, so each point lands after the previous one.
                        For C2 = 1 To zigzagPts.Count - 1 - 1
                            pl.AddVertexAt(pl.NumberOfVertices - 2, New Point2d(zigzagPts(C2).X, zigzagPts(C2).Y), 0, 0, 0)
                        Next
                    End If
                End If
                If Idx > 0 Then
                    Dim zigzagObj = If(HasPick, CreateZigzag(Tao_Thep.Coords.Move(pts(0), 0, _y01, 0), Tao_Thep.Coords.Move(pts(1), 0, _y02, 0), 0, 1), CreateZigzag(pts(0), pts(1)))
                    zigzag.Add(zigzagObj)
                    Dim zigzagPts = CreateZigzagPTS(pts(0), pts(1))
                    If _Zigzag Then
                        For C2 = 1 To zigzagPts.Count - 1 - 1
                            pl.AddVertexAt(C2, New Point2d(zigzagPts(C2).X, zigzagPts(C2).Y), 0, 0, 0)
                        Next
                    End If
                End If
                Curves.Add(pl)
                Idx += 1
            End While

        Else
            ' Vertical pieces step downward from the top and are laid out to the right at 1.5
            ' times the extents' width.
            Dim dirOne As Vector3d = -long_d2d * Vector3d.YAxis
            Dim dirMove As Vector3d = W3d3d * Vector3d.XAxis * 1.5
            Dim Idx = 0
            Dim _x01 = -(_e3d.MinPoint.X - Math.Min(p3.X, p4.X)) + off
            Dim _x02 = -(_e3d.MaxPoint.X - Math.Max(p3.X, p4.X)) - off
            While Idx < 100 AndAlso (_e3d_off.MaxPoint + Idx * dirOne).Y > _e3d_off.MinPoint.Y + off - 0.001
                ' Each piece is one step plus Over tall, reaching Over above the previous piece's
                ' bottom.
                Dim _ext3d As New Extents3d(New Point3d(_e3d_off.MinPoint.X, _e3d_off.MaxPoint.Y - long_d2d, 0) + Idx * dirOne, New Point3d(_e3d_off.MaxPoint.X, _e3d_off.MaxPoint.Y + long_d2d + _Over, 0) + (Idx + 1) * dirOne)
                Dim pl = Tao_Thep.Curves.ToPolyline(_ext3d)
                Dim pl_EXT = pl.Bounds.Value
                ' Anchors the frame's top-middle point at p1 plus the piece's horizontal offset.
                Dim pl_Pt3d = New Point3d(0.5 * (pl_EXT.MinPoint.X + pl_EXT.MaxPoint.X), pl_EXT.MaxPoint.Y, 0)
                Dim matrix As Matrix3d = Matrix3d.Displacement(pl_Pt3d.GetVectorTo(p1 + Idx * dirMove))
                pl.TransformBy(matrix)
                m3ds.Add(matrix)
                Dim pts = pl.Coordinates
                If Idx > 0 Then
                    Dim zigzagObj = If(HasPick, CreateZigzag(Tao_Thep.Coords.Move(pts(1), _x01, 0, 0), Tao_Thep.Coords.Move(pts(2), _x02, 0, 0), 0, 1), CreateZigzag(pts(1), pts(2)))
                    zigzag.Add(zigzagObj)
                    If _Zigzag Then
                        Dim zigzagPts = CreateZigzagPTS(pts(1), pts(2))
                        For C2 = 1 To zigzagPts.Count - 1 - 1
                            pl.AddVertexAt(1 + C2, New Point2d(zigzagPts(C2).X, zigzagPts(C2).Y), 0, 0, 0)
                        Next
                    End If
                End If
                If (_e3d_off.MaxPoint + (1 + Idx) * dirOne).Y > _e3d_off.MinPoint.Y + off - 0.001 Then
                    Dim zigzagObj = If(HasPick, CreateZigzag(Tao_Thep.Coords.Move(pts(3), _x02, 0, 0), Tao_Thep.Coords.Move(pts(4), _x01, 0, 0), 0, 1), CreateZigzag(pts(3), pts(4)))
                    zigzag.Add(zigzagObj)
                    If _Zigzag Then
                        Dim zigzagPts = CreateZigzagPTS(pts(3), pts(4))
                        For C2 = 1 To zigzagPts.Count - 1 - 1
                            pl.AddVertexAt(pl.NumberOfVertices - 1, New Point2d(zigzagPts(C2).X, zigzagPts(C2).Y), 0, 0, 0)
                        Next
                    End If
                End If
                Curves.Add(pl)
                Idx += 1
            End While
        End If

        Return Curves
    End Function

    ''' <summary>
    ''' Appends the entity to the space and registers it with the transaction; the returned id is
    ''' valid only after the append.
    ''' </summary>
    Public Shared Function ToDatabase(pl As Entity, tr As Transaction, btr As BlockTableRecord) As ObjectId
        btr.AppendEntity(pl)
        tr.AddNewlyCreatedDBObject(pl, True)
        Return pl.ObjectId
    End Function


    ''' <summary>
    ''' Six points: start, 45% along, that point pushed sideways by 5% of the length, 55% pushed the
    ''' other way, 55%, end. For length 100 the positions along the line are 0, 45, 45, 55, 55, 100.
    ''' dextra extends both ends outward by that many 5% steps, so 1 gives -5 and 105.
    ''' </summary>
    Public Shared Function CreateZigzagPTS(pt1 As Point3d, pt2 As Point3d, Optional _d As Double = 0, Optional dextra As Double = 0) As Point3dCollection
        Dim pd As Double = 0.05 * If(_d = 0, pt1.DistanceTo(pt2), _d)
        Dim Vec1 = pt1.GetVectorTo(pt2).GetNormal * pd
        Dim Vec2 = Vec1.RotateBy(Math.PI / 2, Vector3d.ZAxis)
        Dim pts As New Point3dCollection From {pt1 - Vec1 * dextra,
               pt1 + Vec1 * 4.5 * 2,
               pt1 + Vec1 * 4.5 * 2 + Vec2,
               pt1 + Vec1 * 5.5 * 2 - Vec2,
               pt1 + Vec1 * 5.5 * 2,
               pt2 + Vec1 * dextra
            }
        Return pts
    End Function

    ''' <summary>
    ''' Break-line polyline built from CreateZigzagPTS; color 8 matches the cloned block references.
    ''' </summary>
    Public Shared Function CreateZigzag(pt1 As Point3d, pt2 As Point3d, Optional d As Double = 0, Optional dextra As Double = 0) As Polyline
        Dim pts As Point3dCollection = CreateZigzagPTS(pt1, pt2, d, dextra)
        Dim pl = pts.FromVertexs
        pl.ColorIndex = 8
        Return pl
    End Function

End Class
