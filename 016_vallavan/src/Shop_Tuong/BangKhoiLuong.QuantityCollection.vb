' Builds quantity take-off rows from walls, doors, columns, beams, lintels/ties, slabs, finishes
' and other walls in model space, either for every entity or only for a given selection. The work
' runs as a series of passes, each in its own transaction. Wall centerlines are gathered first and
' labelled and numbered through WallEngine when needed; only then are walls and their openings
' grouped, followed by columns, beams and lintels, slabs, finishes and other walls. Each pass
' groups entities by a text key in a dictionary: the first entity of a key fixes the row's
' dimensions, and later ones add to its count and deduction terms. Wall and door rows go into the
' two caller-owned lists, while the other categories replace the module's DsCotGanNhat,
' DsLanhToGanNhat, DsGiangGanNhat, DsDamGanNhat, DsSanGanNhat and DsHoanThienGanNhat lists, so
' those hold the result of the most recent call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Ext

Namespace Shop_Tuong
Partial Public Module BangKhoiLuong

    ' ================= THU THẬP KHỐI LƯỢNG =================
    ''' <summary>Thu thập khối lượng tường, cửa, cột, lanh tô/giằng, dầm, sàn, hoàn thiện và tường khác.
    ''' - sel = Nothing hoặc rỗng: tự scan toàn bộ modelspace.
    ''' - sel có item: chỉ xử lý các đối tượng được chọn.
    ''' Khi tường chưa có tên, tự động ghi nhãn trước khi thu thập.</summary>
    ''' <param name="db">Database hiện hành.</param>
    ''' <param name="sel">ObjectId các đối tượng được chọn (có thể Nothing hoặc rỗng).</param>
    ''' <returns>Tổng số dòng thu thập được.</returns>
    Public Function ThuThap(ByVal db As Database, ByVal sel As ObjectIdCollection,
                            ByVal dsTuong As List(Of KLTuongDong), ByVal dsCua As List(Of KLCuaDong),
                            Optional ByVal datLaiTen As Boolean = False) As Integer
        ' 0. Chuẩn bị
        If sel IsNot Nothing AndAlso sel.Count = 0 Then sel = Nothing
        ' The caller's lists are emptied first, so they hold only this call's rows. The line above
        ' has already turned an empty selection into Nothing, so an empty selection means a full
        ' model-space scan rather than nothing to do.
        dsTuong.Clear()
        dsCua.Clear()

        ' --- Bước 1: Thu thập ObjectId của tất cả tường cần xử lý ---
        Dim dsId As New List(Of ObjectId)()

        ' Each pass opens its own transaction and commits it even though it only reads, which
        ' keeps the labelling and numbering calls between passes outside any open transaction.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            ' In selection mode, each picked id is passed through ResolveCenterlineId, and the
            ' result, not the picked object, is what gets measured.
            If sel IsNot Nothing AndAlso sel.Count > 0 Then
                ' ---- CHẾ ĐỘ 1: Người dùng chọn đối tượng ----
                ' Lọc duy nhất, giải quyết qua ResolveCenterlineId.
                Dim dsChon As New HashSet(Of ObjectId)()
                For Each id As Object In sel
                    Dim objId As ObjectId = CType(id, ObjectId)
                    Dim idTarget As ObjectId = WallEngine.ResolveCenterlineId(db, tr, objId)
                    ' A null result drops the pick. The HashSet stops a centerline reached from
                    ' several picked objects from being listed twice, while dsId keeps the order
                    ' in which centerlines were first met.
                    If Not idTarget.IsNull AndAlso dsChon.Add(idTarget) Then dsId.Add(idTarget)
                Next

            Else
                ' ---- CHẾ ĐỘ 2: Tự scan toàn bộ tường trong modelspace ----
                For Each objId As ObjectId In ms
                    ' In scan mode, a model-space entity counts as a wall only if it is a Polyline
                    ' that carries WallData; everything else is left to the later passes.
                    Dim obj As DBObject = tr.GetObject(objId, OpenMode.ForRead)
                    If Not TypeOf obj Is Polyline Then Continue For
                    If WallEngine.ReadWallData(tr, objId) Is Nothing Then Continue For
                    dsId.Add(objId)
                Next
            End If

            tr.Commit()
        End Using

        ' --- Bước 2: Tạo nhãn cho tường chưa có TenTuong ---
        Dim canTaoNhan As Boolean = False
        ' This read-only pass only decides whether labelling is needed, and it stops at the first
        ' wall whose Name trims to empty.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In dsId
                Dim wd As WallData = WallEngine.ReadWallData(tr, id)
                If wd IsNot Nothing AndAlso wd.Name.Trim().Length = 0 Then
                    canTaoNhan = True : Exit For
                End If
            Next
            tr.Commit()
        End Using
        ' GhiChuTatCa runs when some wall is unnamed or when datLaiTen asks for renaming. It runs
        ' before step 3 reads the names, so the grouping key below sees the new labels.
        If canTaoNhan OrElse datLaiTen Then
            Dim dsOid As New ObjectIdCollection
            For Each Id As ObjectId In dsId
                dsOid.Add(Id)
            Next
            Dim count = 0
            WallEngine.GhiChuTatCa(db, dsOid, count, datLaiTen)
        End If

        ' --- Đánh số tường trùng ---
        If Not datLaiTen AndAlso dsId.Count > 0 Then
            ' Duplicate-wall numbering is skipped when datLaiTen is set or when no wall was found.
            ' Any exception it throws is swallowed, and collection goes on with the names as they
            ' stand.
            Dim dsOid As New ObjectIdCollection
            For Each Id As ObjectId In dsId : dsOid.Add(Id) : Next
            Try : WallEngine.DanhSoTrungTuong(db, dsOid) : Catch : End Try
        End If

        ' Chỉ giữ các đối tượng được chọn còn hợp lệ (chưa bị xóa)
        If sel IsNot Nothing AndAlso sel.Count > 0 Then
            ' The selection is rebuilt from ids that are still valid and not erased, so later
            ' passes never open an erased id. If every picked id is gone, sel becomes an empty
            ' collection, not Nothing, so the later passes process nothing instead of falling back
            ' to a full scan.
            Dim dsHopLe As New ObjectIdCollection
            For Each id As Object In sel
                Dim objId As ObjectId = CType(id, ObjectId)
                If objId.IsValid AndAlso Not objId.IsErased Then dsHopLe.Add(objId)
            Next
            sel = dsHopLe
        End If

        ' --- Bước 3: Duyệt ObjectId đã lọc → tính khối lượng ---
        Dim dsDiem As New Dictionary(Of String, KLTuongDong)
        ' dsDiem, keyed by wall name and later also by "K|" other-wall keys, and dsCua_Dict, keyed
        ' by door symbol, each hold one row per key; a key seen again only adds to the existing
        ' row.
        Dim dsCua_Dict As New Dictionary(Of String, KLCuaDong)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each idCenterline As ObjectId In dsId
                ' Đọc dữ liệu WallData từ tim
                Dim wd As WallData = WallEngine.ReadWallData(tr, idCenterline)
                Dim plCl As Polyline = TryCast(tr.GetObject(idCenterline, OpenMode.ForRead), Polyline)
                ' Ids whose WallData or polyline can no longer be read are skipped silently.
                If wd Is Nothing OrElse plCl Is Nothing Then Continue For

                ' --- Gom tường theo TenTuong ---
                Dim key As String = If(wd.Name.Trim().Length > 0, wd.Name.Trim(), "(?)")
                Dim diem As KLTuongDong = Nothing
                ' The first wall with a given name fixes the row's length, height, thickness,
                ' material and plaster. Later walls with the same name only raise SoLuong and add
                ' their handle, so their lengths are not summed into Dai. All unnamed walls share
                ' the "(?)" row.
                If Not dsDiem.TryGetValue(key, diem) Then
                    diem = New KLTuongDong With {.KyHieu = key,
                         .Dai = plCl.Length, .Cao = wd.Height, .Day = wd.Width,
                         .KyHieuVL = wd.MaterialSymbol.Trim()}
                    Dim mat As WallMaterial = MaterialStore.FindBySymbol(diem.KyHieuVL)
                    If mat IsNot Nothing Then diem.TenVL = mat.Name : diem.HatchPattern = mat.HatchPattern
                    ' Plaster slots 0 to 3 follow the order left, right, top, bottom. A side
                    ' without plaster gets no CaoTrat or ModeTrat set here, and the opening loops
                    ' below treat an empty mode as unplastered.
                    Dim plasters = {wd.PlasterLeft, wd.PlasterRight, wd.PlasterTop, wd.PlasterBottom}
                    For j = 0 To 3
                        If plasters(j).CoTrat() Then
                            diem.CaoTrat(j) = plasters(j).ChieuCaoTrat(wd.Height)
                            diem.ModeTrat(j) = plasters(j).Mode
                        End If
                    Next
                    dsDiem(key) = diem
                End If
                diem.SoLuong += 1
                diem.DsHandle.Add(plCl.Handle.ToString())
                ' --- Trừ giao tường ---
                Try
                    ' Intersection deductions are appended once per wall instance, so a row with
                    ' SoLuong 3 carries three walls' terms. An exception leaves only this wall
                    ' without deductions.
                    Dim info = WallEngine.TinhTruGiao(db, tr, idCenterline, wd, plCl)
                    diem.XayGiao.AddRange(info.XayGiao)
                    diem.TratGiaoTrong.AddRange(info.TratGiaoTrong)
                    diem.TratGiaoNgoai.AddRange(info.TratGiaoNgoai)
                Catch
                End Try
                ' --- Cửa trên tim tường ---
                For Each op As WallOpening In wd.Openings
                    ' Each opening adds one masonry deduction term to the wall row, in the order
                    ' width, door height, sill height.
                    diem.SLCua += 1
                    diem.XayCua.Add(New Double() {op.Width, op.DoorHeight, op.SillHeight})
                    ' Trát cửa theo Trong/Ngoài (ModeTrat), giới hạn trong cao trát (CaoTrat).
                    For j = 0 To 1
                        ' Only the left and right slots (0 and 1) get opening plaster. The
                        ' opening's vertical span is clipped to the range from 0 to the plaster
                        ' height: with sill 900, door 1200 and plaster height 1800, yLo = 900 and
                        ' yHi = min(1800, 2100) = 1800, giving 900. An opening lying wholly above
                        ' the plaster gives 0 and is skipped.
                        If diem.ModeTrat(j) = "" Then Continue For
                        Dim capH As Double = diem.CaoTrat(j)
                        Dim yLo = Math.Max(0, op.SillHeight)
                        Dim yHi = Math.Min(capH, op.SillHeight + op.DoorHeight)
                        Dim tratCuaH = Math.Max(0, yHi - yLo)
                        If tratCuaH <= 0 Then Continue For
                        ' Only the exact text "Trong" counts as inside; any other non-empty mode
                        ' goes to the outside list.
                        If diem.ModeTrat(j) = "Trong" Then
                            diem.TratCuaTrong.Add(New Double() {op.Width, tratCuaH})
                        Else
                            diem.TratCuaNgoai.Add(New Double() {op.Width, tratCuaH})
                        End If
                    Next
                    ' Gom cửa theo ký hiệu
                    Dim key1 = If(op.Name.Trim().Length > 0, op.Name.Trim(), op.LoaiCua & "?")
                    Dim door As KLCuaDong = Nothing
                    ' Doors group by their trimmed name, or by the type symbol followed by "?"
                    ' when unnamed. All unnamed doors of one type therefore share a row whose
                    ' sill, width and height come from the first one met.
                    If Not dsCua_Dict.TryGetValue(key1, door) Then
                        door = New KLCuaDong With {
                        .KyHieu = key1, .KyHieuLoai = op.LoaiCua,
                        .CaoBau = op.SillHeight, .Rong = op.Width,
                        .CaoCua = op.DoorHeight}
                        Dim dt As DoorType = DoorTypeStore.FindBySymbol(op.LoaiCua)
                        If dt IsNot Nothing Then door.TenLoai = dt.Name
                        dsCua_Dict(key1) = door
                    End If
                    door.SoLuong += 1
                    ' The door centre is DistAlong plus half the width, clamped to the centerline
                    ' length. DistAlong 1000 and width 800 on a 5000 mm wall give 1400, and a
                    ' value past the end is pulled back to 5000 so GetPointAtDist stays on the
                    ' curve.
                    Dim xCua = Math.Max(0, Math.Min(plCl.Length, op.DistAlong + op.Width / 2))
                    door.ViTri.Add(plCl.GetPointAtDist(xCua))     ' vị trí tâm cửa dọc tim tường
                    ' TruXay records width, door height and the host wall's thickness; TratMa
                    ' records the same values with the sill height inserted before the thickness.
                    door.TruXay.Add(New Double() _
                    {op.Width, op.DoorHeight, wd.Width})
                    door.TratMa.Add(New Double() _
                    {op.Width, op.DoorHeight, op.SillHeight, wd.Width})
                    ' Trừ phần cửa trùng vùng trát
                    For j = 0 To 1
                        ' This is the same clipped plaster height as in the wall loop above,
                        ' recorded again on the door row, so each door row carries its own
                        ' per-side plaster deduction terms.
                        If diem.ModeTrat(j) = "" Then Continue For
                        Dim h As Double =
                            Math.Max(0, Math.Min(diem.CaoTrat(j),
                                                 op.SillHeight + op.DoorHeight) -
                                        Math.Max(0, op.SillHeight))
                        If h <= 0 Then Continue For
                        If diem.ModeTrat(j) = "Trong" Then
                            door.TruTratTrong.Add(New Double() {op.Width, h})
                        Else
                            door.TruTratNgoai.Add(New Double() {op.Width, h})
                        End If
                    Next
                Next
            Next
            tr.Commit()
        End Using

        ' ================= ĐÁNH SỐ & GOM CỘT =================
        ' sel = Nothing: scan toàn bộ; có sel: chỉ xử lý các đối tượng được chọn.

        If sel Is Nothing OrElse sel.Count > 0 Then
            ' Component numbering runs for a full scan or a non-empty selection, and is skipped
            ' when every picked id was erased. Failures are ignored.
            Try : CauKienEngine.DanhSoTatCa(db, sel, datLaiTen) : Catch : End Try
        End If

        Dim dsCot_Dict As New Dictionary(Of String, KLCotDong)
        Using trc As Transaction = db.TransactionManager.StartTransaction()
            ' Danh sách cột cần xử lý: theo sel hoặc toàn bộ
            Dim dsIdCot As New List(Of ObjectId)()
            ' Each later pass builds its id list the same way: the filtered selection when there
            ' is one, otherwise every model-space entity. The type checks inside each loop do the
            ' actual filtering.
            If sel IsNot Nothing Then
                For Each id As Object In sel
                    Dim objId As ObjectId = CType(id, ObjectId) : dsIdCot.Add(objId)
                Next
            Else
                Dim btc As BlockTable = trc.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim msc As BlockTableRecord = trc.GetObject(btc(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each objId As ObjectId In msc : dsIdCot.Add(objId) : Next
            End If
            For Each idCot As ObjectId In dsIdCot
                Dim br As BlockReference = TryCast(trc.GetObject(idCot, OpenMode.ForRead), BlockReference)
                ' A column must be a block reference with component data whose type has TinhChat
                ' "COT"; anything else in the list is skipped.
                If br Is Nothing Then
                    Continue For
                End If
                Dim datac = CauKienEngine.DocData(trc, idCot)
                If datac Is Nothing Then
                    Continue For
                End If
                Dim lkc = LoaiCauKienStore.FindBySymbol(datac.Loai)
                If lkc Is Nothing OrElse lkc.TinhChat <> "COT" Then
                    Continue For
                End If

                ' Đo kích thước cột
                CauKienEngine.DoKichThuocCot(trc, br, datac)

                ' A column is plastered only when TratMode is non-blank. The plaster height is
                ' TratCao capped at Cao, or the full Cao when TratCao is 0 or less; for example,
                ' TratCao 3500 on a 3200 column gives 3200.
                Dim colM As String = If(datac.TratMode, "").Trim()
                Dim colTratH As Double = 0
                Dim doanHo As New List(Of Double)
                If colM.Length > 0 Then
                    colTratH = If(datac.TratCao > 0, Math.Min(datac.TratCao, datac.Cao), datac.Cao)
                    ' If DoanHoTratCot fails, doanHo stays empty, so the column gets no plaster
                    ' area and no segments in its key.
                    Try : doanHo = WallEngine.DoanHoTratCot(db, trc, idCot) : Catch : End Try
                End If
                Dim key2 = ""
                ' Example key: name C1, mode Ngoai, plaster height 3000 and segments 400 and 300
                ' give "C1|Ngoai|3000|400,300,". CInt rounds to the nearest integer, with ties
                ' going to even, so sizes that differ by less than half a millimetre share a row.
                For Each dh In doanHo : key2 &= CInt(dh) & "," : Next
                Dim Ten = If(datac.Ten, "").Trim()
                ' Unnamed columns are grouped under "CO". Columns of the same name stay in
                ' separate rows when their plaster mode, height or segments differ.
                If Ten.Length = 0 Then Ten = "CO"
                Dim ky = $"{Ten}|{colM}|{CInt(colTratH)}|{key2}"
                Dim g As KLCotDong = Nothing
                If Not dsCot_Dict.TryGetValue(ky, g) Then
                    g = New KLCotDong With {
                    .KyHieu = Ten, .RongX = datac.RongX, .RongY = datac.Day, .Cao = datac.Cao,
                    .ChuViMm = datac.ChuVi, .TratMode = colM, .CaoTratMm = colTratH}
                    g.DoanHo.AddRange(doanHo)
                    dsCot_Dict(ky) = g
                End If
                g.SoLuong += 1
                ' XayMm3 adds every instance's area times height, while RongX, RongY and Cao are
                ' taken from the first instance only.
                g.XayMm3 += datac.DienTich * datac.Cao

                ' --- Trừ tham khảo cho cột ---
                Try
                    ' TruThamKhaoCot appends to the row's three deduction lists passed in; an
                    ' exception skips only this column's deductions.
                    WallEngine.TruThamKhaoCot(db, trc, idCot, datac, g.TruXay, g.TruTratTrong, g.TruTratNgoai)
                Catch
                End Try

                If colM.Length > 0 Then
                    Dim cm2 = 0.0
                    ' Plaster area is the sum of the exposed segment lengths times the plaster
                    ' height, so segments 400 and 300 at a height of 3000 give 2,100,000 mm². Here
                    ' "Trong" is matched ignoring case, unlike the exact match in the wall loop.
                    For Each dh In doanHo : cm2 += dh * colTratH : Next
                    If String.Equals(colM, "Trong", StringComparison.OrdinalIgnoreCase) Then
                        g.TratTrongMm2 += cm2
                    Else
                        g.TratNgoaiMm2 += cm2
                    End If
                End If

                ' --- Lỗ mở trên cột ---
                For Each op In CauKienEngine.DocLoMo(trc, idCot)
                    ' Opening depth is DistAlong when it is positive, otherwise the smaller of the
                    ' column's two widths.
                    Dim so = If(op.DistAlong > 0, op.DistAlong, Math.Min(datac.RongX, datac.Day))
                    Dim colTratH_ = If(datac.TratCao > 0, Math.Min(datac.TratCao, datac.Cao), datac.Cao)
                    Dim moTrat = Math.Max(0, Math.Min(colTratH_, op.SillHeight + op.DoorHeight) -
                                              Math.Max(0, op.SillHeight))
                    Dim inColTrat = colM.Length > 0
                    Dim tenLo = If(op.Name.Trim().Length > 0, op.Name.Trim(), op.LoaiCua & "?")
                    ' The "LO|" prefix keeps opening rows apart from column rows in the shared
                    ' dictionary. For example, opening D1 of 600×900 at depth 200 with mode Trong
                    ' gives "LO|D1|600x900x200|Trong".
                    Dim keyLo = $"LO|{tenLo}|{CInt(op.Width)}x{CInt(op.DoorHeight)}x{CInt(so)}|{colM}"
                    Dim loMo As KLCotDong = Nothing
                    If Not dsCot_Dict.TryGetValue(keyLo, loMo) Then
                        loMo = New KLCotDong With {
                        .KyHieu = tenLo, .LaLo = True, .RongX = op.Width, .RongY = so,
                        .Cao = op.DoorHeight, .TratMode = colM}
                        dsCot_Dict(keyLo) = loMo
                    End If
                    loMo.SoLuong += 1
                    ' Opening volume is width × height × depth, added once per instance.
                    loMo.XayMm3 += op.Width * op.DoorHeight * so
                    If inColTrat AndAlso moTrat > 0 Then
                        ' The opening's plaster is twice the width times its clipped height; width
                        ' 600 with 1200 clipped gives 1,440,000 mm².
                        Dim dt2 = 2 * op.Width * moTrat
                        If String.Equals(colM, "Trong", StringComparison.OrdinalIgnoreCase) Then
                            loMo.TratTrongMm2 += dt2
                        Else
                            loMo.TratNgoaiMm2 += dt2
                        End If
                    End If
                Next
            Next
            trc.Commit()
        End Using
        ' Sắp xếp: cột trước lỗ, sau đó theo KyHieu
        DsCotGanNhat = New List(Of KLCotDong)(dsCot_Dict.Values)
        ' Boolean CompareTo puts False before True, so column rows come before opening rows, and
        ' within each group symbols are compared ordinally, which is case-sensitive.
        DsCotGanNhat.Sort(Function(a, b)
                              Dim rv = a.LaLo.CompareTo(b.LaLo)
                              If rv <> 0 Then Return rv
                              Return String.CompareOrdinal(a.KyHieu, b.KyHieu)
                          End Function)

        ' ================= LANH TÔ / GIẰNG & DẦM =================
        Dim dsGiangNho As New Dictionary(Of String, KLLanhToDong)
        ' dsGiangNho holds the non-GT rows and is published as DsLanhToGanNhat, while dsLamNho
        ' holds the GT rows and is published as DsGiangGanNhat.
        Dim dsLamNho As New Dictionary(Of String, KLLanhToDong)
        Dim dsDamNho As New Dictionary(Of String, KLDamDong)

        Using trl As Transaction = db.TransactionManager.StartTransaction()
            ' Thu thập ObjectId cần xử lý
            Dim dsIdLanh As New List(Of ObjectId)()
            If sel IsNot Nothing Then
                ' ---- CHẾ ĐỘ 1: Người dùng chọn đối tượng ----
                For Each id As Object In sel
                    Dim objId As ObjectId = CType(id, ObjectId)
                    dsIdLanh.Add(objId)
                Next
            Else
                ' ---- CHẾ ĐỘ 2: Tự scan toàn bộ ----
                Dim bt As BlockTable = trl.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = trl.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each objId As ObjectId In ms
                    dsIdLanh.Add(objId)
                Next
            End If

            ' Duyệt ObjectId → đọc XData → gom theo ký hiệu
            For Each i As ObjectId In dsIdLanh
                Dim poly As Polyline = TryCast(trl.GetObject(i, OpenMode.ForRead), Polyline)
                If poly Is Nothing Then Continue For
                Dim data As CauKienData = CauKienEngine.DocData(trl, i)
                If data Is Nothing Then Continue For
                Dim lk As LoaiCauKien = LoaiCauKienStore.FindBySymbol(data.Loai)
                If lk Is Nothing OrElse lk.TinhChat <> "DAM" Then Continue For

                ' Dầm (DM): gom riêng, kèm giao dầm
                If DamEngine.LaDamDM(data) Then
                    ' Beams that pass LaDamDM are grouped by name, with "DM" as the default. CaoDo
                    ' is the current floor-top elevation minus the beam depth, read when the row
                    ' is first created.
                    Dim dmTen = If(data.Ten, "").Trim() : If dmTen.Length = 0 Then dmTen = "DM"
                    Dim d As KLDamDong = Nothing
                    If Not dsDamNho.TryGetValue(dmTen, d) Then
                        d = New KLDamDong With {
                        .KyHieu = dmTen, .DaiMm = poly.Length, .Rong = data.Day, .Cao = data.Cao,
                        .CaoSan = data.CaoSan, .TruSan = data.TruSan,
                        .CaoDo = WallSettings.Current.FloorTopElev - data.Cao,
                        .CaoDoSan = WallSettings.Current.FloorTopElev}
                        dsDamNho(dmTen) = d
                    End If
                    d.SoLuong += 1
                    ' Cộng dồn giao dầm
                    Dim gd = DamEngine.TinhGiaoDam(db, trl, i, data, poly)
                    ' Every beam instance's intersection results are added to the row: the scalar
                    ' totals are summed and the term lists appended.
                    d.Giao.GiaoDamMm3 += gd.GiaoDamMm3
                    d.Giao.GiaoDamDayMm2 += gd.GiaoDamDayMm2
                    d.Giao.GiaoDamThanhMm2 += gd.GiaoDamThanhMm2
                    d.Giao.VatDoDayMm2 += gd.VatDoDayMm2
                    d.Giao.VatDoBtMm3 += gd.VatDoBtMm3
                    d.Giao.VatDoThanhMm2 += gd.VatDoThanhMm2
                    d.Giao.TruTuongXayMm3 += gd.TruTuongXayMm3
                    d.Giao.TruTratTrongMm2 += gd.TruTratTrongMm2
                    d.Giao.TruTratNgoaiMm2 += gd.TruTratNgoaiMm2
                    d.Giao.TruTuongXayTerms.AddRange(gd.TruTuongXayTerms)
                    d.Giao.TruTratTrongTerms.AddRange(gd.TruTratTrongTerms)
                    d.Giao.TruTratNgoaiTerms.AddRange(gd.TruTratNgoaiTerms)
                    Continue For
                End If

                ' Symbol "GT" is matched ignoring case; every other DAM type that is not a DM beam
                ' goes into the lintel dictionary.
                Dim giangLam As Boolean = String.Equals(lk.Symbol, "GT", StringComparison.OrdinalIgnoreCase)
                ' "GT" = giằng tường, "LT" = lanh tô
                Dim dict As Dictionary(Of String, KLLanhToDong) = If(giangLam, dsLamNho, dsGiangNho)

                ' Unnamed members are keyed "GT" or "LT" by kind, so they share one row per kind,
                ' with dimensions taken from the first one met.
                Dim ky = If(data.Ten, "").Trim() : If ky.Length = 0 Then ky = If(giangLam, "GT", "LT")
                Dim d2 As KLLanhToDong = Nothing
                If Not dict.TryGetValue(ky, d2) Then
                    d2 = New KLLanhToDong With {
                        .KyHieu = ky, .DaiMm = poly.Length, .RongLo = data.RongX,
                        .Ngam = data.Ngam, .Rong = data.Day, .Cao = data.Cao, .CaoDo = data.CaoDo}
                    dict(ky) = d2
                End If
                d2.SoLuong += 1

                ' Trừ phần tường tại tường chứa điểm giữa
                Dim ptMid As Point3d = poly.GetPointAtDist(poly.Length / 2)
                ' The host wall is found from the member's midpoint. Model space is scanned from
                ' the start for each member, and the first wall whose centerline lies within half
                ' its thickness plus 50 mm of the midpoint is used; a 200 mm wall accepts
                ' midpoints up to 150 mm away.
                Dim bt As BlockTable = trl.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = trl.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each idt As ObjectId In ms
                    Dim plT As Polyline = TryCast(trl.GetObject(idt, OpenMode.ForRead), Polyline)
                    If plT Is Nothing Then Continue For
                    Dim wd As WallData = WallEngine.ReadWallData(trl, idt)
                    If wd Is Nothing Then Continue For
                    Dim cen As Point3d
                    Try
                        cen = plT.GetClosestPointTo(ptMid, False)
                    Catch
                        Continue For
                    End Try
                    If cen.DistanceTo(ptMid) > wd.Width / 2.0 + 50 Then Continue For
                    ' Trừ trát theo lớp trát hai bên tường
                    Dim plasters = {wd.PlasterLeft, wd.PlasterRight}
                    ' Only the left and right plaster layers count. Each plastered side deducts
                    ' length × member depth, so a wall plastered on both sides deducts twice;
                    ' exact "Trong" means inside, and any other mode means outside.
                    For j = 0 To 1
                        If Not plasters(j).CoTrat() Then Continue For
                        Dim trH As Double = poly.Length * data.Cao
                        If plasters(j).Mode = "Trong" Then
                            d2.TruTratTrongMm2 += trH
                        Else
                            d2.TruTratNgoaiMm2 += trH
                        End If
                    Next
                    ' Masonry deduction is length × width × depth. Exit For stops at the first
                    ' matching wall, and a member with no wall nearby gets no deduction.
                    d2.TruXayMm3 += poly.Length * data.Day * data.Cao
                    Exit For
                Next
            Next
            trl.Commit()
        End Using

        ' All three lists are sorted by symbol with case-sensitive ordinal comparison.
        DsLanhToGanNhat = New List(Of KLLanhToDong)(dsGiangNho.Values)
        DsLanhToGanNhat.Sort(Function(a, b) String.CompareOrdinal(a.KyHieu, b.KyHieu))
        DsGiangGanNhat = New List(Of KLLanhToDong)(dsLamNho.Values)
        DsGiangGanNhat.Sort(Function(a, b) String.CompareOrdinal(a.KyHieu, b.KyHieu))
        DsDamGanNhat = New List(Of KLDamDong)(dsDamNho.Values)
        DsDamGanNhat.Sort(Function(a, b) String.CompareOrdinal(a.KyHieu, b.KyHieu))

        ' ================= SÀN =================

        Dim dsSan As New List(Of KLSanDong)
        ' The warning list is passed into PhanTichSan so the slab analysis can append its own
        ' messages; these never become rows.
        Dim dsCanhNorlazoSan As New List(Of String)   ' cảnh báo, không đưa vào danh sách

        Using trs As Transaction = db.TransactionManager.StartTransaction()
            ' Danh sách sàn cần xử lý
            Dim dsIdSan As New List(Of ObjectId)()
            If sel IsNot Nothing Then
                ' ---- CHẾ ĐỘ 1: có chọn → chỉ xử lý đối tượng được chọn ----
                For Each id As Object In sel
                    Dim objId As ObjectId = CType(id, ObjectId)
                    dsIdSan.Add(objId)
                Next
            Else
                ' ---- CHẾ ĐỘ 2: không chọn thì tự scan toàn bộ ----
                Dim bts As BlockTable = trs.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = trs.GetObject(bts(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each objId As ObjectId In ms
                    dsIdSan.Add(objId)
                Next
            End If
            For Each idSan As ObjectId In dsIdSan
                Dim dataSan As CauKienData = CauKienEngine.DocData(trs, idSan)
                ' Slabs are recognised by their component data through LaSan alone, with no
                ' geometry type check in this loop.
                If dataSan Is Nothing OrElse Not SanEngine.LaSan(dataSan) Then Continue For
                Try
                    dsSan.AddRange(SanEngine.PhanTichSan(db, trs, idSan, dataSan, dsCanhNorlazoSan))
                Catch exs As Exception
                    ' A failing slab becomes a warning naming it, and the remaining slabs are
                    ' still analysed.
                    dsCanhNorlazoSan.Add($"Lỗi phân tích sàn '{dataSan.Ten}': {exs.Message}")
                End Try
            Next
            trs.Commit()
        End Using

        ' Gom nhóm sàn
        DsSanGanNhat = GomNhomSan(dsSan)

        ' --- Cảnh báo: ghi ra Editor (dòng lệnh), không hiện MessageBox ---
        Try
            ' Warnings go to the active document's command line. If there is no active editor, the
            ' exception is swallowed and the warnings are lost.
            Dim edCbSan = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            For Each cb In dsCanhNorlazoSan : edCbSan.WriteMessage(vbLf & "⚠ SÀN: " & cb) : Next
        Catch
        End Try

        ' ================= HOÀN THIỆN =================
        If sel Is Nothing OrElse sel.Count > 0 Then
            ' Finishes are collected for a full scan or a non-empty selection; when every picked
            ' id was erased, the list is reset to empty.
            DsHoanThienGanNhat = ThuThapHoanThien(db, sel)
        Else
            DsHoanThienGanNhat = New List(Of KLHoanThienDong)()
        End If

        ' ================= TƯỜNG KHÁC =================

        Using trt As Transaction = db.TransactionManager.StartTransaction()
            ' Thu thập ObjectId cần xử lý
            Dim dsIdTree As New List(Of ObjectId)()
            If sel IsNot Nothing Then
                For Each id As Object In sel
                    Dim objId As ObjectId = CType(id, ObjectId) : dsIdTree.Add(objId)
                Next
            Else
                Dim bti As BlockTable = trt.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim msi As BlockTableRecord = trt.GetObject(bti(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each objId As ObjectId In msi : dsIdTree.Add(objId) : Next
            End If
            ' Duyệt ObjectId → đọc XData → gom tường khác
            For Each i As ObjectId In dsIdTree
                ' Other walls may be any Curve whose component type has TinhChat "TUONG_KHAC".
                Dim geo As Curve = TryCast(trt.GetObject(i, OpenMode.ForRead), Curve)
                If geo Is Nothing Then Continue For
                Dim datai = CauKienEngine.DocData(trt, i)
                If datai Is Nothing Then Continue For
                Dim lki = LoaiCauKienStore.FindBySymbol(datai.Loai)
                If lki Is Nothing OrElse lki.TinhChat <> "TUONG_KHAC" Then Continue For
                Dim DaiMm As Double
                Try
                    ' Length is the distance at the end parameter minus the distance at the start
                    ' parameter; a curve that cannot report it is skipped.
                    DaiMm = geo.GetDistanceAtParameter(geo.EndParam) - _
                            geo.GetDistanceAtParameter(geo.StartParam)
                Catch : Continue For : End Try
                ' Curves shorter than 1 mm or with a thickness of 0 or less are ignored.
                If DaiMm < 1 OrElse datai.Day <= 0 Then Continue For
                Dim xacDien As Boolean = String.Equals(lki.Symbol, "TH", StringComparison.OrdinalIgnoreCase)
                Dim caoMm As Double
                ' For symbol TH, the height is the mean of CaoChan and Cao; for example, CaoChan
                ' 1000 and Cao 3000 give 2000.
                If xacDien Then
                    ' TH: lấy chiều cao trung bình giữa CaoChan và Cao
                    caoMm = (datai.CaoChan + datai.Cao) / 2
                Else
                    caoMm = datai.Cao
                End If
                ' The "K|" prefix keeps these rows apart from wall rows in the shared dsDiem, and
                ' all unnamed other walls share the bare "K|" key.
                Dim key = "K|" & If(datai.Ten, "").Trim()
                Dim d3 As KLTuongDong = Nothing
                If Not dsDiem.TryGetValue(key, d3) Then
                    Dim kl = New KLTuongDong With {
                       .KyHieu = If(datai.Ten, "").Trim()
                    }
                    ' For TH, the material label gets the rounded height range appended, such as "
                    ' (H 1000→3000)".
                    kl.TenVL = lki.Name & If(xacDien, $" (H {CInt(datai.CaoChan)}→{CInt(datai.Cao)})", "")
                    kl.Dai = DaiMm : kl.Cao = caoMm : kl.Day = datai.Day
                    d3 = kl
                    ' One non-blank TratMode plasters both the left and right slots to the full
                    ' computed height; the top and bottom slots stay unset.
                    If datai.TratMode IsNot Nothing AndAlso datai.TratMode.Trim().Length > 0 Then
                        d3.CaoTrat(0) = caoMm : d3.CaoTrat(1) = caoMm
                        d3.ModeTrat(0) = datai.TratMode.Trim() : d3.ModeTrat(1) = datai.TratMode.Trim()
                    End If
                    dsDiem(key) = d3
                End If
                d3.SoLuong += 1
            Next
            trt.Commit()
        End Using

        ' ================= KẾT LUẬN =================

        dsTuong.AddRange(dsDiem.Values)
        ' Rows are sorted by KyHieu, which holds the name without the "K|" prefix, so other-wall
        ' rows interleave with wall rows.
        dsTuong.Sort(Function(a, b) String.CompareOrdinal(a.KyHieu, b.KyHieu))
        dsCua.AddRange(dsCua_Dict.Values)
        dsCua.Sort(Function(a, b) String.CompareOrdinal(a.KyHieu, b.KyHieu))

        ' Trả về tổng số dòng
        Dim tongSoLuong = dsTuong.Count + dsCua.Count +
                          DsCotGanNhat.Count + DsLanhToGanNhat.Count + DsGiangGanNhat.Count + DsDamGanNhat.Count +
                          DsSanGanNhat.Count + DsHoanThienGanNhat.Count
        ' The result counts rows across all eight lists, not units, so ten walls sharing one name
        ' count once.
        Return tongSoLuong
    End Function

End Module
End Namespace
