' Draws scaffold and formwork-support elements into the active AutoCAD drawing: layers, block
' definitions, wedge-scaffold bars and purlin runs along axis-aligned or rotated directions. A
' purlin run enters DrawPurlinRun or DrawPurlinRunAngled. These first cut the run around polygon
' openings using the intersection helpers below. They then walk from support to support, choosing
' stock lengths from a PurlinDef list and inserting one block per piece through InsertPurlin or
' InsertPurlinAngled. The routines that write to the database each open and commit their own
' transaction on MdiActiveDocument rather than taking one from the caller. InsertPurlin and
' InsertPurlinAngled silently skip a block name that is absent from the block table, so
' EnsurePurlinBlock, EnsureBlockFromDwg and EnsureMCGiaoBlock must define blocks before they are
' placed.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
''' <summary>
''' Keeps no state between calls; every member reads MdiActiveDocument afresh, so results always go
''' to whichever drawing is current when the member is called.
''' </summary>
Public Module ScaffoldHelper

    ' ============================================================
    '  HẰNG SỐ VÀ ĐƯỜNG DẪN CHUNG
    ' ============================================================

    Public ReadOnly Property WedgeDwgPath As String
        Get
            ' Rebuilt on each access by appending a path under the Data folder to
            ' molFunc.Return_App_Path(); the path is not checked here, and EnsureBlockFromDwg
            ' tests that the file exists before importing.
            Return molFunc.Return_App_Path() & "Data\giaonem.dwg"
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as WedgeDwgPath, for the ring-lock template drawing.
    ''' </summary>
    Public ReadOnly Property RinglockDwgPath As String
        Get
            Return molFunc.Return_App_Path() & "Data\ringlock.dwg"
        End Get
    End Property

    ' ============================================================
    '  HÀM TIỆN ÍCH DÙNG CHUNG
    ' ============================================================

    ''' <summary>Tạo hoặc lấy layer nếu chưa có. Trả về tên layer.</summary>
    Public Function EnsureLayer(layerName As String, colorIndex As Short) As String
        ' Works on whichever drawing is active; the layer is created only when missing, so an
        ' existing layer keeps its current colour even if colorIndex differs.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim lyrTbl As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)
            If Not lyrTbl.Has(layerName) Then
                Dim lyrRec As New LayerTableRecord With {
                    .Name  = layerName,
                    .Color = Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
                }
                ' The record is added to the table before AddNewlyCreatedDBObject registers it
                ' with the transaction; the commit below is what makes the new layer persist.
                lyrTbl.Add(lyrRec)
                tr.AddNewlyCreatedDBObject(lyrRec, True)
            End If
            tr.Commit()
        End Using
        ' Returning the name lets callers create and assign a layer in one expression, as
        ' InsertWedgeBarBlock and InsertPurlin do.
        Return layerName
    End Function

    ''' <summary>ĐIỂM NẰM TRONG ĐA GIÁC kiểm tra bằng thuật toán Ray-casting.</summary>
    Public Function IsPointInPolygon(pt As Point3d, pline As Polyline) As Boolean
        ' Counts crossings of a ray cast from pt toward +X; an odd count means inside. Only vertex
        ' positions are read, so arc (bulge) segments are treated as straight chords and Z is
        ' ignored.
        Dim c As Integer = 0
        Dim n As Integer = pline.NumberOfVertices
        For i As Integer = 0 To n - 1
            Dim p1 = pline.GetPoint2dAt(i)
            ' Mod n wraps the last vertex back to the first, so the closing edge is tested whether
            ' or not the polyline is flagged Closed.
            Dim p2 = pline.GetPoint2dAt((i + 1) Mod n)
            ' The first test keeps only edges whose ends lie on opposite sides of pt.Y, which also
            ' guarantees p2.Y <> p1.Y before the division because AndAlso short-circuits. The
            ' second test computes the edge's X at pt.Y and counts the edge when that X lies to
            ' the right of pt. Example: square 0..10 with pt (5,5): only the right edge x = 10
            ' qualifies, c = 1, inside.
            If (p1.Y > pt.Y) <> (p2.Y > pt.Y) AndAlso pt.X < (p2.X - p1.X) * (pt.Y - p1.Y) / (p2.Y - p1.Y) + p1.X Then
                c += 1
            End If
        Next
        Return (c Mod 2) <> 0
    End Function

    ''' <summary>Kiểm tra đoạn thẳng có cắt giao với đa giác pline rỗng hoặc lỗ hay không.</summary>
    Public Function LineIntersectsPolygon(pt1 As Point3d, pt2 As Point3d, pline As Polyline) As Boolean
        ' Works in the XY plane only; the segment and each polygon edge become LineSegment2d so
        ' the geometry library computes their intersection.
        Dim line1 As New LineSegment2d(New Point2d(pt1.X, pt1.Y), New Point2d(pt2.X, pt2.Y))
        Dim n As Integer = pline.NumberOfVertices
        ' 1. Check tất cả các cạnh của hàng rỗng để xác định điểm giao thực sự (cắt qua biên)
        For i As Integer = 0 To n - 1
            Dim p1 = pline.GetPoint2dAt(i)
            Dim p2 = pline.GetPoint2dAt((i + 1) Mod n)
            Dim seg = New LineSegment2d(p1, p2)
            ' IntersectWith yields Nothing or an empty array when the two segments do not meet;
            ' both cases are guarded below.
            Dim pntsArray = line1.IntersectWith(seg)
            If pntsArray IsNot Nothing AndAlso pntsArray.Length > 0 Then
                ' An intersection counts only when it is more than 1 drawing unit from both
                ' segment ends, so a run that merely starts or ends on the boundary is not treated
                ' as crossing it.
                For Each ipt In pntsArray
                    ' Bỏ qua trường hợp chạm đỉnh hoặc sát biên (sai số 1 đơn vị)
                    If ipt.GetDistanceTo(New Point2d(pt1.X, pt1.Y)) > 1.0 AndAlso
                       ipt.GetDistanceTo(New Point2d(pt2.X, pt2.Y)) > 1.0 Then
                        Return True
                    End If
                Next
            End If
        Next

        ' 2. Fallback: Trường hợp đoạn thẳng nằm hoàn toàn bên trong một hàng rỗng (ví dụ 1 hàng rỗng nằm gọn trong tòa nhà)
        If IsPointInPolygon(pt1, pline) OrElse IsPointInPolygon(pt2, pline) Then
            ' Reached when no edge is crossed away from the ends. A segment with either end inside
            ' the polygon is still reported, which covers a segment lying wholly inside. A segment
            ' wholly outside returns False.
            Return True
        End If
        Return False
    End Function

    ''' <summary>Tìm các đoạn giao của trục axisVal với đa giác lỗ, trả về các cặp tọa độ (vào, ra) đã sắp xếp.</summary>
    Public Function FindHoleIntersectionsAtAxis(hole As Polyline, axisVal As Double, isHoriz As Boolean) As List(Of Tuple(Of Double, Double))
        ' Intersects the polygon with the line where one coordinate equals axisVal and returns
        ' sorted entry/exit pairs along the other coordinate. DrawPurlinRun uses it for holes, and
        ' FindSlabSpansAtAxis uses it for slab outlines.
        Dim lst As New List(Of Tuple(Of Double, Double))
        Dim xCoords As New List(Of Double)
        Dim n As Integer = hole.NumberOfVertices
        For i As Integer = 0 To n - 1
            Dim p1 = hole.GetPoint2dAt(i)
            Dim p2 = hole.GetPoint2dAt((i + 1) Mod n)
            ' With isHoriz the line is y = axisVal, so Y values are compared and the X of each
            ' crossing is returned; otherwise the line is x = axisVal and crossings are reported
            ' as Y values.
            Dim v1 As Double = If(isHoriz, p1.Y, p1.X)
            Dim v2 As Double = If(isHoriz, p2.Y, p2.X)
            ' Half-open side test: a vertex exactly on the axis counts as not above, so a crossing
            ' through a vertex is recorded once, and an edge lying on the axis produces none.
            If (v1 > axisVal) <> (v2 > axisVal) Then
                ' t is the fraction along the edge where it reaches the axis; the test above
                ' ensures v1 <> v2. Example: edge (0,0)-(10,20) with a horizontal axis at 5 gives
                ' t = 0.25 and X = 2.5.
                Dim t = (axisVal - v1) / (v2 - v1)
                Dim intX As Double = If(isHoriz, p1.X + t * (p2.X - p1.X), p1.Y + t * (p2.Y - p1.Y))
                xCoords.Add(intX)
            End If
        Next
        ' For a simple closed polygon the sorted crossings alternate entry and exit, so pairing
        ' neighbours gives the covered intervals. Example: crossings 2, 8, 12, 15 become (2,8) and
        ' (12,15).
        xCoords.Sort()
        For i As Integer = 0 To xCoords.Count - 1 Step 2
            ' With an odd number of crossings the last value has no partner and is dropped.
            If i + 1 < xCoords.Count Then
                lst.Add(New Tuple(Of Double, Double)(xCoords(i), xCoords(i + 1)))
            End If
        Next
        Return lst
    End Function


    ''' <summary>Chèn block từ dwg-file template vào không gian hiện tại.
    ''' Bản block sẽ dùng cho các thanh tiếp theo sẽ xuất từ bảng Block Table có tên là bName.
    ''' Bổ trợ thông số XData khi đưa vào.</summary>
    Public Function InsertBlock(dwgPath As String, bName As String, pt As Point3d, rotRad As Double,
                                layerName As String, Optional scale As Double = 1.0,
                                Optional xdRegApp As String = Nothing, Optional xdStr As String = Nothing) As ObjectId
        ' Two paths: reuse a definition already in the drawing, or import it from dwgPath through
        ' Tbls.InitialBlockFromFile. Either way the reference goes into the current space, gets
        ' layerName and optional XData. The return is its ObjectId, or ObjectId.Null when the
        ' import yields nothing.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        ' 1. Kiểm tra block đã có sẵn trong CSDL chưa
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            ' Existing definition: the reference is built directly from the block table entry with
            ' the given rotation and a uniform scale on all three axes.
            If bt.Has(bName) Then
                ' Đã có sẵn block này → đưa không gian hiện tại
                Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
                Dim br As New BlockReference(pt, bt(bName)) With {
                    .Rotation    = rotRad,
                    .ScaleFactors = New Scale3d(scale)
                }
                ' The layer is assigned by name, so it must already exist; InsertWedgeBarBlock
                ' creates it through EnsureLayer before calling.
                br.Layer= layerName
                ms.AppendEntity(br)
                tr.AddNewlyCreatedDBObject(br, True)
                ' XData is attached only when both the application name and the payload are
                ' non-empty; ZoneData.AttachParamXData receives the open transaction and database
                ' so its work commits with the new reference.
                If Not String.IsNullOrEmpty(xdRegApp) AndAlso Not String.IsNullOrEmpty(xdStr) Then
                    ZoneData.AttachParamXData(br, tr, doc.Database, xdRegApp, xdStr)
                End If
                tr.Commit()
                Return br.ObjectId
            End If
            ' The lookup transaction is closed before the import, so the import does not run
            ' inside it.
            tr.Commit()
        End Using

        ' 2. Chưa có block → import từ file rồi chèn
        Dim attColl As New List(Of AttributeReference)
        ' Called with no transaction open. It receives name, path, position, rotation and scale
        ' and fills attColl. The returned reference is appended to the current space below,
        ' together with the collected attributes.
        Dim bref = Tbls.InitialBlockFromFile(bName, attColl, dwgPath, pt, rotRad, scale)
        If bref IsNot Nothing Then
            Using tr = doc.TransactionManager.StartTransaction()
                bref.Layer = layerName
                Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
                ms.AppendEntity(bref)
                tr.AddNewlyCreatedDBObject(bref, True)
                ' Thêm thuộc tính AttributeReference (nếu có) vào BlockReference vừa tạo
                For Each att In attColl
                    ' Attributes are appended only after the reference is in the current space,
                    ' since AppendAttribute needs a database-resident owner; each is then
                    ' registered with the transaction.
                    bref.AttributeCollection.AppendAttribute(att)
                    tr.AddNewlyCreatedDBObject(att, True)
                Next
                If Not String.IsNullOrEmpty(xdRegApp) AndAlso Not String.IsNullOrEmpty(xdStr) Then
                    ZoneData.AttachParamXData(bref, tr, doc.Database, xdRegApp, xdStr)
                End If
                tr.Commit()
                Return bref.ObjectId
            End Using
        End If
        ' ObjectId.Null signals failure; InsertWedgeBarBlock falls back to a plain line when it
        ' receives it.
        Return ObjectId.Null
    End Function

    ''' <summary>Vẽ đoạn thẳng đơn giản trên một layer.</summary>
    Public Sub DrawLine(pt1 As Point3d, pt2 As Point3d, layerName As String)
        ' Unlike InsertBlock, the line always goes to model space, whichever space is current.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim ln As New Line(pt1, pt2)
            ln.Layer = layerName
            ms.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Vẽ đường tròn bằng tọa độ tâm và bán kính.</summary>
    Public Sub DrawCircle(pt As Point3d, radius As Double, layerName As String)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The normal is the world Z axis, so the circle lies parallel to XY at pt.Z.
            Dim cir As New Circle(pt, Vector3d.ZAxis, radius)
            cir.Layer = layerName
            ms.AppendEntity(cir)
            tr.AddNewlyCreatedDBObject(cir, True)
            tr.Commit()
        End Using
    End Sub

    ' ============================================================
    '  HÀM CHIA BƯỚC GIÁO NÊM CHÊM CHÉO
    ' ============================================================

    ''' <summary>Chia bước giáo nêm thành các bước tối ưu theo hướng Bậc thang tham lam (ưu tiên bước lớn).</summary>
    Public Function GetGridStepsWedge(optVal As String, targetLen As Double) As List(Of Double)
        ' Returns, in order, the bay lengths that together approximate targetLen. The preset
        ' "1600-1200" searches count combinations; any other text is parsed into sizes and filled
        ' greedily.
        Dim lst As New List(Of Double)
        If optVal = "1600-1200" Then
            ' Thuật toán tối ưu độ lặp 1600 và 1200 để dung sai ngang (Covered) nhỏ nhất
            Dim minCov = Double.MaxValue
            Dim optA = 0
            Dim optB = 0
            ' Up to one more 1600 than fits in targetLen is tried, with at most four 1200s. The
            ' combination with the smallest absolute difference wins, and ties keep the first
            ' found. Example: targetLen 5000 reaches 0×1600 + 4×1200 = 4800 first with difference
            ' 200. The later 1×1600 + 3×1200 = 5200 and 3×1600 = 4800 tie but do not replace it,
            ' so the result is four 1200s.
            Dim limitA = Math.Floor(targetLen / 1600) + 1
            For cntA = 0 To CInt(limitA)
                For cntB = 0 To 4
                    Dim cov = cntA * 1600.0 + cntB * 1200.0
                    ' cov > 0 excludes the empty combination, so even targetLen 0 returns one
                    ' member (a single 1200).
                    If cov > 0 AndAlso Math.Abs(cov - targetLen) < minCov Then
                        minCov = Math.Abs(cov - targetLen)
                        optA = cntA
                        optB = cntB
                    End If
                Next
            Next
            For t = 1 To optA : lst.Add(1600.0) : Next
            For t = 1 To optB : lst.Add(1200.0) : Next
        Else
            ' Tự nhập bước custom
            Dim inputSizes As New List(Of Double)
            ' Semicolons, commas, plus signs and either case of x all become hyphens, so
            ' "1500+600", "1500x600" and "1500;600" parse the same.
            Dim oStr = optVal.Replace(";"c, "-"c).Replace(","c, "-"c).Replace("+"c, "-"c).Replace("x"c, "-"c).Replace("X"c, "-"c)
            Dim parts = oStr.Split("-"c)
            For Each p In parts
                Dim dV As Double
                ' Tokens that fail to parse or are zero or negative are dropped, including the
                ' empty token from a doubled separator.
                If Double.TryParse(p, dV) AndAlso dV > 0 Then inputSizes.Add(dV)
            Next
            ' Sắp xếp tự luôn giảm dần
            If inputSizes.Count > 0 Then
                ' Sorting ascending then reversing gives descending order, which makes the greedy
                ' fill below use the largest size first.
                inputSizes.Sort()
                inputSizes.Reverse()
            Else
                ' When nothing usable was parsed, a built-in descending size set is used instead.
                inputSizes = New List(Of Double) From {1600.0, 1500.0, 1200.0, 1000.0, 800.0, 600.0, 500.0}
            End If

            Dim [rem] = targetLen
            ' Mẹo bám thép lớn nhất (Greedy) theo thứ tự sort
            For Each s In inputSizes
                ' A size is taken while the remainder is no more than 50 short of it, so each
                ' piece may overshoot by up to 50 and the total never exceeds targetLen + 50.
                ' Example: sizes 1500, 600 and targetLen 3700 give 1500 and 1500 (remainder 700),
                ' then 600 since 700 >= 550, leaving 100 uncovered.
                While [rem] >= (s - 50.0)
                    lst.Add(s)
                    [rem] -= s
                End While
            Next
        End If
        Return lst
    End Function

    ''' <summary>Chèn thanh giáo nêm đứng (hoặc dọc thanh xiên) gắn với block thép crossing từ file dwg.</summary>
    Public Sub InsertWedgeBarBlock(stepLen As Double, pt1 As Point3d, pt2 As Point3d, rotRad As Double,
                               Optional xdRegApp As String = Nothing, Optional xdStr As String = Nothing)
        ' The block name is the prefix plus the rounded length, e.g. stepLen 1199.6 gives
        ' "MBGiaoNemGN1200"; the definition is looked up or imported under that name from the
        ' wedge template.
        Dim blkName As String = "MBGiaoNemGN" & Math.Round(stepLen, 0).ToString()
        ' Every bar goes on this layer, created with ACI colour 2 if absent.
        Dim lName = EnsureLayer("VKW_GIAO_THANH", 2)

        ' Trung điểm của hai đầu thanh
        Dim midX = (pt1.X + pt2.X) / 2.0
        Dim midY = (pt1.Y + pt2.Y) / 2.0
        ' The reference is inserted at the bar's midpoint with Z forced to 0, so the bar is
        ' centred between pt1 and pt2 when the block is drawn centred on its origin.
        Dim pInsert = New Point3d(midX, midY, 0.0)

        ' Chèn block thép thanh từ file, nếu không được thì vẽ đoạn thẳng
        Dim iid = InsertBlock(WedgeDwgPath, blkName, pInsert, rotRad, lName, 1.0, xdRegApp, xdStr)
        ' When no block could be placed, a plain line between the two ends stands in for the bar;
        ' no XData is attached to that line.
        If iid = ObjectId.Null Then
            DrawLine(pt1, pt2, lName)
        End If
    End Sub

    ' ============================================================
    '  HÀM LẦN KIẾM VÀ GEN PURLIN (LAYER VK_XAGO)
    ' ============================================================

    ''' <summary>Kiểm tra nếu block giáo xà gồ chưa có thì tạo mới.</summary>
    Public Sub EnsurePurlinBlock(blkName As String, len As Double, width As Double, color As Short)
        ' A definition is created once per name; later calls with the same name leave it unchanged
        ' even if len, width or color differ.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            If Not bt.Has(blkName) Then
                Dim btr As New BlockTableRecord With {.Name = blkName}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                ' Polyline chữ nhật mặc định: (0, -w/2) -> (len, -w/2) -> (len, w/2) -> (0, w/2)
                Dim pline As New Polyline
                ' The rectangle starts at the local origin and extends len along +X, with half the
                ' width on each side of the X axis. An insertion point therefore marks the start
                ' of a purlin, and rotation turns it about that start.
                pline.AddVertexAt(0, New Point2d(0, -width / 2.0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(len, -width / 2.0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(len, width / 2.0), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(0, width / 2.0), 0, 0, 0)
                pline.Closed = True
                ' Colour is set on each entity inside the definition, so these entities keep it
                ' regardless of the colour set on a reference.
                pline.ColorIndex = color
                btr.AppendEntity(pline)

                ' Gán thêm text tên block ở giữa
                Dim bInfo As New DBText
                ' The label is the block name at height 60, middle-centred at the half-length
                ' point; for non-left text AlignmentPoint is what positions it.
                bInfo.Position = New Point3d(len / 2.0, 0, 0)
                bInfo.Height = 60.0
                bInfo.TextString = blkName
                bInfo.HorizontalMode = TextHorizontalMode.TextCenter
                bInfo.VerticalMode = TextVerticalMode.TextVerticalMid
                bInfo.AlignmentPoint = New Point3d(len / 2.0, 0, 0)
                bInfo.ColorIndex = color
                btr.AppendEntity(bInfo)
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Chèn một BlockReference giáo xà gồ lên layer giáo VK_XAGO.</summary>
    Public Sub InsertPurlin(ins_x As Double, ins_y As Double, blkName As String, is_horiz As Boolean, color As Short)
        ' Places one reference with its origin at (ins_x, ins_y): rotation 0 for a horizontal run
        ' and a quarter turn for a vertical one, so the block's +X length runs along the run.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            ' EnsureLayer starts its own transaction while this one is open, so it runs nested
            ' inside this outer transaction.
            Dim lName = EnsureLayer("VK_XAGO", 2) ' Tên layer dùng chung với giáo neo section
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            ' An absent definition means nothing is drawn and no message is shown, so blocks named
            ' bSection & "X" & length must exist before DrawPurlinRun places stock pieces.
            If bt.Has(blkName) Then
                Dim currMs As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim br As New BlockReference(New Point3d(ins_x, ins_y, 0), bt(blkName))
                br.Rotation = If(is_horiz, 0.0, Math.PI / 2.0)
                br.Layer = lName
                ' The reference colour comes from the PurlinDef chosen for the piece, or 8 for
                ' custom lengths.
                br.ColorIndex = color
                currMs.AppendEntity(br)
                tr.AddNewlyCreatedDBObject(br, True)
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Chèn một BlockReference xà gồ xoay chéo theo góc (radian) trực tiếp, không dùng rotation đứng/ngang.</summary>
    Public Sub InsertPurlinAngled(ins_x As Double, ins_y As Double, blkName As String, angle As Double, color As Short)
        ' Same as InsertPurlin except that the rotation is taken as given, in radians, for runs
        ' along a rotated slab direction.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim lName = EnsureLayer("VK_XAGO", 2) ' Tên layer dùng chung với giáo neo section
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            If bt.Has(blkName) Then
                Dim currMs As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim br As New BlockReference(New Point3d(ins_x, ins_y, 0), bt(blkName))
                br.Rotation = angle
                br.Layer = lName
                br.ColorIndex = color
                currMs.AppendEntity(br)
                tr.AddNewlyCreatedDBObject(br, True)
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Sinh chuỗi purlin tối ưu chạy từ start đến end, xử lý căn giữa C/E, nới sàn lủng (Hole Push Out), min_purlin_length.</summary>
    Public Sub DrawPurlinRun(axis_start As Double, axis_end As Double, support_coords As List(Of Double),
                             is_horiz As Boolean, placement_val As Double, bSection As String,
                             sampleLst As List(Of PurlinDef),
                             Optional lstHoles As List(Of Polyline) = Nothing)
        ' A run needs at least one support; with none, nothing is drawn.
        If support_coords Is Nothing OrElse support_coords.Count = 0 Then Return

        ' The ends may arrive in either order; they are swapped so axis_start <= axis_end for the
        ' rest of the routine.
        If axis_start > axis_end Then
            Dim tmp = axis_start
            axis_start = axis_end
            axis_end = tmp
        End If

        ' BƯỚC 1: Nếu truyền vào chuỗi giáo xà gồ nhỏ hơn 500mm thì bỏ qua (tránh đẩy ra ngoài)
        If (axis_end - axis_start) < 500.0 Then Return

        ' Progress and each placement decision are written to the command line with an [XG-DBG]
        ' prefix.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & $"[XG-DBG] START axis={axis_start:F0}->{axis_end:F0} place={placement_val:F0} supports={support_coords.Count} holes={If(lstHoles IsNot Nothing, lstHoles.Count, 0)}")

        ' slist is a copy, so support_coords is not changed when axis_end is added below;
        ' recursive calls receive the original list.
        Dim slist As New List(Of Double)(support_coords)

        ' Tách đoạn theo các lỗ hay xuyên sàn (nếu có)
        If lstHoles IsNot Nothing AndAlso lstHoles.Count > 0 Then
            Dim lstFree As New List(Of Tuple(Of Double, Double))
            Dim lstBlocked As New List(Of Tuple(Of Double, Double))
            ' The run becomes a segment on the line at placement_val: axis values are X for a
            ' horizontal run and Y for a vertical one.
            Dim ptS As Point3d, ptE As Point3d
            If is_horiz Then
                ptS = New Point3d(axis_start, placement_val, 0)
                ptE = New Point3d(axis_end, placement_val, 0)
            Else
                ptS = New Point3d(placement_val, axis_start, 0)
                ptE = New Point3d(placement_val, axis_end, 0)
            End If

            For Each hole In lstHoles
                ' Only holes the run crosses or enters contribute blocked spans;
                ' FindHoleIntersectionsAtAxis then gives the exact intervals on the run's line.
                If LineIntersectsPolygon(ptS, ptE, hole) Then
                    Dim spans = FindHoleIntersectionsAtAxis(hole, placement_val, is_horiz)
                    For Each s In spans
                        ' A span is kept only if it overlaps [axis_start, axis_end], and it is
                        ' clipped to that range.
                        If s.Item2 > axis_start AndAlso s.Item1 < axis_end Then
                            lstBlocked.Add(Tuple.Create(Math.Max(s.Item1, axis_start), Math.Min(s.Item2, axis_end)))
                        End If
                    Next
                End If
            Next

            ' When no hole blocks the run, control falls through to single-span placement over the
            ' full range.
            If lstBlocked.Count > 0 Then
                ' 1. Sắp xếp và gộp các vùng hole chồng lấn
                lstBlocked = lstBlocked.OrderBy(Function(h) h.Item1).ToList()

                ' Sweep over blocked spans sorted by start. curr is the end of coverage so far,
                ' and taking the maximum merges overlapping or nested spans. A gap becomes a
                ' sub-run only if it is longer than 500. Example: run 0..6000 with blocked
                ' (1000,1800) and (1500,2500) gives free (0,1000) and (2500,6000).
                Dim curr = axis_start
                For Each blk In lstBlocked
                    If blk.Item1 > curr + 500.0 Then
                        lstFree.Add(Tuple.Create(curr, blk.Item1))
                    End If
                    curr = Math.Max(curr, blk.Item2)
                Next
                If axis_end > curr + 500.0 Then
                    lstFree.Add(Tuple.Create(curr, axis_end))
                End If

                ' 2. Dùng đệ quy vẽ trên các vùng rỗng
                For Each f In lstFree
                    ' Each free piece is drawn by a recursive call without lstHoles, so it is not
                    ' split again and goes straight to single-span placement. Supports before the
                    ' piece start are never selected, since every search window begins 150 past
                    ' the current position.
                    DrawPurlinRun(f.Item1, f.Item2, support_coords, is_horiz, placement_val, bSection, sampleLst)
                Next
                ' Returning here skips drawing over the whole original range, including the
                ' blocked parts.
                Return
            End If
        End If

        ' ====== LOGIC VẼ 1 ĐOẠN THẲNG (single span) ======
        ' ====== LOGIC MỚI: "QUÉT CĂN ĐỀU" (Block-to-Block Symmetry O) ======
        slist.Add(axis_end)
        ' axis_end joins the sorted supports, so the run end can be chosen as a break point like
        ' any support.
        slist.Sort()

        ' currDrawPos is where the next piece starts; currIterIsEnd alternates 0/1 to switch lanes
        ' between consecutive pieces.
        Dim currDrawPos = axis_start
        Dim currIterIsEnd As Integer = 0
        Dim bIsFinished = False
        Dim lastSup = support_coords.Last()

        Dim cs_hole As New List(Of Double)
        Dim aj_hole As New List(Of Double)

        Dim isCenter = Function(lst As List(Of Double), val As Double) As Boolean
                           For Each x In lst
                               If Math.Abs(x - val) < 0.1 Then Return True
                           Next
                           Return False
                       End Function

        ' sampleLst must not be empty. Its first length sets how far ahead the walk looks, and the
        ' Last() entry below acts as the shortest stock. With the list ordered longest first, the
        ' scans from the end pick the shortest stock that is long enough, and the scan from the
        ' start picks the longest that fits.
        Dim minStock_base = sampleLst.First().Length

        Dim local_holes As New List(Of Double)
        If lstHoles IsNot Nothing AndAlso lstHoles.Count > 0 Then
            For Each hole In lstHoles
                Dim spansHole = FindHoleIntersectionsAtAxis(hole, placement_val, is_horiz)
                For Each sHole In spansHole
                    If sHole.Item1 > axis_start AndAlso sHole.Item1 < axis_end Then
                        local_holes.Add(sHole.Item1)
                    End If
                Next
            Next
            local_holes.Sort()
        End If

        ed.WriteMessage(vbLf & $"[XG-DBG] enhanced_supports=[{String.Join(",", slist.Select(Function(v) v.ToString("F0")))}] holeLeftEdges=[{String.Join(",", local_holes.Select(Function(v) v.ToString("F0")))}]")

        Dim reqL As Double
        Dim currXEnd As Double

        ' Each pass makes one placement, then either finishes or moves currDrawPos on. Example:
        ' run 0..5000, supports 1200, 2400, 3600, 4800, stock 3000/2000/1000. Pass 1: 0+3000 <
        ' 5000, the farthest support in [150, 2850] is 2400, and reqL 2475 picks 3000, drawn
        ' 0..3000 in lane +25 with the next start at 2325. Pass 2: 2325+3000 >= 5000, and reqL
        ' 2675 picks 3000, aligned to 2000..5000 in lane +75, which ends the run.
        While Not bIsFinished
            Dim currXStart = currDrawPos
            Dim bestL = 0.0
            Dim bestCol = 6S
            Dim nextSup_Block As Double? = Nothing
            Dim isLastBlock = False

            ' safeEnd keeps the chosen support at least 150 short of the longest stock's reach,
            ' leaving room for the 75 extension past it.
            Dim safeEnd = currDrawPos + minStock_base - 150.0
            ' When the longest stock from here reaches axis_end, this is the last piece. Otherwise
            ' the farthest support in [currDrawPos + 150, safeEnd] is kept, because slist is
            ' sorted and each match overwrites the previous one.
            If currDrawPos + minStock_base >= axis_end Then
                isLastBlock = True
            Else
                For Each s In slist
                    If s >= currDrawPos + 150.0 AndAlso s <= safeEnd Then
                        nextSup_Block = s
                    End If
                Next
            End If

            Dim finalLength_Block As Double = sampleLst.Last().Length

            If isLastBlock Then
                ' For the last piece the required length is the remaining distance to axis_end.
                reqL = axis_end - currDrawPos
                ' The remainder is shorter than the shortest stock. Either the whole run is
                ' shorter than that stock and gets one custom piece, or the shortest stock is
                ' pulled back to end at axis_end and overlaps the previous piece.
                If reqL < finalLength_Block Then
                    ' Kiểm tra min_purlin_length
                    Dim totalSpan = axis_end - axis_start
                    ' The whole run is shorter than any stock, so one custom block covering
                    ' axis_start..axis_end is defined (width 50, colour 8); e.g. an 800 run with
                    ' shortest stock 1000 yields a block named bSection & "X800".
                    If totalSpan < finalLength_Block Then
                        bestL = totalSpan
                        bestCol = 8S ' Custom Length
                        currXStart = axis_start    ' Đưa lên đầu theo yêu cầu của User
                        currXEnd = axis_end    ' giữ nguyên cuối
                        Dim exactMinL = 50.0
                        Dim customBlkN = bSection & "X" & Math.Round(bestL, 0).ToString()
                        EnsurePurlinBlock(customBlkN, bestL, exactMinL, bestCol)
                        ed.WriteMessage(vbLf & $"[XG-DBG] CUSTOM-SPAN: span={totalSpan:F0} < minPurlin={finalLength_Block:F0}")
                    Else
                        bestL = sampleLst.Last().Length
                        bestCol = sampleLst.Last().Color
                        currXEnd = axis_end
                        ' Aligned to finish at axis_end, extending backwards over the previous
                        ' piece.
                        currXStart = axis_end - bestL
                        If currXStart < axis_start Then currXStart = axis_start
                        ed.WriteMessage(vbLf & $"[XG-DBG] MIN-STOCK-OVERLAP: reqL={reqL:F0} L={bestL:F0} draw={currXStart:F0}->{currXEnd:F0}")
                    End If
                Else
                    ' Scanning from the end keeps the first stock found that is at least reqL;
                    ' reqL here is at most the first entry's length, so the scan always finds one.
                    For i As Integer = sampleLst.Count - 1 To 0 Step -1
                        If sampleLst(i).Length >= reqL Then
                            bestL = sampleLst(i).Length
                            bestCol = sampleLst(i).Color
                            Exit For
                        End If
                    Next
                    currXEnd = axis_end
                    ' The last piece is aligned to end at axis_end, so it may start before
                    ' currDrawPos and overlap the previous piece.
                    currXStart = axis_end - bestL
                    ' A start before axis_start means the chosen stock is longer than the whole
                    ' run; the logic below then picks a stock that fits within the run.
                    If currXStart < axis_start Then
                        ed.WriteMessage(vbLf & $"[XG-DBG] CLAMP TRIGGERED! L={bestL:F0} > span={axis_end - axis_start:F0} draw_start={currXStart:F0} < axis_start={axis_start:F0}")
                        Dim totalSpan = axis_end - axis_start

                        ' --- HYBRID LOGIC (Xây dựng bậc) ---
                        Dim fitL = 0.0
                        Dim fitCol = 8S
                        ' fitL is the first stock no longer than the whole run; with the list
                        ' ordered longest first, this is the longest piece that fits.
                        For Each sample In sampleLst
                            If sample.Length <= totalSpan Then
                                fitL = sample.Length
                                fitCol = sample.Color
                                Exit For
                            End If
                        Next

                        If fitL > 0 Then
                            Dim remainder = totalSpan - fitL
                            ' When what is left after fitL is at least the shortest stock, fitL is
                            ' drawn from currDrawPos and the walk continues. The next start is the
                            ' farthest support in [currDrawPos + 150, currXEnd - 75], or currXEnd
                            ' - 150 when none lies there.
                            If remainder >= finalLength_Block Then
                                bestL = fitL
                                bestCol = fitCol
                                currXStart = currDrawPos
                                currXEnd = currDrawPos + bestL
                                isLastBlock = False ' Hỗ trợ tiếp đoạn sau
                                ed.WriteMessage(vbLf & $"[XG-DBG] MULTI-PURLIN: fitL={fitL:F0} remain={remainder:F0} draw={currXStart:F0}->{currXEnd:F0}")
                                nextSup_Block = Nothing
                                For Each s In slist
                                    If s >= currDrawPos + 150.0 AndAlso s <= currXEnd - 75.0 Then nextSup_Block = s
                                Next
                            Else
                                ' ** HYBRID OVERLAP FIX **
                                ' Nếu remainder < minStock, kiểm tra xem có nên dùng 1 purlin fitL thay vì
                                ' tạo stub remainder rất ngắn.
                                If remainder <= 150.0 Then
                                    ' === MERGE OVERLAP: 1 purlin fitL phục vụ đoạn cuối ===
                                    bestL = fitL
                                    ' The remainder, measured from axis_start, is at most 150, so
                                    ' a single fitL piece from currDrawPos ends the run.
                                    bestCol = fitCol
                                    currXStart = currDrawPos
                                    currXEnd = currDrawPos + bestL
                                    isLastBlock = True   ' Đây là purlin phục vụ đoạn cuối
                                    ed.WriteMessage(vbLf & $"[XG-DBG] SINGLE-FIT-SMALL-GAP: fitL={fitL:F0} remain={remainder:F0} draw={currXStart:F0}->{currXEnd:F0}")
                                Else
                                    ' Example: run 0..2500, support 1200, stock 3000/2000/1000.
                                    ' 3000 would start at -500, so fitL 2000 is drawn 0..2000
                                    ' (remainder 500), and the next start is 1200 - 75 = 1125.
                                    ' That pass picks 2000 aligned to 500..2500 and finishes.
                                    bestL = fitL
                                    bestCol = fitCol
                                    currXStart = currDrawPos
                                    currXEnd = currDrawPos + bestL
                                    isLastBlock = False ' Đẩy tiếp đoạn sau

                                    nextSup_Block = Nothing
                                    For Each s In slist
                                        If s >= currDrawPos + 150.0 AndAlso s <= currXEnd - 75.0 Then nextSup_Block = s
                                    Next
                                    ed.WriteMessage(vbLf & $"[XG-DBG] MULTI-PURLIN-OVERLAP: fitL={fitL:F0} remain={remainder:F0} draw={currXStart:F0}->{currXEnd:F0}")
                                End If
                            End If
                        Else
                            ' No stock fits the run at all, so one custom block spanning exactly
                            ' axis_start..axis_end is defined and used.
                            bestL = totalSpan
                            bestCol = 8S
                            currXStart = axis_start
                            currXEnd = axis_end
                            ed.WriteMessage(vbLf & $"[XG-DBG] CUSTOM-BLOCK: L={bestL:F0} draw={currXStart:F0}->{currXEnd:F0}")
                            Dim exactMinL2 = 50.0
                            Dim customBlkN2 = bSection & "X" & Math.Round(bestL, 0).ToString()
                            EnsurePurlinBlock(customBlkN2, bestL, exactMinL2, bestCol)
                        End If
                    End If
                End If
            Else
                ' Middle piece: with no support in the window, the piece is sized to reach safeEnd
                ' as if a support stood there.
                If Not nextSup_Block.HasValue Then nextSup_Block = safeEnd
                ' The piece reaches 75 past the support, so the next piece, which starts 75 before
                ' it, overlaps by 150 over the support. Example: from 0 with a support at 2400,
                ' reqL = 2475.
                reqL = nextSup_Block.Value - currDrawPos + 75.0
                ' A requirement under the shortest stock still uses the shortest stock, starting
                ' at currDrawPos.
                If reqL < finalLength_Block Then
                    bestL = sampleLst.Last().Length
                    bestCol = sampleLst.Last().Color
                    currXStart = currDrawPos
                    currXEnd = currDrawPos + bestL
                    ed.WriteMessage(vbLf & $"[XG-DBG] MIN-STOCK-MID: reqL={reqL:F0} L={bestL:F0}")
                Else
                    ' Otherwise the shortest listed stock covering reqL is chosen; reqL is at most
                    ' the first entry's length minus 75 here, so one is always found.
                    For i As Integer = sampleLst.Count - 1 To 0 Step -1
                        If sampleLst(i).Length >= reqL Then
                            bestL = sampleLst(i).Length
                            bestCol = sampleLst(i).Color
                            Exit For
                        End If
                    Next
                    currXStart = currDrawPos
                    currXEnd = currDrawPos + bestL
                End If
            End If

            ed.WriteMessage(vbLf & $"[XG-DBG] ITER curr={currDrawPos:F0} reqL={reqL:F0} L={bestL:F0} draw={currXStart:F0}->{currXEnd:F0} isLast={isLastBlock}")

            If Not isLastBlock Then
                ' A piece ending within 150 of axis_end is treated as the last, and that short
                ' tail stays uncovered.
                If axis_end - currXEnd <= 150.0 Then
                    isLastBlock = True
                End If
            End If

            ' Names follow bSection & "X" & rounded length, matching the custom definitions
            ' created above; stock-length definitions must already exist under the same pattern.
            Dim blkN = bSection & "X" & Math.Round(bestL, 0).ToString()
            ed.WriteMessage(vbLf & $"[XG-DBG] PLACE {blkN} at {currXStart:F0}")

            If is_horiz Then
                ' The piece sits at placement_val + 25 or + 75 across the axis, alternating per
                ' piece, so overlapping consecutive pieces occupy two parallel lanes 50 apart
                ' instead of coinciding.
                InsertPurlin(currXStart, placement_val + 25.0 + currIterIsEnd * 50.0, blkN, True, bestCol)
            Else
                InsertPurlin(placement_val + 25.0 + currIterIsEnd * 50.0, currXStart, blkN, False, bestCol)
            End If

            If isLastBlock Then
                bIsFinished = True
            Else
                If nextSup_Block.HasValue Then
                    ' The next piece starts 75 before the chosen support; this piece reaches at
                    ' least 75 past it, so they overlap by at least 150.
                    currDrawPos = nextSup_Block.Value - 75.0
                Else
                    Dim offsetL = 150.0
                    ' Without a chosen support, the next piece backs up 150 from this piece's end,
                    ' giving the same overlap.
                    currDrawPos = currXEnd - offsetL
                End If
                currIterIsEnd = 1 - currIterIsEnd
            End If
        End While
    End Sub

    ''' <summary>Vẽ Block Giáo Neo Khung Norlazo Thép (Mặt cắt L W 60 mm).</summary>
    Public Sub EnsureMCGiaoBlock(height As Double)
        ' The definition name carries the rounded height, e.g. 1800 gives "MCGiaoNem1800"; an
        ' existing or importable definition from the wedge template is preferred.
        Dim blkN = "MCGiaoNem" & Math.Round(height, 0).ToString()

        ' Thử import từ file DWG template trước
        Dim imported = EnsureBlockFromDwg(WedgeDwgPath, blkN)
        ' EnsureBlockFromDwg returns True when the block already exists or was imported, so the
        ' drawn fallback below runs only when both fail.
        If imported Then Return

        ' Fallback: tạo block hình chữ nhật đơn giản nếu DWG không có block này
        ' KÍCH THƯỚC MẶC ĐỊNH THEO G_NEO_BOX60 (W 60mm, H độ dài gông)
        Dim W = 60.0
        ' The fallback profile is 60 wide, centred on X, and runs from y = 0 up to height.
        Dim hW = W / 2.0

        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            If Not bt.Has(blkN) Then
                Dim btr As New BlockTableRecord With {.Name = blkN}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                ' Polyline chính
                Dim pline As New Polyline
                pline.AddVertexAt(0, New Point2d(-hW, 0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(hW, 0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(hW, height), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(-hW, height), 0, 0, 0)
                pline.Closed = True
                pline.ColorIndex = 8
                btr.AppendEntity(pline)

                ' Bổ sung một chữ nhật nằm bên trong
                Dim inner As New Polyline
                ' The inner outline is inset 8 from the sides and 5 from top and bottom.
                inner.AddVertexAt(0, New Point2d(-22, 5), 0, 0, 0)
                inner.AddVertexAt(1, New Point2d(22, 5), 0, 0, 0)
                inner.AddVertexAt(2, New Point2d(22, height - 5), 0, 0, 0)
                inner.AddVertexAt(3, New Point2d(-22, height - 5), 0, 0, 0)
                inner.Closed = True
                inner.ColorIndex = 8
                btr.AppendEntity(inner)

                ' Vẽ mảng các rãnh ngang bước 500
                Dim k = 150.0
                ' Cross lines start 150 above the base and repeat every 500 while within height;
                ' each spans x = -55..55, reaching past the 60-wide outline. Example: height 1200
                ' gives lines at 150, 650 and 1150.
                While k <= height
                    Dim ln As New Line(New Point3d(-55, k, 0), New Point3d(55, k, 0))
                    ln.ColorIndex = 30
                    btr.AppendEntity(ln)
                    k += 500.0
                End While
            End If
            tr.Commit()
        End Using
    End Sub


    ''' <summary>Đảm bảo block xà gồ tiết diện cắt ngang tồn tại trong file Block Table.</summary>
    Public Sub EnsureCrossSectionPurlinBlocks()
        ' Builds two fixed cross-section blocks centred on the origin, each only if it is absent;
        ' no template file is read.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Using tr = db.TransactionManager.StartTransaction()
            ' The table is opened for read and upgraded only when a definition has to be added, so
            ' a drawing that already has both needs no write access.
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' 1. Block MCXGP-50x50
            If Not bt.Has("MCXGP-50x50") Then
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord With {.Name = "MCXGP-50x50"}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                ' Outer (50x50 polyline centered at origin)
                Dim outer As New Polyline
                outer.AddVertexAt(0, New Point2d(-25, -25), 0, 0, 0)
                outer.AddVertexAt(1, New Point2d(25, -25), 0, 0, 0)
                outer.AddVertexAt(2, New Point2d(25, 25), 0, 0, 0)
                outer.AddVertexAt(3, New Point2d(-25, 25), 0, 0, 0)
                outer.Closed = True
                outer.ColorIndex = 50 ' Lỏi phần thân nhạt
                btr.AppendEntity(outer)

                ' Inner visual (40x40 so với 50x50, cho 80% brush)
                Dim inner As New Polyline
                inner.AddVertexAt(0, New Point2d(-20, -20), 0, 0, 0)
                inner.AddVertexAt(1, New Point2d(20, -20), 0, 0, 0)
                inner.AddVertexAt(2, New Point2d(20, 20), 0, 0, 0)
                inner.AddVertexAt(3, New Point2d(-20, 20), 0, 0, 0)
                inner.Closed = True
                inner.ColorIndex = 4 ' Gạch đứt nhạt
                btr.AppendEntity(inner)

                ' Đường chéo
                Dim l1 As New Line(New Point3d(-20, -20, 0), New Point3d(20, 20, 0)) With {.ColorIndex = 8}
                Dim l2 As New Line(New Point3d(-20, 20, 0), New Point3d(20, -20, 0)) With {.ColorIndex = 8}
                btr.AppendEntity(l1)
                btr.AppendEntity(l2)
            End If

            ' 2. Block MCXGC-50x100
            If Not bt.Has("MCXGC-50x100") Then
                ' The first block may already have upgraded the table, so a second upgrade is
                ' guarded by IsWriteEnabled.
                If Not bt.IsWriteEnabled Then bt.UpgradeOpen()
                Dim btr As New BlockTableRecord With {.Name = "MCXGC-50x100"}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                ' Outer (50x100 polyline centered at origin)
                Dim outer As New Polyline
                outer.AddVertexAt(0, New Point2d(-25, -50), 0, 0, 0)
                outer.AddVertexAt(1, New Point2d(25, -50), 0, 0, 0)
                outer.AddVertexAt(2, New Point2d(25, 50), 0, 0, 0)
                outer.AddVertexAt(3, New Point2d(-25, 50), 0, 0, 0)
                outer.Closed = True
                outer.ColorIndex = 50 ' Lỏi phần thân nhạt
                btr.AppendEntity(outer)

                ' Inner visual (40x90 so với 50x100, cho 80% brush)
                Dim inner As New Polyline
                inner.AddVertexAt(0, New Point2d(-20, -45), 0, 0, 0)
                inner.AddVertexAt(1, New Point2d(20, -45), 0, 0, 0)
                inner.AddVertexAt(2, New Point2d(20, 45), 0, 0, 0)
                inner.AddVertexAt(3, New Point2d(-20, 45), 0, 0, 0)
                inner.Closed = True
                inner.ColorIndex = 4 ' Gạch đứt nhạt
                btr.AppendEntity(inner)

                ' Đường chéo
                Dim l1 As New Line(New Point3d(-20, -45, 0), New Point3d(20, 45, 0)) With {.ColorIndex = 8}
                Dim l2 As New Line(New Point3d(-20, 45, 0), New Point3d(20, -45, 0)) With {.ColorIndex = 8}
                btr.AppendEntity(l1)
                btr.AppendEntity(l2)
            End If

            tr.Commit()
        End Using
    End Sub

    ''' <summary>Kiểm tra và import block từ file dwg-file template nếu chưa có trong bản vẽ.</summary>
    Public Function EnsureBlockFromDwg(dwgPath As String, bName As String) As Boolean
        ' Xử lý đặc biệt cho các block xà gồ cắt ngang (phục vụ xuất Mắt cắt chi tiết)
        If bName = "MCXGP-50x50" OrElse bName = "MCXGC-50x100" Then
            ' These two names are always built in code, whatever dwgPath is, and the call reports
            ' success.
            EnsureCrossSectionPurlinBlocks()
            Return True
        End If

        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database

        ' 1. Kiểm tra block đã có chưa
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' A definition already present counts as success, and no file is opened.
            If bt.Has(bName) Then
                tr.Commit()
                Return True
            End If
            tr.Commit()
        End Using

        ' 2. Import block từ file
        Try
            ' When the template file is absent, a message is written and False returned, which
            ' lets EnsureMCGiaoBlock draw its own fallback.
            If Not IO.File.Exists(dwgPath) Then
                doc.Editor.WriteMessage(vbLf & $"[CANH NORLAZO] Khong tim thay file template: {dwgPath}")
                Return False
            End If
            Dim attList As New List(Of AttributeReference)
            ' The import produces a reference at the origin; here it serves only as a success
            ' signal and is disposed without being added to any space.
            Dim bRef = Tbls.InitialBlockFromFile(bName, attList, dwgPath, Point3d.Origin, 0.0, 1.0)
            If bRef IsNot Nothing Then
                bRef.Dispose()
                Return True
            Else
                doc.Editor.WriteMessage(vbLf & $"[CANH NORLAZO] Khong tim thay block '{bName}' trong file {IO.Path.GetFileName(dwgPath)}. Mat cat se thieu phan nay.")
                Return False
            End If
        Catch ex As Exception
            ' Any exception during import is reported on the command line and returned as False,
            ' so callers take their fallback path instead of failing.
            doc.Editor.WriteMessage(vbLf & $"[LOI] Khong the import block '{bName}': {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>Định nghĩa thuộc tính của một thanh xà gồ.</summary>
    Public Class PurlinDef
        ''' <summary>
        ''' Stock length in drawing units; block names are built from it rounded to whole units.
        ''' </summary>
        Public Length As Double
        ''' <summary>
        ''' ACI colour index applied to each placed reference of this length.
        ''' </summary>
        Public Color As Short
        Public Sub New(l As Double, c As Short)
            Length = l
            Color = c
        End Sub
    End Class

    ''' <summary>Bắt lấy thuật toán đệ quy vẽ chuỗi xà gồ nghiên.</summary>
    Public Sub DrawPurlinRunAngled(u_start As Double, u_end As Double, support_u As List(Of Double),
                                  v_placement As Double, bSection As String, sampleLst As List(Of PurlinDef),
                                  origin As Point3d, dirU As Vector3d, norU As Vector3d, angle As Double,
                                  Optional mainPoly As Polyline = Nothing,
                                  Optional lstHoles As List(Of Polyline) = Nothing)
        ' Same walk as DrawPurlinRun in a rotated frame: u is the distance along dirU and
        ' v_placement the offset along norU. Positions become world points only when a piece is
        ' inserted.
        If support_u Is Nothing OrElse support_u.Count = 0 Then Return
        If u_start > u_end Then
            Dim tmp = u_start
            u_start = u_end
            u_end = tmp
        End If

        ' Bước 1: Bỏ qua nếu span quá nhỏ
        If (u_end - u_start) < 500.0 Then Return

        ' Xử lý Hole Push Out cho purlin angle
        If lstHoles IsNot Nothing AndAlso lstHoles.Count > 0 Then
            Dim lstFree As New List(Of Tuple(Of Double, Double))
            Dim lstBlocked As New List(Of Tuple(Of Double, Double))
            ' Lấy 2 quét điểm chéo tâm Slab
            For Each hole In lstHoles
                ' v is measured from a point moved v_placement along norU, so v_val 0 is the run's
                ' own line. u stays measured from origin when norU is perpendicular to dirU, as
                ' PromptSlabDirection builds it. Every hole is intersected directly, with no
                ' LineIntersectsPolygon pre-check.
                Dim spansHole = FindSlabSpansAtAxisAngled(hole, 0.0, dirU, norU, origin + norU * v_placement)
                For Each sHole In spansHole
                    If sHole.Item2 > u_start AndAlso sHole.Item1 < u_end Then
                        lstBlocked.Add(Tuple.Create(Math.Max(sHole.Item1, u_start), Math.Min(sHole.Item2, u_end)))
                    End If
                Next
            Next

            If lstBlocked.Count > 0 Then
                ' Same merge sweep as DrawPurlinRun: overlapping spans merge through the running
                ' maximum, and only gaps longer than 500 become sub-runs.
                lstBlocked = lstBlocked.OrderBy(Function(x) x.Item1).ToList()
                Dim curU = u_start
                For Each blk In lstBlocked
                    If blk.Item1 > curU + 500.0 Then lstFree.Add(Tuple.Create(curU, blk.Item1))
                    curU = Math.Max(curU, blk.Item2)
                Next
                If u_end > curU + 500.0 Then lstFree.Add(Tuple.Create(curU, u_end))

                For Each f In lstFree
                    ' Recursive calls omit lstHoles, so each free piece goes straight to
                    ' placement; mainPoly is passed on unchanged.
                    DrawPurlinRunAngled(f.Item1, f.Item2, support_u, v_placement, bSection, sampleLst, origin, dirU, norU, angle, mainPoly)
                Next
                Return
            End If
        End If

        ' ====== LOGIC MỚI: "QUÉT CĂN ĐỀU" (Block-to-Block Symmetry O) cho Xà gồ nghiên ======
        Dim slist As New List(Of Double)(support_u)
        ' The run end becomes a candidate break point just like a support.
        slist.Add(u_end)
        slist.Sort()

        Dim currDrawPos = u_start
        Dim currIterIsEnd As Integer = 0
        Dim bIsFinished = False

        ' First and Last entries play the same roles as in DrawPurlinRun, so sampleLst must be
        ' non-empty and is read as ordered longest first.
        Dim minStock_base = sampleLst.First().Length

        Dim currXEnd As Double

        While Not bIsFinished
            Dim currXStart = currDrawPos
            Dim bestL = 0.0
            Dim bestCol = 6S
            Dim nextSup_Block As Double? = Nothing
            Dim isLastBlock = False

            Dim safeEnd = currDrawPos + minStock_base - 150.0
            ' The last-piece test and support window match DrawPurlinRun: the farthest support in
            ' [currDrawPos + 150, currDrawPos + longest - 150] is kept.
            If currDrawPos + minStock_base >= u_end Then
                isLastBlock = True
            Else
                For Each s In slist
                    If s >= currDrawPos + 150.0 AndAlso s <= safeEnd Then nextSup_Block = s
                Next
            End If

            Dim finalLength_Block As Double = sampleLst.Last().Length

            If isLastBlock Then
                Dim reqL = u_end - currDrawPos
                If reqL < finalLength_Block Then
                    Dim totalSpan = u_end - u_start
                    ' The run is shorter than the shortest stock, so one custom block of exactly
                    ' the run length is created, with width 50 and colour 8.
                    If totalSpan < finalLength_Block Then
                        bestL = totalSpan
                        bestCol = 8S ' Custom Size
                        currXStart = u_start
                        currXEnd = u_end
                        Dim customBlkN = bSection & "X" & Math.Round(bestL, 0).ToString()
                        EnsurePurlinBlock(customBlkN, bestL, 50.0, bestCol)
                    Else
                        bestL = sampleLst.Last().Length
                        bestCol = sampleLst.Last().Color
                        currXEnd = u_end
                        currXStart = u_end - bestL
                        If currXStart < u_start Then currXStart = u_start
                    End If
                Else
                    For i As Integer = sampleLst.Count - 1 To 0 Step -1
                        If sampleLst(i).Length >= reqL Then
                            bestL = sampleLst(i).Length
                            bestCol = sampleLst(i).Color
                            Exit For
                        End If
                    Next
                    currXEnd = u_end
                    ' Aligned to end at u_end; a start before u_start sends the choice to the
                    ' fitting logic below.
                    currXStart = u_end - bestL
                    If currXStart < u_start Then
                        Dim totalSpan = u_end - u_start

                        ' --- HYBRID FEEDER ---
                        Dim fitL = 0.0
                        Dim fitCol = 8S
                        For Each sample In sampleLst
                            If sample.Length <= totalSpan Then
                                fitL = sample.Length
                                fitCol = sample.Color
                                Exit For
                            End If
                        Next

                        ' Same three outcomes as the axis-aligned version. Continue after fitL
                        ' when the remainder is at least the shortest stock. Finish with one fitL
                        ' when the remainder is at most 150. Otherwise draw fitL and continue.
                        If fitL > 0 Then
                            Dim remainder = totalSpan - fitL
                            If remainder >= finalLength_Block Then
                                bestL = fitL
                                bestCol = fitCol
                                currXStart = currDrawPos
                                currXEnd = currDrawPos + bestL
                                isLastBlock = False
                                nextSup_Block = Nothing
                                For Each s In slist
                                    If s >= currDrawPos + 150.0 AndAlso s <= currXEnd - 75.0 Then nextSup_Block = s
                                Next
                            Else
                                ' ** HYBRID OVERLAP FIX (Angled) **
                                If remainder <= 150.0 Then
                                    ' Small-gap: 1 purlin fitL qua đầu cuối
                                    bestL = fitL
                                    bestCol = fitCol
                                    currXStart = currDrawPos
                                    currXEnd = currDrawPos + bestL
                                    isLastBlock = True
                                Else
                                    bestL = fitL
                                    bestCol = fitCol
                                    currXStart = currDrawPos
                                    currXEnd = currDrawPos + bestL
                                    isLastBlock = False ' Đẩy tiếp đoạn sau

                                    nextSup_Block = Nothing
                                    For Each s In slist
                                        If s >= currDrawPos + 150.0 AndAlso s <= currXEnd - 75.0 Then nextSup_Block = s
                                    Next
                                End If
                            End If
                        Else
                            ' No stock fits; a custom block spanning u_start..u_end is created and
                            ' used.
                            bestL = totalSpan
                            bestCol = 8S
                            currXStart = u_start
                            currXEnd = u_end
                            Dim customBlkN = bSection & "X" & Math.Round(bestL, 0).ToString()
                            EnsurePurlinBlock(customBlkN, bestL, 50.0, bestCol)
                        End If
                    End If
                End If
            Else
                If Not nextSup_Block.HasValue Then nextSup_Block = safeEnd
                ' 75 past the support, giving the 150 overlap with the next piece as in
                ' DrawPurlinRun.
                Dim reqL = nextSup_Block.Value - currDrawPos + 75.0
                If reqL < finalLength_Block Then
                    bestL = sampleLst.Last().Length
                    bestCol = sampleLst.Last().Color
                    currXStart = currDrawPos
                    currXEnd = currDrawPos + bestL
                Else
                    For i As Integer = sampleLst.Count - 1 To 0 Step -1
                        If sampleLst(i).Length >= reqL Then
                            bestL = sampleLst(i).Length
                            bestCol = sampleLst(i).Color
                            Exit For
                        End If
                    Next
                    currXStart = currDrawPos
                    currXEnd = currDrawPos + bestL
                End If
            End If

            If Not isLastBlock Then
                ' A tail of 150 or less after this piece ends the run, leaving that tail
                ' uncovered.
                If u_end - currXEnd <= 150.0 Then
                    isLastBlock = True
                End If
            End If

            Dim blkN = bSection & "X" & Math.Round(bestL, 0).ToString()
            ' The lane offset alternates 25 and 75 along norU, the same two lanes as the
            ' axis-aligned version.
            Dim offU = 25.0 + (currIterIsEnd * 50.0)
            ' World insertion point: origin, plus currXStart along dirU, plus the lane offset
            ' along norU. Example: origin (0,0), dirU (0.6,0.8), norU (-0.8,0.6), currXStart 1000,
            ' v_placement 500 and lane 25 give (600 - 420, 800 + 315) = (180, 1115).
            Dim pt3d = origin + dirU * currXStart + norU * (v_placement + offU)

            ' Only X and Y are passed, so the piece is placed at Z = 0; its length runs along dirU
            ' when angle is the angle of dirU from the X axis.
            InsertPurlinAngled(pt3d.X, pt3d.Y, blkN, angle, bestCol)

            If isLastBlock Then
                bIsFinished = True
            Else
                If nextSup_Block.HasValue Then
                    ' The next start is 75 before the support, as in DrawPurlinRun.
                    currDrawPos = nextSup_Block.Value - 75.0
                Else
                    Dim offsetL = 150.0
                    currDrawPos = currXEnd - offsetL
                End If
                currIterIsEnd = 1 - currIterIsEnd
            End If
        End While
    End Sub

    ''' <summary>Lấy hướng chính của sàn: vector đơn vị theo cạnh dài nhất của pline sàn.</summary>
    Public Function GetSlabMainDirection(pline As Polyline) As Vector3d
        ' Picks the longest edge, including the closing edge through Mod, and returns its unit
        ' direction from one vertex to the next, so the sign follows vertex order. Ties keep the
        ' first edge. A polyline whose edges all have zero length returns the X axis.
        Dim maxDist = 0.0
        Dim dirs As New Vector3d(1, 0, 0)
        Dim num = pline.NumberOfVertices
        For ix As Integer = 0 To num - 1
            Dim v1 = pline.GetPoint3dAt(ix)
            Dim v2 = pline.GetPoint3dAt((ix + 1) Mod num)
            Dim d = v1.DistanceTo(v2)
            If d > maxDist Then
                maxDist = d
                dirs = (v2 - v1).GetNormal()
            End If
        Next
        Return dirs
    End Function

    ''' <summary>Lấy ra hai tọa độ đầu cuối giao của cạnh nghiêng Slab bởi đường nằm ngang AC/AB tại v_val, sau đó chia lẻ nếu có tịnh không (lỗ hổng).</summary>
    Public Function FindSlabSpansAtAxisAngled(pline As Polyline, v_val As Double, dirU As Vector3d, norU As Vector3d, refPt As Point3d) As List(Of Tuple(Of Double, Double))
        ' Converts each vertex to (u, v) relative to refPt, collects the u positions where edges
        ' meet the line v = v_val, then pairs them into spans.
        Dim lstVals As New List(Of Double)
        Dim num = pline.NumberOfVertices
        For ix As Integer = 0 To num - 1
            Dim p1 = pline.GetPoint3dAt(ix)
            Dim p2 = pline.GetPoint3dAt((ix + 1) Mod num)

            ' Lấy UV của đỉnh lặp
            Dim u1 = (p1 - refPt).DotProduct(dirU)
            ' Dot products give components along dirU and norU; they are true coordinates only
            ' when both are unit vectors, as PromptSlabDirection returns.
            Dim v1 = (p1 - refPt).DotProduct(norU)
            Dim u2 = (p2 - refPt).DotProduct(dirU)
            Dim v2 = (p2 - refPt).DotProduct(norU)

            ' Check V crossing, hoặc một cạnh trọn vẹn nằm trên mặt V cắt
            If (v1 <= v_val AndAlso v2 > v_val) OrElse (v2 <= v_val AndAlso v1 > v_val) Then
                ' Half-open test (one end at or below, the other strictly above) counts a crossing
                ' through a vertex once; alpha is the fraction along the edge, e.g. v1 -100, v2
                ' 300 and v_val 0 give alpha 0.25.
                Dim alpha = (v_val - v1) / (v2 - v1)
                Dim refX = u1 + alpha * (u2 - u1)
                lstVals.Add(refX)
            ElseIf Math.Abs(v1 - v_val) < 1.0 AndAlso Math.Abs(v2 - v_val) < 1.0 Then
                ' An edge lying within 1 unit of the line adds both its ends, so an outline edge
                ' on the run's line can bound a span.
                lstVals.Add(u1)
                lstVals.Add(u2)
            End If
        Next
        lstVals.Sort()
        Dim lstSpan As New List(Of Tuple(Of Double, Double))
        ' Stepping by two up to Count - 2 pairs the sorted values and ignores a final unpaired
        ' one.
        For i As Integer = 0 To lstVals.Count - 2 Step 2
            lstSpan.Add(Tuple.Create(lstVals(i), lstVals(i + 1)))
        Next
        Return lstSpan
    End Function

    ''' <summary>Lấy ra hai tọa độ đầu cuối giao của cạnh Slab bởi đường nằm ngang AC/AB (is_horiz) ở v_val, sau đó chia lẻ nếu có tịnh không (lỗ hổng).</summary>
    Public Function FindSlabSpansAtAxis(slabPoly As Polyline, axisVal As Double, isHoriz As Boolean) As List(Of Tuple(Of Double, Double))
        ' Slab outlines use the same axis intersection as holes, returning sorted entry/exit
        ' pairs.
        Return FindHoleIntersectionsAtAxis(slabPoly, axisVal, isHoriz)
    End Function

    ''' <summary>Cho user chọn 2 điểm để xác định hướng sàn xoay.
    ''' Nếu hủy chọn (không chọn điểm) thì trả về Nothing, xem như user muốn trục song song lưới Ox Oy.</summary>
    Public Function PromptSlabDirection(ed As Editor) As Tuple(Of Vector3d, Vector3d, Point3d)
        ' Returns (direction, perpendicular, origin), or Nothing to tell the caller to keep axes
        ' parallel to X and Y.
        ed.WriteMessage(vbLf & ">> Chọn 2 điểm để xác định hướng sàn xoay, hoặc Enter = song song X/Y.")
        Dim opt As New PromptPointOptions(vbLf & ">> Chọn điểm gốc hướng (Enter = song song X/Y): ")
        ' AllowNone lets Enter on the first prompt return a non-OK status, which selects the X/Y
        ' grid; cancelling does the same.
        opt.AllowNone = True
        Dim res = ed.GetPoint(opt)
        If res.Status <> PromptStatus.OK Then
            ed.WriteMessage(vbLf & ">> Sử dụng lưới song song X/Y.")
            Return Nothing
        End If
        Dim ptOrigin = res.Value

        Dim opt2 As New PromptPointOptions(vbLf & ">> Chọn điểm hướng chính: ")
        opt2.AllowNone = False
        ' The second prompt draws a rubber band from the first point; cancelling it also falls
        ' back to the X/Y grid.
        opt2.BasePoint = ptOrigin
        opt2.UseBasePoint = True
        Dim res2 = ed.GetPoint(opt2)
        If res2.Status <> PromptStatus.OK Then
            ed.WriteMessage(vbLf & ">> Hủy chọn hướng, sử dụng lưới song song X/Y.")
            Return Nothing
        End If
        Dim ptTarget = res2.Value

        Dim vecU = (ptTarget - ptOrigin).GetNormal()
        ' vecV is vecU turned 90 degrees anticlockwise in XY, giving a perpendicular pair for the
        ' dirU/norU parameters of the angled routines. Example: points (0,0) and (10,10) give vecU
        ' (0.707, 0.707), vecV (-0.707, 0.707) and 45 degrees.
        Dim vecV = New Vector3d(-vecU.Y, vecU.X, 0.0)
        ' Atan2 yields an angle between -180 and 180 degrees, rounded to one decimal for the
        ' message only.
        Dim mathDeg = Math.Round(Math.Atan2(vecU.Y, vecU.X) * 180.0 / Math.PI, 1)
        ed.WriteMessage(vbLf & $">> Hướng sàn xoay = {mathDeg}°.")
        Return Tuple.Create(vecU, vecV, ptOrigin)
    End Function

End Module
End Namespace
