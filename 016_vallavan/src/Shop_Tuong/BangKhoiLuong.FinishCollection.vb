' Finds and links drawing objects that share a label, and collects finish quantity rows from
' construction components. NoiLine gathers one point per match from walls, wall openings, the
' latest floor and finish results, openings inside component blocks, and finally named components.
' It can then draw lines from a start point to each of those points, on layer SXC_NOIKL.
' ThuThapHoanThien measures each selected curve, or every model space curve when nothing is
' selected, according to its component type, merges identical rows by a text key and sorts and
' numbers them. HinhChuNhatBox and DoMatTuongOp support it with a rectangle test and a search for
' the host wall, and InvM and Mv convert millimetres to metres.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Shop_Tuong
    Partial Public Module BangKhoiLuong

        ''' <summary>Nối line từ một điểm tới mọi đối tượng mang ký hiệu cho trước; trả về số điểm tìm được</summary>
        Public Function NoiLine(db As Database, kyHieu As String, tuDiem As Point3d,
                                Optional veLine As Boolean = True,
                                Optional viTri As List(Of Point3d) = Nothing) As Integer
            ' Every point from all five passes goes into this one list; its count is the return
            ' value, and the same points are copied to viTri and used as the line endpoints.
            Dim dsDiem As New List(Of Point3d)
            ' Reading and drawing share one transaction, so new lines persist only through the
            ' Commit at the end.
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

                ' ── Tường và ô cửa trên tường ──
                For Each oid In ms
                    ' Only polylines that carry wall data count as walls; any other entity in this
                    ' pass is skipped.
                    Dim pl = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
                    If pl Is Nothing Then Continue For
                    Dim wd = WallEngine.ReadWallData(tr, oid)
                    If wd Is Nothing Then Continue For
                    Dim hdl = pl.Handle.ToString()
                    ' The wall name is trimmed and compared without case, but kyHieu is not
                    ' trimmed, so "T1 " on a wall matches "t1" while a kyHieu with spaces matches
                    ' nothing.
                    If String.Equals(wd.Name.Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then
                        ' The wall's note block position is preferred (an empty id selects the
                        ' wall itself); when there is none, the point halfway along the polyline
                        ' by length is used.
                        Dim pGhiChu = WallEngine.ViTriBlockGhiChu(db, tr, hdl, "")
                        dsDiem.Add(If(pGhiChu.HasValue, pGhiChu.Value, pl.GetPointAtDist(pl.Length / 2)))
                    End If
                    ' Openings are checked on every wall, not only on walls whose name matches, so
                    ' one wall can add its own point and one point per matching opening.
                    For Each op In wd.Openings
                        If String.Equals(op.Name.Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then
                            Dim pOp = WallEngine.ViTriBlockGhiChu(db, tr, hdl, op.IdHieuLuc())
                            If pOp.HasValue Then
                                dsDiem.Add(pOp.Value)
                            Else
                                ' The fallback point is the opening centre along the wall, clamped
                                ' to 0..Length; for example DistAlong 5800 and Width 900 on a 6000
                                ' long wall give 6250, clamped to 6000, the wall end.
                                Dim dViTri = Math.Max(0, Math.Min(pl.Length, op.DistAlong + op.Width / 2))
                                dsDiem.Add(pl.GetPointAtDist(dViTri))
                            End If
                        End If
                    Next
                Next

                ' ── Sàn đã tính gần nhất ──
                Dim daCo As Boolean = False
                ' daCo becomes true when the label occurs in the latest floor or finish tables;
                ' that turns off the name-based component pass below.
                For Each san In DsSanGanNhat
                    If Not String.Equals(If(san.KyHieu, "").Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then Continue For
                    daCo = True
                    For Each tam In san.CacTam
                        ' Stored centres are 2D and are placed at Z = 0.
                        dsDiem.Add(New Point3d(tam.X, tam.Y, 0))
                    Next
                Next

                ' ── Lỗ mở trong block cấu kiện ──
                For Each oid In ms
                    Dim brf = TryCast(tr.GetObject(oid, OpenMode.ForRead), BlockReference)
                    If brf Is Nothing Then Continue For
                    ' Exit For adds at most one point, the insertion point, per block reference,
                    ' even when several of its openings carry the label.
                    For Each lo In CauKienEngine.DocLoMo(tr, oid)
                        If String.Equals(If(lo.Name, "").Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then
                            dsDiem.Add(brf.Position)
                            Exit For
                        End If
                    Next
                Next

                ' ── Hoàn thiện đã tính gần nhất ──
                For Each ht In DsHoanThienGanNhat
                    If Not String.Equals(If(ht.KyHieu, "").Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then Continue For
                    daCo = True
                    For Each tam In ht.CacTam
                        dsDiem.Add(New Point3d(tam.X, tam.Y, 0))
                    Next
                Next

                ' ── Cấu kiện theo tên (chỉ khi chưa có trong bảng sàn/hoàn thiện) ──
                For Each oid In ms
                    ' daCo is already final here, so when it is true no component is visited at
                    ' all.
                    If daCo Then Exit For
                    Dim cd = CauKienEngine.DocData(tr, oid)
                    If cd Is Nothing Then Continue For
                    If Not String.Equals(If(cd.Ten, "").Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim ent = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                    ' A block component adds its insertion point and a curve component adds its
                    ' midpoint by length; any other entity type adds nothing.
                    Dim blk = TryCast(ent, BlockReference)
                    If blk IsNot Nothing Then
                        dsDiem.Add(blk.Position)
                    Else
                        Dim cvv = TryCast(ent, Curve)
                        If cvv IsNot Nothing Then
                            Try
                                ' A curve whose length cannot be evaluated is skipped silently.
                                dsDiem.Add(cvv.GetPointAtDist(cvv.GetDistanceAtParameter(cvv.EndParam) / 2))
                            Catch
                            End Try
                        End If
                    End If
                Next

                ' viTri is appended to, not cleared, so a caller can gather points for several
                ' labels into one list.
                If viTri IsNot Nothing Then viTri.AddRange(dsDiem)

                ' When veLine is False or nothing matched, no layer is created and nothing is
                ' drawn, but the count is still returned.
                If veLine AndAlso dsDiem.Count > 0 Then
                    Dim layId = LayerHelper.EnsureLayer(db, tr, "SXC_NOIKL", 8)
                    Dim bangMau As Short() = {1, 2, 3, 4, 5, 6, 30, 40, 90, 130, 210, 200, 150, 11, 51, 231}
                    Dim mauDaDung As New HashSet(Of Short)
                    ' Colours already used on the connector layer are collected so that each run's
                    ' fan of lines gets a colour not yet seen there.
                    For Each oid In ms
                        Dim ent = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                        If ent IsNot Nothing AndAlso ent.Layer = "SXC_NOIKL" Then mauDaDung.Add(CShort(ent.ColorIndex))
                    Next
                    ' Chọn màu chưa dùng trên layer nối
                    Dim mau As Short = 0
                    For Each m In bangMau
                        If Not mauDaDung.Contains(m) Then
                            mau = m
                            Exit For
                        End If
                    Next
                    ' When all sixteen palette colours are taken, the pick rotates by the number
                    ' of distinct colours in use; for example 18 colours in use gives index 18 Mod
                    ' 16 = 2, colour 3.
                    If mau = 0 Then mau = bangMau(mauDaDung.Count Mod bangMau.Length)
                    ' Model space is opened for write only now, after all read passes are
                    ' finished.
                    Dim msGhi = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    For Each p In dsDiem
                        ' All lines share the start point tuDiem and one colour, so a single call
                        ' draws a fan from one point.
                        Dim ln As New Line(tuDiem, p)
                        ln.LayerId = layId
                        ln.ColorIndex = mau
                        msGhi.AppendEntity(ln)
                        tr.AddNewlyCreatedDBObject(ln, True)
                    Next
                End If
                tr.Commit()
            End Using
            Return dsDiem.Count
        End Function

        ''' <summary>Thu thập các dòng khối lượng hoàn thiện (tường, chỉ, sàn/trần và lỗ thủng)</summary>
        Private Function ThuThapHoanThien(db As Database, sel As ObjectIdCollection) As List(Of KLHoanThienDong)
            ' dsMap merges rows by key; dsOrd keeps each first occurrence and is the list that is
            ' sorted and returned.
            Dim dsMap As New Dictionary(Of String, KLHoanThienDong)
            Dim dsOrd As New List(Of KLHoanThienDong)
            Using tr = db.TransactionManager.StartTransaction()
                Dim ids As New List(Of ObjectId)
                ' A null or empty selection means the whole of model space is scanned.
                If sel IsNot Nothing AndAlso sel.Count > 0 Then
                    For Each oid As ObjectId In sel : ids.Add(oid) : Next
                Else
                    Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    For Each oid In ms : ids.Add(oid) : Next
                End If

                ' Them stores a row the first time its key appears; later rows with the same key
                ' only increment SoLuong on the first row, so their lengths and areas are not
                ' added to it.
                Dim Them = Sub(key As String, dong As KLHoanThienDong, pos As Point2d)
                               Dim existing As KLHoanThienDong = Nothing
                               If dsMap.TryGetValue(key, existing) Then
                                   existing.SoLuong += 1
                               Else
                                   dsMap(key) = dong : dsOrd.Add(dong)
                               End If
                           End Sub

                For Each objId In ids
                    Dim cdata = CauKienEngine.DocData(tr, objId)
                    If cdata Is Nothing Then Continue For
                    ' Only objects whose Loai matches a registered component type are measured.
                    Dim lk = LoaiCauKienStore.FindBySymbol(cdata.Loai)
                    If lk Is Nothing Then Continue For

                    Dim cv = TryCast(tr.GetObject(objId, OpenMode.ForRead), Curve)
                    If cv Is Nothing Then Continue For
                    Dim chieuDai As Double
                    ' Length is the distance from start to end parameter; objects that fail here
                    ' or are shorter than 1 unit produce no row.
                    Try : chieuDai = cv.GetDistanceAtParameter(cv.EndParam) - cv.GetDistanceAtParameter(cv.StartParam) : Catch : Continue For : End Try
                    If chieuDai < 1.0 Then Continue For
                    Dim pCen As Point3d
                    ' The midpoint by length serves as the row position and as the probe point for
                    ' finding the host wall, with the start point as fallback.
                    Try : pCen = cv.GetPointAtDist(chieuDai / 2) : Catch : pCen = cv.StartPoint : End Try
                    Dim pos2 As New Point2d(pCen.X, pCen.Y)
                    ' An empty name falls back to the type symbol, so unnamed components of one
                    ' type share a key and merge into one counted row.
                    Dim tenGoc = If(cdata.Ten, "").Trim() : If tenGoc.Length = 0 Then tenGoc = lk.Symbol

                    ' TinhChat decides the measure: TT_CAO gives wall length with height, TT_MET
                    ' gives length only, PHU_M2 gives closed area; any other value adds no row.
                    Select Case lk.TinhChat
                        Case "TT_CAO"
                            ' Tường gạch: đo chiều cao thực từ CauKienData
                            Dim caoRaw = cdata.Cao   ' mm từ proxy (Tường: H... )
                            If caoRaw <= 0 Then Continue For
                            ' Phát hiện dọc tường cửa mở, lấy chiều rộng trừ trét thực tế
                            Dim trutratMode As String = ""
                            Dim truCua As New List(Of Double())   ' {dRong, caoNgam, cao}
                            ' Only symbol OP looks up a host wall; for other types the plaster
                            ' mode and the door list stay empty.
                            If String.Equals(lk.Symbol, "OP", StringComparison.OrdinalIgnoreCase) Then
                                trutratMode = DoMatTuongOp(db, tr, cv, pCen, truCua)
                            End If
                            Dim truCuaStr As String = ""
                            For Each tc In truCua
                                ' Door cuts are written into the key as width x sill x height in
                                ' whole numbers, e.g. {900.4, 0, 2100} gives "900x0x2100,". OP
                                ' walls therefore merge only with the same name, plaster mode and
                                ' door cuts; length and height are not part of the key.
                                truCuaStr &= CInt(tc(0)) & "x" & CInt(tc(1)) & "x" & CInt(tc(2)) & ","
                            Next
                            Them("N|" & tenGoc & "|" & trutratMode & "|" & truCuaStr,
                                  New KLHoanThienDong With {.KyHieu = tenGoc, .Loai = lk.Symbol,
                                        .TenLoai = lk.Name, .TinhChat = "TT_CAO",
                                        .DaiMm = chieuDai, .CaoMm = caoRaw, .LaChuNhat = True,
                                        .TruTratMode = trutratMode, .TruCua = truCua}, pos2)

                        Case "TT_MET"
                            ' The key is the name alone, so every TT_MET item of one name merges
                            ' and keeps the first item's length.
                            Them("N|" & tenGoc, New KLHoanThienDong With {.KyHieu = tenGoc, .Loai = lk.Symbol,
                                        .TenLoai = lk.Name, .TinhChat = "TT_MET", .DaiMm = chieuDai}, pos2)

                        Case "PHU_M2"
                            ' Sàn/Trần kín: diện tích từ đa giác thực
                            If Not cv.Closed Then Continue For
                            Dim dtMm2 As Double = 0
                            Try : dtMm2 = Math.Abs(cv.Area) : Catch : End Try
                            If dtMm2 < 100 Then Continue For
                            ' Kiểm tra hình chữ nhật (bounding box < 1% sai số)
                            Dim bPts = SanEngine.LayMauCurve(cv)
                            Dim bDai As Double = 0, bCao As Double = 0
                            Dim laChuNhat = HinhChuNhatBox(bPts, dtMm2, bDai, bCao)
                            Dim bTam = SanEngine.TamDaGiac(bPts)
                            If laChuNhat Then
                                Them("N|" & tenGoc,
                                     New KLHoanThienDong With {.KyHieu = tenGoc, .Loai = lk.Symbol,
                                         .TenLoai = lk.Name, .TinhChat = "PHU_M2",
                                         .DaiMm = bDai, .CaoMm = bCao, .LaChuNhat = True,
                                         .DienTichMm2 = dtMm2}, bTam)
                            Else
                                Them("N|" & tenGoc,
                                     New KLHoanThienDong With {.KyHieu = tenGoc, .Loai = lk.Symbol,
                                         .TenLoai = lk.Name, .TinhChat = "PHU_M2",
                                         .DienTichMm2 = dtMm2}, bTam)
                            End If

                            ' ── Theo dõi lỗ thủng trên mặt sàn/trần này ──
                            For Each objLoId In ids
                                If objLoId = objId Then Continue For  ' bỏ qua chính mình
                                Dim cdataLo = CauKienEngine.DocData(tr, objLoId)
                                If cdataLo Is Nothing OrElse Not SanEngine.LaLoThung(cdataLo) Then Continue For
                                Dim cvLo = TryCast(tr.GetObject(objLoId, OpenMode.ForRead), Curve)
                                If cvLo Is Nothing OrElse Not cvLo.Closed Then Continue For
                                ' Kiểm tra lỗ nằm trong phạm vi sàn
                                Dim loPts = SanEngine.LayMauCurve(cvLo)
                                If loPts.Count = 0 Then Continue For
                                Dim loTam = SanEngine.TamDaGiac(loPts)
                                ' A hole belongs to this surface when its centroid lies inside the
                                ' sampled outline; a hole inside two overlapping surfaces is
                                ' counted for each.
                                If Not DamEngine.PointInPoly(loTam, bPts) Then Continue For
                                ' Tính kích thước lỗ
                                Dim loDtMm2 = Math.Abs(cvLo.Area)
                                Dim loDai As Double = 0, loCao As Double = 0
                                Dim loChuNhat = HinhChuNhatBox(loPts, loDtMm2, loDai, loCao)
                                Dim tenLo = "Lỗ thủng " & lk.Name
                                Dim kyHieuLo = If(cdataLo.Ten, "").Trim()
                                If kyHieuLo.Length = 0 Then kyHieuLo = "LO"
                                If loChuNhat Then
                                    ' The hole key uses the surface's type symbol and the hole
                                    ' name, not the surface name, so same-named holes on different
                                    ' surfaces of one type merge into one counted row.
                                    Them("L|" & lk.Symbol & "|" & kyHieuLo,
                                         New KLHoanThienDong With {.KyHieu = kyHieuLo, .Loai = lk.Symbol,
                                             .TenLoai = tenLo, .TinhChat = "PHU_M2",
                                             .DaiMm = loDai, .CaoMm = loCao, .LaChuNhat = True,
                                             .DienTichMm2 = loDtMm2,
                                             .LaLo = True}, loTam)
                                Else
                                    Them("L|" & lk.Symbol & "|" & kyHieuLo,
                                         New KLHoanThienDong With {.KyHieu = kyHieuLo, .Loai = lk.Symbol,
                                             .TenLoai = tenLo, .TinhChat = "PHU_M2",
                                             .DienTichMm2 = loDtMm2,
                                             .LaLo = True}, loTam)
                                End If
                            Next
                    End Select
                Next
                ' Nothing was modified; the commit just closes the read transaction.
                tr.Commit()
            End Using
            ' Sắp xếp nhất quán cho GAN_NHAT theo thứ tự loại cấu kiện
            Dim thuTu As Func(Of String, Integer) = Function(sym As String)
                                                       For k = 0 To LoaiCauKienStore.Items.Count - 1
                                                           If String.Equals(LoaiCauKienStore.Items(k).Symbol, sym, StringComparison.OrdinalIgnoreCase) Then Return k
                                                       Next
                                                       Return 999
                                                   End Function
            ' Rows are ordered by type position first and then by KyHieu, using String.CompareTo,
            ' which is culture-aware.
            dsOrd.Sort(Function(a, b)
                           Dim ia = thuTu(a.Loai)
                           Dim ib = thuTu(b.Loai)
                           If ia <> ib Then Return ia.CompareTo(ib)
                           Return If(a.KyHieu, "").CompareTo(If(b.KyHieu, ""))
                       End Function)

            ' Tự đánh KyHieu cho các mục chưa có tên
            Dim dem As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For Each dong In dsOrd
                If If(dong.KyHieu, "").Trim().Length > 0 Then Continue For   ' đã có tên đặt riêng
                Dim khoaDem = dong.Loai & If(dong.LaLo, "|L", "")          ' "OP|L" cho lỗ OP
                Dim n As Integer = 0
                dem.TryGetValue(khoaDem, n)
                n += 1
                dem(khoaDem) = n
                ' Lỗ: OP-L1, OP-L2... | Thường: OP-1, OP-2...
                dong.KyHieu = dong.Loai & If(dong.LaLo, "-L", "-") & n
            Next

            Return dsOrd
        End Function

        ''' <summary>Kiểm tra đa giác có phải hình chữ nhật axis-aligned (sai số bounding-box &lt;1%)</summary>
        Private Function HinhChuNhatBox(pts As List(Of Point2d), dtThuc As Double, ByRef dx As Double, ByRef dy As Double) As Boolean
            ' Fewer than four points cannot form a rectangle; on any False result dx and dy are
            ' left unchanged.
            If pts Is Nothing OrElse pts.Count < 4 Then Return False
            Dim minX = Double.MaxValue, maxX = Double.MinValue
            Dim minY = Double.MaxValue, maxY = Double.MinValue
            For Each v In pts
                minX = Math.Min(minX, v.X) : maxX = Math.Max(maxX, v.X)
                minY = Math.Min(minY, v.Y) : maxY = Math.Max(maxY, v.Y)
            Next
            Dim bw = maxX - minX : Dim bh = maxY - minY
            Dim dtBox = bw * bh
            ' A bounding box or real area under 1 square unit is rejected, which also keeps the
            ' division below away from zero.
            If dtBox < 1 OrElse dtThuc < 1 Then Return False
            ' Sai số > 1% → không phải hình chữ nhật
            If Math.Abs(dtBox - dtThuc) / dtBox >= 0.01 Then Return False
            dx = bw : dy = bh
            Return True
        End Function

        ''' <summary>
        ''' Tìm tường chủ gần điểm giữa của tường OP.
        ''' Trả về chế độ trát phía gần điểm giữa: "x"/"xx"/"";
        ''' các ô cửa của tường chủ nằm trong đoạn curve được thêm vào truCua.
        ''' </summary>
        Private Function DoMatTuongOp(db As Database, tr As Transaction,
                                       cv As Curve, pMid As Point3d,
                                       truCua As List(Of Double())) As String
            ' The closest qualifying wall so far is kept, together with its plaster mode, its
            ' polyline and its wall data.
            Dim bestDist As Double = Double.MaxValue : Dim bestSide As String = ""
            Dim bestPl As Polyline = Nothing : Dim bestWd As WallData = Nothing
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

            For Each id2 As ObjectId In ms
                Dim pl = TryCast(tr.GetObject(id2, OpenMode.ForRead), Polyline) : If pl Is Nothing Then Continue For
                Dim wd = WallEngine.ReadWallData(tr, id2)
                If wd Is Nothing OrElse wd.Width <= 0 Then Continue For
                Try
                    Dim ptClose = pl.GetClosestPointTo(pMid, False)
                    Dim dist = ptClose.DistanceTo(pMid)
                    Dim halfW = wd.Width / 2.0
                    ' A wall qualifies only within half its width plus 200 of pMid, e.g. within
                    ' 300 for width 200, and only if strictly closer than the current best.
                    If dist > halfW + 200 OrElse dist >= bestDist Then Continue For

                    ' Xác định phía: tích có hướng
                    Dim param = pl.GetParameterAtPoint(ptClose)
                    Dim tangent = pl.GetFirstDerivative(param).GetNormal()
                    ' The tangent turned 90° anticlockwise points to the wall's left, so a
                    ' positive dot product places pMid on the left and selects PlasterLeft.
                    Dim normal = New Vector3d(-tangent.Y, tangent.X, 0)
                    Dim side = If((pMid - ptClose).DotProduct(normal) > 0, wd.PlasterLeft, wd.PlasterRight)

                    bestDist = dist
                    ' Plaster mode is reported only when that side has plaster; otherwise the
                    ' result is an empty string.
                    bestSide = If(side.CoTrat(), side.Mode, "")
                    bestPl = pl : bestWd = wd
                Catch : End Try
            Next

            ' ── Đo "trừ cửa": ô cửa của tường chủ nằm trong đoạn curve ──
            If bestPl IsNot Nothing AndAlso truCua IsNot Nothing AndAlso bestWd.Openings.Count > 0 Then
                Try
                    ' Both curve ends are projected onto the host wall to get a range of distances
                    ' along it, swapped if needed so that dc0 <= dc1.
                    Dim dc0 = bestPl.GetDistAtPoint(bestPl.GetClosestPointTo(cv.StartPoint, False))
                    Dim dc1 = bestPl.GetDistAtPoint(bestPl.GetClosestPointTo(cv.EndPoint, False))
                    If dc0 > dc1 Then
                        Dim sw = dc0 : dc0 = dc1 : dc1 = sw
                    End If

                    For Each op In bestWd.Openings
                        ' The overlap of opening [DistAlong, DistAlong+Width] with the range is
                        ' the cut width; for range 1000..4000 and an opening at 3500 with width
                        ' 900 the overlap is 500.
                        Dim oEnd = Math.Min(dc1, op.DistAlong + op.Width)
                        Dim oStart = Math.Max(dc0, op.DistAlong)
                        Dim ol = oEnd - oStart
                        ' Only overlaps over 1 unit with a positive door height are recorded; if
                        ' an exception occurs mid-loop, entries added before it remain in truCua.
                        If ol > 1.0 AndAlso op.DoorHeight > 0 Then truCua.Add(New Double() {ol, op.SillHeight, op.DoorHeight})
                    Next
                Catch : End Try
            End If
            ' An empty string means no wall was close enough or the near side has no plaster.
            Return bestSide
        End Function

        Private Function InvM(vMm As Double) As String
            ' Gives metres with at most three decimals using a '.' separator whatever the culture,
            ' e.g. 2500 gives "2.5".
            Return (vMm / 1000.0).ToString("0.###", Globalization.CultureInfo.InvariantCulture)
        End Function
        Private Function Mv(vMm As Double) As Double
            ' Gives metres rounded to three decimals, e.g. 1234.56 gives 1.235.
            Return Math.Round(vMm / 1000.0, 3)
        End Function

    End Module
End Namespace
