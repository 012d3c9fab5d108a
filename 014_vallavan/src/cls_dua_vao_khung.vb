' Splits a selected drawing into strips and lays them out as clipped copies. TaoGhepKhung collects
' the selection, two cut points and options, and builds one block from the selection. It then
' inserts one copy of that block per displacement matrix that CreateArranged returns. After
' commit, each copy is clipped with XCLIP to its paired boundary polyline. The Zigzag, Khung and
' Over options persist through GetSetting/SaveSetting under AppName, and CreateArranged rereads
' Zigzag and Over from there, so the prompt loop saves them before it calls that function.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Public Class cls_dua_vao_khung
    ''' <summary>
    ''' Settings key shared by both methods, so a value saved during prompting is what
    ''' CreateArranged later reads back.
    ''' </summary>
    Const AppName As String = "GHEPKHUNG_SXCAD"
    ''' <summary>
    ''' Registers the GHK_SXCAD command; the instance method only delegates to the shared routine.
    ''' </summary>
    <CommandMethod("GHK_SXCAD")> _
    Public Sub Ghep_Khung_Dam_Cot()
        TaoGhepKhung()
    End Sub
    Public Shared Sub TaoGhepKhung()
        Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = dwg.Editor
        Dim db As Database = dwg.Database
        ed.WriteMessage(vbCr + "Chia và ghép bản vẽ vào khung tên.")
        Dim pr As PromptSelectionResult = ed.GetSelection()
        If pr.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        'Zigzag
        Dim pointOpts = New PromptPointOptions(vbLf + "Chọn điểm đầu tiên: ")
        pointOpts.Keywords.Add("Zigzag")
        pointOpts.Keywords.Add("Pick")
        pointOpts.Keywords.Add("Over")
        pointOpts.Keywords.Add("Khung")
        pointOpts.Keywords.Default = "Pick"
        ' GetSetting returns a string that is implicitly converted to Boolean or Double; the
        ' defaults apply until a value has been saved.
        Dim HasZigZag As Boolean = GetSetting(AppName, "GhepKhung_sxCAD", "Zigzag", False)
        Dim HasDoKhung As Boolean = GetSetting(AppName, "GhepKhung_sxCAD", "Khung", False)
        Dim OverLimit As Double = GetSetting(AppName, "GhepKhung_sxCAD", "Over", 0)

        ' GetPoint returns UCS coordinates, so every picked point is transformed by this matrix
        ' into world coordinates before it is used for geometry.
        Dim prinfo = Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem


        Dim ppr As PromptPointResult = ed.GetPoint(pointOpts)
        Dim HasPick As Boolean = False
        Dim p1 As Point3d = Point3d.Origin
        Dim p2 As Point3d = Point3d.Origin
        ' Each keyword branch acts and then re-prompts at the end of the loop; only a real point
        ' leaves the loop with status OK.
        While ppr.Status = PromptStatus.Keyword
            ' Pick records the two world points p1 and p2 that set how far the separator zigzags
            ' extend; any status other than OK at either prompt ends the command.
            If ppr.StringResult = "Pick" Then
                Dim pointOpts2 = New PromptPointOptions(vbLf + "Chọn điểm đầu Zigzag: ")
                pointOpts2.AllowNone = True
                Dim ppr2 = ed.GetPoint(pointOpts2)
                If ppr2.Status = PromptStatus.OK Then
                    p1 = ppr2.Value.TransformBy(prinfo)
                    pointOpts2 = New PromptPointOptions(vbLf + "Chọn điểm thứ hai Zigzag: ")
                    pointOpts2.AllowNone = True
                    ppr2 = ed.GetPoint(pointOpts2)
                    If ppr2.Status = PromptStatus.OK Then
                        p2 = ppr2.Value.TransformBy(prinfo)
                        HasPick = True
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            ElseIf ppr.StringResult = "Over" Then
                Dim dbo As New PromptDistanceOptions(vbLf + "Chọn khoảng chồng đoạn chia.")
                dbo.AllowNone = True
                dbo.AllowNegative = False
                dbo.DefaultValue = OverLimit
                dbo.UseDefaultValue = True
                Dim dbr As PromptDoubleResult = ed.GetDistance(dbo)
                ' Cancel leaves the loop with ppr still holding Keyword status, so the status
                ' check after the loop ends the command too; any status other than OK or Cancel
                ' ends it directly.
                If dbr.Status = PromptStatus.Cancel Then
                    Exit While
                ElseIf dbr.Status = PromptStatus.OK Then
                    OverLimit = dbr.Value
                    SaveSetting(AppName, "GhepKhung_sxCAD", "Over", OverLimit)
                Else
                    Exit Sub
                End If
            ElseIf ppr.StringResult = "Zigzag" Then
                ' Toggles are saved at once because CreateArranged reads Zigzag from the settings,
                ' not from this local.
                HasZigZag = Not (HasZigZag)
                SaveSetting(AppName, "GhepKhung_sxCAD", "Zigzag", HasZigZag)
                ed.WriteMessage(vbCr & "Zigzag=" & If(HasZigZag, "ON", "OFF"))
            ElseIf ppr.StringResult = "Khung" Then
                HasDoKhung = Not (HasDoKhung)
                SaveSetting(AppName, "GhepKhung_sxCAD", "Khung", HasDoKhung)
                ed.WriteMessage(vbCr & "Khung=" & If(HasDoKhung, "ON", "OFF"))
            End If
            ppr = ed.GetPoint(pointOpts)
        End While
        If ppr.Status <> PromptStatus.OK Then Exit Sub
        Dim pt1 = ppr.Value.TransformBy(prinfo)
        pointOpts = New PromptPointOptions(vbLf + "Chọn điểm thứ 2: ")
        ' The base point stays in UCS, as the prompt itself expects, so the rubber band starts at
        ' the first pick.
        pointOpts.BasePoint = ppr.Value
        pointOpts.UseBasePoint = True
        ppr = ed.GetPoint(pointOpts)

        While ppr.Status = PromptStatus.Keyword
            Dim pio As New PromptDoubleOptions(vbLf + "Chọn khoảng chồng lấn")
            pio.AllowNone = True
            pio.AllowNegative = False
            pio.DefaultValue = OverLimit
            Dim pir As PromptDoubleResult = ed.GetDouble(pio)
            If pir.Status = PromptStatus.Cancel Then
                Exit While
            ElseIf pir.Status = PromptStatus.OK Then
                OverLimit = pir.Value
                SaveSetting(AppName, "GhepKhung_sxCAD", "Over", OverLimit)
            Else
                Exit Sub
            End If
            ppr = ed.GetPoint(pointOpts)
        End While
        If ppr.Status <> PromptStatus.OK Then Exit Sub
        Dim pt2 = ppr.Value.TransformBy(prinfo)
        ' Cut points less than one drawing unit apart end the command.
        If pt1.DistanceTo(pt2) < 1 Then Exit Sub
        ' Maps each inserted block reference id to its boundary polyline id; XCLIP consumes these
        ' pairs after the transaction commits.
        Dim blockReferences As New Dictionary(Of ObjectId, ObjectId)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' Output goes to whichever space is current.
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            'Lấy norlazo ko gian của các đối tượng
            Dim extend3ds As New Extents3d
            Dim objects As New List(Of Entity)
            ' The block is built from every selected id, including entities skipped below for
            ' lacking bounds.
            Dim ids As New ObjectIdCollection(pr.Value.GetObjectIds)

            For Each selectedId As SelectedObject In pr.Value
                Dim ent As Entity = TryCast(tr.GetObject(selectedId.ObjectId, OpenMode.ForRead), Entity)
                ' Entities without bounds add nothing to the extents that size the strips.
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then
                    Continue For
                End If
                'DY CHU: toa do ky tu lay theo minpoint, vi vay se khong norlazo phu duoc cac ky tu nho hon
                'Do do de tinh toan cho dung can de huong ky tu theo trung tam.
                Dim mt = TryCast(ent, MText)
                If mt IsNot Nothing Then
                    extend3ds.AddPoint(mt.Location)
                Else
                    extend3ds.AddExtents(ent.Bounds.Value)
                End If
            Next
            'Create BR INSERT, mới chỉ Lưu banref
            Dim brName As String = ""
            Dim br As ObjectId = Utils.NewBlockTableRecord(ids, extend3ds.MinPoint, brName)
            ' Template reference at the extents' lower-left corner; it is never appended, only
            ' cloned once per strip and disposed after the loop.
            Dim banref1 As New BlockReference(extend3ds.MinPoint, br)
            banref1.ColorIndex = 8
            Dim zigzag As New List(Of Polyline)
            Dim m3ds As New List(Of Matrix3d)
            ' polylines(i) and m3ds(i) are added in the same loop iteration, so index i pairs a
            ' boundary with the matrix that placed it.
            Dim polylines As List(Of Polyline) = CreateArranged(extend3ds, pt1, pt2, zigzag, m3ds, HasPick, p1, p2)
            For Each pline In zigzag
                ToDatabase(pline, tr, btr)
            Next
            ' When CreateArranged returns early, m3ds is empty and nothing is inserted.
            For i As Integer = 0 To m3ds.Count - 1
                'CỨ BLOCKREF qua Matrix-> nó bằng ENT->ADD
                Dim bref = TryCast(banref1.Clone, BlockReference)
                bref.TransformBy(m3ds(i))
                'DẶT BREF vào database
                blockReferences.Add(ToDatabase(bref, tr, btr), ToDatabase(polylines(i), tr, btr))

            Next
            banref1.Dispose()
            tr.Commit()
        End Using
        ' NOMUTT is set to 1 while the scripted XCLIP runs and set back to 0 once the loop ends.
        Core.Application.SetSystemVariable("NOMUTT", 1)


        For Each kvp In blockReferences

            ' Runs XCLIP on the block reference, answering its prompts to create a new clip whose
            ' boundary is the selected paired polyline.
            mdl_command_khung.CommandOld(ed, "_XCLIP", kvp.Key, "", "_NEW", "_SELECT", kvp.Value)
            ' Boundaries stay in the drawing only when Khung is on.
            If Not HasDoKhung Then
                Utils.Delete(kvp.Value)
            End If
        Next
        Core.Application.SetSystemVariable("NOMUTT", 0)

        ed.WriteMessage(vbLf + "Create new " & blockReferences.Count & " object(s).")

    End Sub
    ''' <summary>
    ''' Returns one boundary per strip. It fills zigzag with separator marks and m3ds with one
    ''' displacement per strip. p1 and p2 set the cut length and direction; p3 and p4 are used only
    ''' when HasPick is true.
    ''' </summary>
    Public Shared Function CreateArranged(ByVal _e3d As Extents3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByRef zigzag As List(Of Polyline), ByRef m3ds As List(Of Matrix3d), ByVal HasPick As Boolean, ByVal p3 As Point3d, ByVal p4 As Point3d) As List(Of Polyline)
        Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = dwg.Editor
        Dim db As Database = dwg.Database
        ''Trên
        Const hs_dt_tren = 0.005
        Const hs_dt_chen_it_nhat = 0.1
        ''Tính khoảng offset theo diện tích norlazo
        Dim doffset = Math.Max(hs_dt_tren * Math.Max(Utils.Width(_e3d), Utils.Height(_e3d)), hs_dt_chen_it_nhat * Math.Min(Utils.Width(_e3d), Utils.Height(_e3d)))
        Dim extend3d As Extents3d = Utils.GetOffset(_e3d, doffset)
        ''Điểm cuối là GMAX
        Dim polylines As New List(Of Polyline)
        ' A cut shorter than half the smaller padded side returns an empty list and leaves m3ds
        ' empty.
        If p1.DistanceTo(p2) < 0.5 * Math.Min(Utils.Height(extend3d), Utils.Width(extend3d)) Then
            Return polylines
        End If
        Dim w As Double = extend3d.MaxPoint.X - extend3d.MinPoint.X
        Dim h As Double = extend3d.MaxPoint.Y - extend3d.MinPoint.Y
        Dim ff As Double
        ff = Math.Min(w, h)
        ' Example: with a smaller side of 240, the points must differ in X by more than 1.2 to cut
        ' horizontally; otherwise the cut is vertical.
        Dim isCutNgang = (Math.Abs(p1.X - p2.X)) > 0.005 * ff
        Dim vtdoan As Vector3d = (p2 - p1).GetNormal
        Dim doan As Double = p1.DistanceTo(p2)
        Dim HasZigZag As Boolean = GetSetting(AppName, "GhepKhung_sxCAD", "Zigzag", False)

        Dim OverLimit As Double = GetSetting(AppName, "GhepKhung_sxCAD", "Over", 0)
        ' Example: a strip length of 100 with Over = 60 exceeds 50, so the overlap becomes 20.
        If OverLimit > 0.5 * doan Then OverLimit = 0.2 * doan
        ' Example: doan 100 and Over 10 move p1 forward 1.5 and p2 back 11.5, leaving a strip step
        ' of 87.
        p1 += vtdoan * doan * 0.015
        p2 -= vtdoan * (doan * 0.015 + OverLimit)
        doan = p1.DistanceTo(p2)
        If isCutNgang Then
            'Cắt Ngang
            Dim vtngang As Vector3d, vtdoc As Vector3d, maxX As Integer, minY As Double, maxY As Double
            vtngang = doan * Vector3d.XAxis
            vtdoc = -h * Vector3d.YAxis * 1.2
            maxX = 0
            ' These are the distances from the original extents to the picked zigzag limits,
            ' padded by doffset; they stretch the separators when HasPick is set.
            minY = -(_e3d.MinPoint.Y - Math.Min(p3.Y, p4.Y)) + doffset
            maxY = -(_e3d.MaxPoint.Y - Math.Max(p3.Y, p4.Y)) - doffset
            ' Strips advance by doan along X until a strip starts past the right edge minus
            ' doffset, with a cap of 100 strips.
            While maxX < 100 AndAlso (extend3d.MinPoint + vtngang * maxX).X < (extend3d.MaxPoint.X - doffset) + 0.001
                ' Strip k spans X from min+k*doan to min+(k+1)*doan+OverLimit over the full
                ' height, so neighbours overlap by OverLimit.
                Dim extend31 As New Extents3d(extend3d.MinPoint + vtngang * maxX, New Point3d(extend3d.MinPoint.X + OverLimit, extend3d.MaxPoint.Y, 0) + (maxX + 1) * vtngang)
                Dim newLine = Curves.ToPolyline(extend31)
                Dim extend32 = newLine.Bounds.Value
                Dim p0 As New Point3d(extend32.MinPoint.X, 0.5 * (extend32.MinPoint.Y + extend32.MaxPoint.Y), 0)
                ' The strip's left-middle point moves to p1, lowered by k*1.2*h, so copies stack
                ' downward; the same matrix later moves the block copy.
                Dim matr1 = Matrix3d.Displacement(p0.GetVectorTo(p1 + maxX * vtdoc))
                newLine.TransformBy(matr1)
                m3ds.Add(matr1)
                Dim ps = Coords.Coordinates(newLine)
                ' A separator is drawn on ps(2)-ps(3) only when another strip follows, and on
                ' ps(0)-ps(1) only after the first strip, so the outer ends stay plain.
                If (extend3d.MinPoint + (1 + maxX) * vtngang).X < (extend3d.MaxPoint.X - doffset) + 0.001 Then
                    ' With HasPick, the ends are shifted to the picked range and dextra = 1
                    ' extends the zigzag one step past each end.
                    Dim zz1 = If(HasPick, CreateZigzag(Coords.Move(ps(2), 0, maxY, 0), Coords.Move(ps(3), 0, minY, 0), 0, 1), CreateZigzag(ps(2), ps(3), 0, 0))
                    zigzag.Add(zz1)
                    Dim ps1 = CreateZigzagPTS(ps(2), ps(3), 0, 0)
                    ' Separators are always drawn; Zigzag only decides whether the notch is also
                    ' spliced into the clip boundary, skipping its two end points.
                    If HasZigZag Then
                        For i As Integer = 1 To ps1.Count - 1 - 1
                            newLine.AddVertexAt(newLine.NumberOfVertices - 2, New Point2d(ps1(i).X, ps1(i).Y), 0, 0, 0)
                        Next
                    End If
                End If
                If maxX > 0 Then
                    Dim zz0 = If(HasPick, CreateZigzag(Coords.Move(ps(0), 0, minY, 0), Coords.Move(ps(1), 0, maxY, 0), 0, 1), CreateZigzag(ps(0), ps(1), 0, 0))
                    zigzag.Add(zz0)
                    Dim ps0 = CreateZigzagPTS(ps(0), ps(1), 0, 0)
                    If HasZigZag Then
                        For i As Integer = 1 To ps0.Count - 1 - 1
                            newLine.AddVertexAt(i, New Point2d(ps0(i).X, ps0(i).Y), 0, 0, 0)
                        Next
                    End If
                End If
                polylines.Add(newLine)
                maxX += 1
            End While
        Else
            'CẮT DỌC
            ''Điểm cuối là theo YMIN
            Dim vtdoc As Vector3d, vtngang As Vector3d, ymax As Integer, minX As Double, maxX As Double
            ' Strips step down by doan, and each copy is placed 1.5*w to the right of the previous
            ' one.
            vtdoc = -doan * Vector3d.YAxis
            vtngang = w * Vector3d.XAxis * 1.5
            ymax = 0
            minX = -(_e3d.MinPoint.X - Math.Min(p3.X, p4.X)) + doffset
            maxX = -(_e3d.MaxPoint.X - Math.Max(p3.X, p4.X)) - doffset
            While ymax < 100 AndAlso (extend3d.MaxPoint + ymax * vtdoc).Y > (extend3d.MinPoint.Y + doffset) - 0.001
                ' Strip k spans Y from top-(k+1)*doan up to top-k*doan+OverLimit, so each strip
                ' overlaps upward into the previous one.
                Dim extend32 As New Extents3d(New Point3d(extend3d.MinPoint.X, extend3d.MaxPoint.Y - doan, 0) + ymax * vtdoc, New Point3d(extend3d.MaxPoint.X, extend3d.MaxPoint.Y + doan + OverLimit, 0) + (ymax + 1) * vtdoc)
                Dim newLine2 = Curves.ToPolyline(extend32)
                Dim extend33 = newLine2.Bounds.Value
                ' The strip's top-middle point moves to p1, shifted right by k*1.5*w.
                Dim p0 As New Point3d(0.5 * (extend33.MinPoint.X + extend33.MaxPoint.X), extend33.MaxPoint.Y, 0)
                Dim matr1 = Matrix3d.Displacement(p0.GetVectorTo(p1 + ymax * vtngang))
                newLine2.TransformBy(matr1)
                m3ds.Add(matr1)
                Dim ps = Coords.Coordinates(newLine2)
                If ymax > 0 Then
                    Dim zz0 = If(HasPick, CreateZigzag(Coords.Move(ps(1), minX, 0, 0), Coords.Move(ps(2), maxX, 0, 0), 0, 1), CreateZigzag(ps(1), ps(2), 0, 0))
                    zigzag.Add(zz0)
                    If HasZigZag Then
                        Dim ps1 = CreateZigzagPTS(ps(1), ps(2), 0, 0)
                        For i As Integer = 1 To ps1.Count - 1 - 1
                            newLine2.AddVertexAt(1 + i, New Point2d(ps1(i).X, ps1(i).Y), 0, 0, 0)
                        Next
                    End If
                End If
                ' The lower separator is drawn only when another strip follows.
                If (extend3d.MaxPoint + (1 + ymax) * vtdoc).Y > (extend3d.MinPoint.Y + doffset) - 0.001 Then
                    'Xet vong 1 phía trên lặp lại-> ko cần xét
                    Dim zz1 = If(HasPick, CreateZigzag(Coords.Move(ps(3), maxX, 0, 0), Coords.Move(ps(4), minX, 0, 0), 0, 1), CreateZigzag(ps(3), ps(4), 0, 0))
                    zigzag.Add(zz1)
                    If HasZigZag Then
                        Dim ps1 = CreateZigzagPTS(ps(3), ps(4), 0, 0)
                        For i As Integer = 1 To ps1.Count - 1 - 1
                            newLine2.AddVertexAt(newLine2.NumberOfVertices - 1, New Point2d(ps1(i).X, ps1(i).Y), 0, 0, 0)
                        Next
                    End If
                End If
                polylines.Add(newLine2)
                ymax += 1
            End While
        End If
        Return polylines
    End Function
    ''' <summary>
    ''' Appends the entity to the given owner and registers it with the transaction, which the
    ''' caller must commit.
    ''' </summary>
    Public Shared Function ToDatabase(ByVal pl As Entity, ByVal tr As Transaction, ByVal btr As BlockTableRecord) As ObjectId
        btr.AppendEntity(pl)
        tr.AddNewlyCreatedDBObject(pl, True)
        Return pl.ObjectId
    End Function

    ''' <summary>
    ''' Builds six points along pt1-pt2 with a step of 5% of the length, or of _d when it is given.
    ''' Example, length 100: step 5, points at 0, 45, 45 offset one step sideways, 55 offset the
    ''' other way, 55 and 100, so the notch sits in the middle tenth.
    ''' </summary>
    Public Shared Function CreateZigzagPTS(ByVal pt1 As Point3d, ByVal pt2 As Point3d, Optional ByVal _d As Double = 0, Optional ByVal dextra As Double = 0) As Point3dCollection
        Dim Hs As Double = 0.05
        'HS=0.05->sửa lại kích thước 2line zig-zag là 9
        Dim _Hs As Double = Hs * If(_d = 0, pt1.DistanceTo(pt2), _d)
        Dim vt As Vector3d = pt1.GetVectorTo(pt2).GetNormal * _Hs
        ' The perpendicular offset is the step vector rotated 90 degrees about Z.
        Dim vt1 As Vector3d = vt.RotateBy(Math.PI * 0.5, Vector3d.ZAxis)
        Dim pts As New Point3dCollection
        ' dextra pushes both end points outward by that many steps.
        pts.Add(pt1 - dextra * vt)
        pts.Add(pt1 + 4.5 * vt * 2)
        pts.Add(pt1 + 4.5 * vt * 2 + vt1)
        pts.Add(pt1 + 5.5 * vt * 2 - vt1)
        pts.Add(pt1 + 5.5 * vt * 2)
        pts.Add(pt2 + dextra * vt)
        Return pts
    End Function

    Public Shared Function CreateZigzag(ByVal pt1 As Point3d, ByVal pt2 As Point3d, Optional ByVal d As Double = 0, Optional ByVal dextra As Double = 0) As Polyline
        Dim pts = CreateZigzagPTS(pt1, pt2, d, dextra)
        Dim zz As Polyline = Curves.FromVertexs(pts)
        ' Colour 8 matches the block copies.
        zz.ColorIndex = 8
        Return zz
    End Function
End Class
