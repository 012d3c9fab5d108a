' Draws a structural grid into an AutoCAD block table record: grid lines on the axis layer tagged
' with axis xdata, a labelled bubble at each end, and chained plus overall rotated dimensions on
' both sides. DrawGridAxes picks the oblique path when the grid carries explicit GridLine
' segments, otherwise the orthogonal path built from the AxesX and AxesY coordinate lists. Both
' paths take their offsets, text height, dimension style and scale factor from the same scale
' value, and both use InsertBubble, AddTextCenter and AddDimLine. Every entity is appended to the
' given record and registered with the caller's transaction, which the caller must commit.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace KHUNG_BTCT_3D
Module ExportGridLinesModule

    ' ==========================================================
    ' === DRAW AUTOCAD LINES + DIMENSIONS + BUBBLES ===
    ' ==========================================================
    Public Sub DrawGridAxes(grid As GridSystem, origin As Point3d, sc As Double,
                             tr As Transaction, btr As BlockTableRecord, db As Database)
        ' Any GridLine segment switches the whole grid to the oblique path, where AxesX and AxesY
        ' serve only for names and extents.
        If grid.GridLines.Count > 0 Then
            DrawOblique(grid, origin, sc, tr, btr, db)
        Else
            DrawOrthogonal(grid, origin, sc, tr, btr, db)
        End If
    End Sub

    Private Sub DrawOrthogonal(grid As GridSystem, origin As Point3d, sc As Double,
                                tr As Transaction, btr As BlockTableRecord, db As Database)
        Dim cdThem As Double = GetCdThem(sc)
        Dim kc_t As Double = GetKcT(sc)
        Dim kc_k As Double = GetKcK(sc)
        Dim kc12 As Double = GetKc12(sc)
        Dim textH As Double = GetTextH(sc)
        Dim dimSt As ObjectId = GetDimStyleId(db, sc)
        Dim sf As Double = GetSF(sc)

        ' Each axis family spans the extent of the other, so both lists are needed; if either is
        ' empty nothing is drawn.
        If grid.AxesX.Count = 0 OrElse grid.AxesY.Count = 0 Then Exit Sub

        ' Extents come from the last coordinates, so both lists are expected in ascending order
        ' and measured from the origin. Horizontal lines span Lx, from the last vertical axis, and
        ' vertical lines span Ly, from the last horizontal axis.
        Dim Lx As Double = grid.AxesY.Last().Coordinate
        Dim Ly As Double = grid.AxesX.Last().Coordinate

        ' Trục ngang (AxesX)
        For i As Integer = 0 To grid.AxesX.Count - 1
            Dim axis = grid.AxesX(i)
            Dim tungDo As Double = origin.Y + axis.Coordinate

            ' Each line runs cdThem past both outermost axes. For example, Lx = 12000 gives a line
            ' from origin.X - cdThem to origin.X + 12000 + cdThem.
            Dim lnGrid As New Line(New Point3d(origin.X - cdThem, tungDo, 0),
                              New Point3d(origin.X + Lx + cdThem, tungDo, 0))
            SetLayer(lnGrid, LA_TRUC())
            lnGrid.LinetypeScale = 30 * sf
            btr.AppendEntity(lnGrid) : tr.AddNewlyCreatedDBObject(lnGrid, True)
            ' The xdata under MIVELIA.MBD.GRI stores the axis name and a base point on the axis, which
            ' marks this line as a named grid axis.
            Call AddXdata(lnGrid, "MIVELIA.MBD.GRI", axis.Name, 0, New Point3d(origin.X, tungDo, 0))

            ' Bubbles
            InsertBubble("TX2", origin.X - kc12 - kc_t + 125 * sf, tungDo, sc, tr, btr, db)
            InsertBubble("TX2", origin.X + Lx + kc12 + 125 * sf, tungDo, sc, tr, btr, db)
            AddTextCenter(axis.Name, origin.X - kc12 - kc_t * 0.5, tungDo, textH, tr, btr)
            AddTextCenter(axis.Name, origin.X + Lx + kc12 + kc_t * 0.5, tungDo, textH, tr, btr)

            ' Dim X (giữa các trục ngang liên tiếp)
            If i < grid.AxesX.Count - 1 Then
                ' Chained dimensions measure the gap to the next axis on both sides, and the last
                ' axis adds none. Axes at 0, 6000 and 12000 give 6000 and 6000 on each side, and
                ' the overall dimension adds 12000 further out.
                Dim tungDo_next As Double = origin.Y + grid.AxesX(i + 1).Coordinate
                ' Vertical dimensions use rotation pi/2. The measured points sit at origin.X -
                ' kc_t and the dimension line sits at origin.X - kc_k.
                AddDimLine(origin.X - kc_t, tungDo, origin.X - kc_t, tungDo_next, Math.PI / 2, origin.X - kc_k, dimSt, tr, btr)
                AddDimLine(origin.X + Lx + kc_t, tungDo, origin.X + Lx + kc_t, tungDo_next, Math.PI / 2, origin.X + Lx + kc_k, dimSt, tr, btr)
            End If
        Next

        ' Dim A (toàn bộ chiều cao trục ngang)
        If grid.AxesX.Count > 1 Then
            ' The overall dimension line sits at the kc12 offset, apart from the chained row at
            ' kc_k. It is drawn only when at least two axes exist.
            AddDimLine(origin.X - kc_t, origin.Y, origin.X - kc_t, origin.Y + Ly, Math.PI / 2, origin.X - kc12, dimSt, tr, btr)
            AddDimLine(origin.X + Lx + kc_t, origin.Y, origin.X + Lx + kc_t, origin.Y + Ly, Math.PI / 2, origin.X + Lx + kc12, dimSt, tr, btr)
        End If

        ' Trục dọc (AxesY)
        For i As Integer = 0 To grid.AxesY.Count - 1
            Dim axis = grid.AxesY(i)
            Dim hoanhDo As Double = origin.X + axis.Coordinate

            Dim lnGrid As New Line(New Point3d(hoanhDo, origin.Y - cdThem, 0),
                              New Point3d(hoanhDo, origin.Y + Ly + cdThem, 0))
            SetLayer(lnGrid, LA_TRUC())
            lnGrid.LinetypeScale = 30 * sf
            btr.AppendEntity(lnGrid) : tr.AddNewlyCreatedDBObject(lnGrid, True)
            ' The xdata base point lies on origin.Y, not at the extended start of the line.
            Call AddXdata(lnGrid, "MIVELIA.MBD.GRI", axis.Name, 0, New Point3d(hoanhDo, origin.Y, 0))

            ' Bubbles
            InsertBubble("TY2", hoanhDo, origin.Y - kc12 - 125 * sf, sc, tr, btr, db)
            InsertBubble("TY2", hoanhDo, origin.Y + Ly + kc_t + kc12 - 125 * sf, sc, tr, btr, db)
            AddTextCenter(axis.Name, hoanhDo, origin.Y - kc12 - kc_t * 0.5, textH, tr, btr)
            AddTextCenter(axis.Name, hoanhDo, origin.Y + Ly + kc12 + kc_t * 0.5, textH, tr, btr)

            ' Dim Y (giữa các trục dọc liên tiếp)
            If i < grid.AxesY.Count - 1 Then
                Dim hoanhDo_next As Double = origin.X + grid.AxesY(i + 1).Coordinate
                AddDimLine(hoanhDo, origin.Y - kc_t, hoanhDo_next, origin.Y - kc_t, 0, origin.Y - kc_k, dimSt, tr, btr)
                AddDimLine(hoanhDo, origin.Y + Ly + kc_t, hoanhDo_next, origin.Y + Ly + kc_t, 0, origin.Y + Ly + kc_k, dimSt, tr, btr)
            End If
        Next

        ' Dim B (toàn bộ chiều rộng trục dọc)
        If grid.AxesY.Count > 1 Then
            AddDimLine(origin.X, origin.Y - kc_t, origin.X + Lx, origin.Y - kc_t, 0, origin.Y - kc12, dimSt, tr, btr)
            AddDimLine(origin.X, origin.Y + Ly + kc_t, origin.X + Lx, origin.Y + Ly + kc_t, 0, origin.Y + Ly + kc12, dimSt, tr, btr)
        End If
    End Sub

    Private Sub DrawOblique(grid As GridSystem, origin As Point3d, sc As Double,
                             tr As Transaction, btr As BlockTableRecord, db As Database)
        Dim cdThem As Double = GetCdThem(sc)
        Dim kc_t As Double = GetKcT(sc)
        Dim kc_k As Double = GetKcK(sc)
        Dim kc12 As Double = GetKc12(sc)
        Dim textH As Double = GetTextH(sc)
        Dim dimSt As ObjectId = GetDimStyleId(db, sc)
        Dim sf As Double = GetSF(sc)

        ' ---------------- NHÓM ĐƯỜNG THẲNG ----------------
        Dim xLines As List(Of GridLine) = grid.GridLines.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position).ToList()
        ' Segments are split by IsXType and sorted by Position, so index 0 of each list holds the
        ' smallest position. That value becomes the shift that brings the first axis of each
        ' family to the origin.
        Dim yLines As List(Of GridLine) = grid.GridLines.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position).ToList()

        ' Both families are needed; if either is empty nothing is drawn.
        If xLines.Count = 0 OrElse yLines.Count = 0 Then Exit Sub

        Dim ax As Double = xLines(0).Position ' min pos cua xType
        Dim ay As Double = yLines(0).Position ' min pos cua yType

        ' Segments with the same Position form one group, and only the group's first segment is
        ' drawn. Duplicates therefore collapse into a single line, bubble pair and label.
        Dim xGroups = xLines.GroupBy(Function(g) g.Position).OrderBy(Function(grp) grp.Key).ToList()
        Dim yGroups = yLines.GroupBy(Function(g) g.Position).OrderBy(Function(grp) grp.Key).ToList()

        ' Last() throws when AxesX or AxesY is empty, so this path still needs both lists filled.
        ' Here Ly, from the last vertical axis, is the horizontal extent used on the right side,
        ' and Lx is the vertical extent used on the top side.
        Dim Ly As Double = grid.AxesY.Last().Coordinate
        Dim Lx As Double = grid.AxesX.Last().Coordinate

        ' =========================================================
        ' 1. GRID XType — chạy NGANG → trụ CHIỀU CAO (Oy) tương ứng
        ' =========================================================
        For i As Integer = 0 To xGroups.Count - 1
            Dim proto = xGroups(i).First()

            ' Every segment is shifted by the same ax and ay before being passed to ToAcadObl with
            ' the origin, so the whole family keeps its relative layout.
            Dim p0 = ToAcadObl(proto.X1 - ax, proto.Y1 - ay, origin)
            Dim p1 = ToAcadObl(proto.X2 - ax, proto.Y2 - ay, origin)

            Dim e = p1 - p0
            ' Segments shorter than one unit are dropped. That group then gets no line, bubbles,
            ' labels or dimension to the next group, although the previous group's dimension still
            ' ends at its position.
            If e.Length < 1 Then Continue For

            Dim en = e.GetNormal()
            Dim grp_pos As Double = xGroups(i).Key - ax
            ' The group takes the name of the first AxesX axis whose coordinate lies within 50
            ' units of the shifted position; a group at 6020, for example, matches an axis at
            ' 6000. Without a match the segment's own name is used.
            Dim ax_match As GridAxis = grid.AxesX.FirstOrDefault(Function(a) Math.Abs(a.Coordinate - grp_pos) < 50)

            Dim gn As String = If(ax_match IsNot Nothing, ax_match.Name, proto.Name)

            Dim ln As New Line(p0 - en * cdThem, p1 + en * cdThem)
            SetLayer(ln, LA_TRUC())
            ln.LinetypeScale = 30 * sf
            btr.AppendEntity(ln) : tr.AddNewlyCreatedDBObject(ln, True)
            Call AddXdata(ln, "MIVELIA.MBD.GRI", gn, 0, p0)

            ' Bubbles
            Dim scr As Double = origin.Y + grp_pos ' tung do
            ' Bubbles, labels and dimensions follow the group position along straight rows, not
            ' the ends of the slanted line.
            InsertBubble("TX2", origin.X - kc12 - kc_t + 125 * sf, scr, sc, tr, btr, db)
            InsertBubble("TX2", origin.X + Ly + kc12 + 125 * sf, scr, sc, tr, btr, db)
            AddTextCenter(gn, origin.X - kc12 - kc_t * 0.5, scr, textH, tr, btr)
            AddTextCenter(gn, origin.X + Ly + kc12 + kc_t * 0.5, scr, textH, tr, btr)

            ' Dim 
            If i < xGroups.Count - 1 Then
                Dim nxt As Double = origin.Y + (xGroups(i + 1).Key - ax)
                AddDimLine(origin.X - kc_t, scr, origin.X - kc_t, nxt, Math.PI / 2, origin.X - kc_k, dimSt, tr, btr)
                AddDimLine(origin.X + Ly + kc_t, scr, origin.X + Ly + kc_t, nxt, Math.PI / 2, origin.X + Ly + kc_k, dimSt, tr, btr)
            End If
        Next

        ' Dim A (toàn bộ chiều cao trục xType — trục ngang): ya→yb, đặt bên TRÁI
        If xGroups.Count > 1 Then
            ' After the shift by ax, the overall span starts at origin.Y and runs to the last
            ' group.
            Dim ya As Double = origin.Y + (xGroups(0).Key - ax)
            Dim yb As Double = origin.Y + (xGroups(xGroups.Count - 1).Key - ax)
            AddDimLine(origin.X - kc_t, ya, origin.X - kc_t, yb, Math.PI / 2, origin.X - kc12, dimSt, tr, btr)
            AddDimLine(origin.X + Ly + kc_t, ya, origin.X + Ly + kc_t, yb, Math.PI / 2, origin.X + Ly + kc12, dimSt, tr, btr)
        End If

        ' =========================================================
        ' 2. GRID YType — chạy DỌC → trụ CHIỀU RỘNG (Ox) tương ứng
        ' =========================================================
        For i As Integer = 0 To yGroups.Count - 1
            Dim proto = yGroups(i).First()

            Dim p0 = ToAcadObl(proto.X1 - ax, proto.Y1 - ay, origin)
            Dim p1 = ToAcadObl(proto.X2 - ax, proto.Y2 - ay, origin)

            Dim e = p1 - p0
            If e.Length < 1 Then Continue For

            Dim en = e.GetNormal()
            Dim grp_pos As Double = yGroups(i).Key - ay
            ' Vertical-family names use the same 50-unit tolerance against AxesY.
            Dim ay_match As GridAxis = grid.AxesY.FirstOrDefault(Function(a) Math.Abs(a.Coordinate - grp_pos) < 50)
            Dim gn As String = If(ay_match IsNot Nothing, ay_match.Name, proto.Name)

            Dim ln As New Line(p0 - en * cdThem, p1 + en * cdThem)
            SetLayer(ln, LA_TRUC())
            ln.LinetypeScale = 30 * sf
            btr.AppendEntity(ln) : tr.AddNewlyCreatedDBObject(ln, True)
            Call AddXdata(ln, "MIVELIA.MBD.GRI", gn, 0, p0)

            ' Bubbles
            Dim scr As Double = origin.X + grp_pos ' hoanh do
            ' These bubbles sit below origin.Y and above Lx, mirroring the left and right rows of
            ' the horizontal family.
            InsertBubble("TY2", scr, origin.Y - kc12 - 125 * sf, sc, tr, btr, db)
            InsertBubble("TY2", scr, origin.Y + Lx + kc_t + kc12 - 125 * sf, sc, tr, btr, db)
            AddTextCenter(gn, scr, origin.Y - kc12 - kc_t * 0.5, textH, tr, btr)
            AddTextCenter(gn, scr, origin.Y + Lx + kc12 + kc_t * 0.5, textH, tr, btr)

            ' Dim 
            If i < yGroups.Count - 1 Then
                Dim nxt As Double = origin.X + (yGroups(i + 1).Key - ay)
                AddDimLine(scr, origin.Y - kc_t, nxt, origin.Y - kc_t, 0, origin.Y - kc_k, dimSt, tr, btr)
                AddDimLine(scr, origin.Y + Lx + kc_t, nxt, origin.Y + Lx + kc_t, 0, origin.Y + Lx + kc_k, dimSt, tr, btr)
            End If
        Next

        ' Dim B (toàn bộ chiều rộng trục yType — trục dọc): xa→xb, đặt bên DƯỚI
        If yGroups.Count > 1 Then
            Dim xa As Double = origin.X + (yGroups(0).Key - ay)
            Dim xb As Double = origin.X + (yGroups(yGroups.Count - 1).Key - ay)
            AddDimLine(xa, origin.Y - kc_t, xb, origin.Y - kc_t, 0, origin.Y - kc12, dimSt, tr, btr)
            AddDimLine(xa, origin.Y + Lx + kc_t, xb, origin.Y + Lx + kc_t, 0, origin.Y + Lx + kc12, dimSt, tr, btr)
        End If
    End Sub

    ' ================= BUBBLE & TEXT HELPERS =================
    Private Sub InsertBubble(blockName As String, x As Double, y As Double, sc As Double,
                              tr As Transaction, btr As BlockTableRecord, db As Database)
        ' The block table is read on every insert. If the bubble block is not defined, nothing is
        ' inserted and only the label text appears.
        Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        If Not bt.Has(blockName) Then Exit Sub
        Dim bid As ObjectId = bt(blockName)
        Dim sf As Double = GetSF(sc)
        Dim blr As New BlockReference(New Point3d(x, y, 0), bid)
        blr.ScaleFactors = New Scale3d(sf, sf, sf)
        SetLayer(blr, LA_TRUC())
        btr.AppendEntity(blr) : tr.AddNewlyCreatedDBObject(blr, True)
        ' ExplodeToOwnerSpace works on a reference that is already in the database, which is why
        ' the append comes first. The reference is then erased, so the drawing keeps the block's
        ' separate entities instead of an insert.
        blr.ExplodeToOwnerSpace()
        blr.Erase()
    End Sub

    Private Sub AddTextCenter(txt As String, x As Double, y As Double, textH As Double,
                               tr As Transaction, btr As BlockTableRecord)
        Dim t As New DBText
        t.SetDatabaseDefaults()
        t.TextString = txt
        t.Height = textH
        t.HorizontalMode = TextHorizontalMode.TextCenter
        t.VerticalMode = TextVerticalMode.TextVerticalMid
        ' With centred alignment the text is placed by AlignmentPoint; Position is set to the same
        ' point.
        t.AlignmentPoint = New Point3d(x, y, 0)
        t.Position = New Point3d(x, y, 0)
        SetLayer(t, LA_TEXT())
        btr.AppendEntity(t) : tr.AddNewlyCreatedDBObject(t, True)
    End Sub

    ' ================= FREEHAND AXIS (BEAM ELEVATION 2D) =================
    ''' <summary>Ve trục dầm freehand — nối 2 điểm xuyên phần tử, KHÔNG vẽ bubble.</summary>
    Friend Sub DrawFreehandBeamAxis(p1 As Point3d, p2 As Point3d, axisName As String,
                             sc As Double, tr As Transaction, btr As BlockTableRecord)
        Dim sf As Double = GetSF(sc)

        ' Kéo dài đường trục ảo ra thêm 1 đoạn ngắn ở cả 2 đầu (nối xuyên, không vẽ bubble)
        Dim cdThem As Double = GetCdThem(sc)
        ' Points closer than one unit are ignored. Otherwise the axis is extended by cdThem along
        ' its own direction at both ends.
        Dim v As Vector3d = p1.GetVectorTo(p2)
        If v.Length < 1 Then Exit Sub
        Dim vn As Vector3d = v.GetNormal()

        Dim lnAxis As New Line(p1 - vn * cdThem, p2 + vn * cdThem)
        SetLayer(lnAxis, LA_TRUC())
        lnAxis.LinetypeScale = 30 * sf
        btr.AppendEntity(lnAxis) : tr.AddNewlyCreatedDBObject(lnAxis, True)
        ' The xdata base point is the unextended p1.
        Call AddXdata(lnAxis, "MIVELIA.MBD.GRI", axisName, 0, p1)
    End Sub

    Private Sub AddDimLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                            rotation As Double, dimLineVal As Double, dimBid As ObjectId,
                            tr As Transaction, btr As BlockTableRecord)
        Dim dimLinePt As Point3d
        ' Callers here pass only 0 or pi/2. A rotation near zero puts the dimension line at height
        ' dimLineVal over the midpoint x, and any other rotation puts it at x = dimLineVal beside
        ' the midpoint y. Points (0,0) and (6000,0) with dimLineVal -800 give (3000,-800).
        If Math.Abs(rotation) < 0.01 Then
            ' Dim ngang: dimLine đặt tại tung độ dimLineVal (phía dưới/trên)
            dimLinePt = New Point3d((x1 + x2) / 2, dimLineVal, 0)
        Else
            ' Dim đứng: dimLine đặt tại hoành độ dimLineVal (bên trái/phải)
            dimLinePt = New Point3d(dimLineVal, (y1 + y2) / 2, 0)
        End If

        ' Empty dimension text makes AutoCAD show the measured distance.
        Dim dim1 As New RotatedDimension(rotation,
            New Point3d(x1, y1, 0), New Point3d(x2, y2, 0), dimLinePt, "", dimBid)
        SetLayer(dim1, LA_DIM())
        btr.AppendEntity(dim1) : tr.AddNewlyCreatedDBObject(dim1, True)
    End Sub

End Module
End Namespace
