' Stores structural-member data on drawing entities as XData under one registered application, and
' keeps the column annotation tags that point back to those members. Each member's XData group
' holds the app name, then a serialized data string, then any number of serialized opening
' strings. Readers (DocData, DocLoMo) scan the group's ASCII strings and keep whichever ones
' deserialize. Writers (GanData, ThemLoMo, XoaLoMo) rebuild the whole list so the data string and
' the openings survive together. Column tags are separate block references in model space whose
' strings start with CKTAG or CKOPTAG and then the column handle; DatGhiChuCot reconciles them,
' XoaGhiChuCot erases them and LanVeCauKien resolves a tag back to its column. Naming
' (DanhSoTatCa) and statistics (ThongKe) run in their own transaction over a selection or over all
' of model space, and re-measure column blocks with DoKichThuocCot before using their sizes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Public Module CauKienEngine

    ''' <summary>
    ''' This one application name owns both the member data and the tag marker strings, so a tag and
    ''' a member are told apart only by the content of their strings.
    ''' </summary>
    Public Const APP_CK As String = "SXCAD.SHOPCK"     ' XData (1001) của MỌI CHỦ THỂ
    Public Const TAG_COT As String = "CKTAG"           ' tag ghi chú gắn cột
    Public Const TAG_LO As String = "CKOPTAG"          ' tag ghi chú gắn lỗ mở

    ''' <summary>
    ''' Registers APP_CK in the database only when it is missing, so repeated calls cost one lookup.
    ''' It must run before any XData naming APP_CK is assigned, because AutoCAD rejects XData whose
    ''' application is not registered.
    ''' </summary>
    Public Sub EnsureRegAppCK(ByVal db As Database, ByVal tr As Transaction)
        Dim ra As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
        If ra.Has(APP_CK) Then Return
        ra.UpgradeOpen()
        Dim rec As New RegAppTableRecord
        rec.Name = APP_CK
        ra.Add(rec)
        tr.AddNewlyCreatedDBObject(rec, True)
    End Sub

    ' THAY XDATA APP_CK bằng dữ liệu mới, GIỮ LẠI các chuỗi "OP|..." (lỗ mở đã gắn).
    Public Sub GanData(ByVal db As Database, ByVal tr As Transaction,
                       ByVal ent As Entity, ByVal data As CauKienData)
        ' The list is rebuilt from scratch: the app name, then the new data string in first place
        ' so DocData finds it before any opening. Existing OP| strings are appended after it, and
        ' every other ASCII string of this app, including the previous data string, is dropped.
        EnsureRegAppCK(db, tr)
        Dim lst As New List(Of TypedValue)
        lst.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), APP_CK))
        lst.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), data.Serialize()))
        ' A failure while reading the old XData is swallowed, so the new data is still written,
        ' only without the preserved openings.
        Try
            Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
            If rb IsNot Nothing Then
                For Each tv As TypedValue In rb.AsArray()
                    If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) AndAlso
                       CStr(tv.Value).StartsWith("OP|") Then lst.Add(tv)
                Next
            End If
        Catch
        End Try
        ' Assigning XData replaces only the APP_CK group and leaves other applications' XData in
        ' place. The entity must already be open for write.
        ent.XData = New ResultBuffer(lst.ToArray())
    End Sub

    ' ==== LỖ MỞ ====

    Public Function DocLoMo(ByVal tr As Transaction, ByVal id As ObjectId) As List(Of WallOpening)
        ' Returns every ASCII string that WallOpening.Deserialize accepts; strings it returns
        ' Nothing for, such as the data string, are skipped. A missing entity or an absent group
        ' gives an empty list, not Nothing.
        Dim lst As New List(Of WallOpening)
        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
        If ent Is Nothing Then Return lst
        Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
        If rb Is Nothing Then Return lst
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                Dim op As WallOpening = WallOpening.Deserialize(CStr(tv.Value))
                If op IsNot Nothing Then lst.Add(op)
            End If
        Next
        Return lst
    End Function

    ' THÊM MỘT lỗ mở. GIỮ MỌI XDATA KHÁC và cả các OP| khác.
    Public Sub ThemLoMo(ByVal db As Database, ByVal tr As Transaction,
                        ByVal ent As Entity, ByVal op As WallOpening)
        ' Copies the existing group unchanged, including the data string, and appends one
        ' serialized opening. Nothing checks the opening's Id, so adding the same opening twice
        ' stores it twice.
        EnsureRegAppCK(db, tr)
        Dim lst As New List(Of TypedValue)
        Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
        If rb IsNot Nothing Then
            For Each tv As TypedValue In rb.AsArray()
                lst.Add(tv)
            Next
        Else
            ' With no existing group, the 1001 app name must lead the buffer. The opening then
            ' takes the first string slot, where GanData would otherwise place the data string.
            lst.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), APP_CK))
        End If
        lst.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), op.Serialize))
        ent.XData = New ResultBuffer(lst.ToArray())
    End Sub

    ' ==== BLOCK KHUNG CỘT hình chữ nhật ====

    ' Đổi block cột chữ nhật sang block khung theo kích thước mới (xMoi × yMoi).
    ' True nếu block đã khớp sẵn hoặc đã được thay.
    Public Function VeLaiBlockCotChuNhat(ByVal db As Database, ByVal tr As Transaction,
                                         ByVal br As BlockReference,
                                         ByVal xMoi As Double, ByVal yMoi As Double) As Boolean
        ' Returns False whenever the swap is not done: no definition, openings present, block
        ' content other than one closed polyline plus hatches, or an outline that is not an
        ' axis-aligned rectangle.
        Dim btr As BlockTableRecord =
            TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        If btr Is Nothing Then Return False
        ' Cột có lỗ mở → không vẽ lại.
        If DocLoMo(tr, br.ObjectId).Count > 0 Then Return False
        ' Block chỉ được gồm MỘT polyline kín (bỏ qua hatch); có gì khác ⇒ không vẽ lại.
        Dim v0 As Polyline = Nothing
        ' Hatches are ignored. The first closed polyline becomes v0, and a second closed polyline,
        ' an open polyline or any other entity type returns False at once.
        For Each idr As ObjectId In btr
            Dim e As Entity = TryCast(tr.GetObject(idr, OpenMode.ForRead), Entity)
            If e Is Nothing OrElse TypeOf e Is Hatch Then Continue For
            Dim p As Polyline = TryCast(e, Polyline)
            If p IsNot Nothing AndAlso p.Closed AndAlso v0 Is Nothing Then
                v0 = p
            Else
                Return False
            End If
        Next
        If v0 Is Nothing Then Return False
        ' Chỉ nhận khung chữ nhật: diện tích polyline ≈ diện tích hộp norlazo.
        Dim be As Extents3d = v0.GeometricExtents
        Dim dxB As Double = be.MaxPoint.X - be.MinPoint.X
        Dim dyB As Double = be.MaxPoint.Y - be.MinPoint.Y
        Dim areaBB As Double = dxB * dyB
        ' Outlines whose box area is at most 1 square unit are rejected before the ratio test
        ' below divides by that area.
        If areaBB <= 1 Then Return False
        Dim areaPL As Double = 0
        ' If Area throws, areaPL stays 0, the ratio becomes 1 and the block is rejected.
        Try : areaPL = Math.Abs(v0.Area) : Catch : End Try
        ' An axis-aligned rectangle fills its bounding box. Example: a 400×300 box has area
        ' 120000; an L-shape with area 100000 gives a ratio of 0.167, which is above 0.01, so it
        ' is rejected. A rectangle drawn rotated inside the block also fails, because its box is
        ' larger than its area.
        If Math.Abs(areaBB - areaPL) / areaBB > 0.01 Then Return False
        ' Kích thước block mới — tối thiểu 1.
        Dim lx As Double = Math.Max(1, xMoi), ly As Double = Math.Max(1, yMoi)
        ' Both sizes must differ by less than 1 to count as already matching. Example: a current
        ' 400×300 outline with a request of 400.4×299.6 returns True and changes nothing.
        If Math.Abs(dxB - lx) < 1 AndAlso Math.Abs(dyB - ly) < 1 Then Return True  ' khớp rồi
        ' The block name is built from the rounded sizes, so every column with the same rounded
        ' size shares one definition. CInt rounds halves to even: 400.5 gives 400 and 401.5 gives
        ' 402.
        Dim nm As String = "SXC_CKCOT_" & CInt(lx) & "X" & CInt(ly)
        Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
        Dim nid As ObjectId
        ' An existing definition with this name is reused as it is; its contents are not checked
        ' against lx×ly.
        If bt.Has(nm) Then
            nid = bt(nm)
        Else
            Dim bnew As New BlockTableRecord : bnew.Name = nm
            nid = bt.Add(bnew) : tr.AddNewlyCreatedDBObject(bnew, True)
            ' Khung chữ nhật trên layer "0", tâm tại gốc.
            Dim ptl As New Polyline
            ' The rectangle is centred on the block origin, so the new outline sits centred on the
            ' reference's insertion point wherever the old outline lay relative to it.
            ptl.AddVertexAt(0, New Point2d(-lx / 2, -ly / 2), 0, 0, 0)
            ptl.AddVertexAt(1, New Point2d(lx / 2, -ly / 2), 0, 0, 0)
            ptl.AddVertexAt(2, New Point2d(lx / 2, ly / 2), 0, 0, 0)
            ptl.AddVertexAt(3, New Point2d(-lx / 2, ly / 2), 0, 0, 0)
            ptl.Closed = True : ptl.Layer = "0"
            Dim idp As ObjectId = bnew.AppendEntity(ptl) : tr.AddNewlyCreatedDBObject(ptl, True)
            ' Hatch SOLID màu xám, không liên kết, theo khung.
            Dim hh As New Hatch
            hh.Layer = "0" : hh.ColorIndex = 8
            ' The hatch is added to the block and to the transaction before its pattern and
            ' object-id loop are set, which is the order AutoCAD's hatch API expects.
            bnew.AppendEntity(hh) : tr.AddNewlyCreatedDBObject(hh, True)
            hh.PatternScale = 1
            Try
                ' If the SOLID pattern cannot be set, the error is swallowed and the hatch keeps
                ' its default pattern.
                hh.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
            Catch
            End Try
            ' Because the hatch is not associative, the polyline id is used only to compute the
            ' loop here; later edits to the polyline do not update the fill.
            hh.Associative = False
            Dim bc As New ObjectIdCollection : bc.Add(idp)
            hh.AppendLoop(HatchLoopTypes.Outermost, bc)
            hh.EvaluateHatch(True)
        End If
        ' Only this reference is switched to the new definition, and the old definition stays in
        ' the block table. br must be open for write.
        br.BlockTableRecord = nid
        Return True
    End Function

    ' Các chuỗi XData (1000) của APP_CK.
    Private Function CacChuoiCK(ByVal ent As Entity) As List(Of String)
        ' Returns the group's ASCII strings in stored order, leaving out the app name. Tag readers
        ' rely on position 0 for the kind, position 1 for the handle and position 2 for the
        ' opening Id.
        Dim kq As New List(Of String)
        Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
        If rb Is Nothing Then Return kq
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then kq.Add(CStr(tv.Value))
        Next
        Return kq
    End Function

    ' Đặt / cập nhật ghi chú (tên, cao, kích thước) cho cột và cho từng lỗ mở của cột.
    '   - Cột chỉ giữ MỘT tag TAG_COT; tag thừa bị xóa.
    '   - Mỗi lỗ mở giữ MỘT tag TAG_LO; tag thừa hoặc của lỗ đã xóa bị xóa.
    Public Sub DatGhiChuCot(ByVal db As Database, ByVal tr As Transaction,
                            ByVal brId As ObjectId, ByVal d As CauKienData)
        ' Works in three phases: scan model space to classify existing tags, update or insert the
        ' column tag and one tag per opening, then erase tags left over. A missing column or null
        ' data does nothing.
        Dim br0 As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
        If br0 Is Nothing OrElse d Is Nothing Then Return
        Dim ws As WallSettings = WallSettings.Current
        ' This handle string is the key written into every tag of this column, as the separate
        ' strings CKTAG, handle or CKOPTAG, handle, opId.
        Dim h As String = br0.Handle.ToString()
        Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                                                  OpenMode.ForWrite), BlockTableRecord)
        ' Holds the first valid column tag found; any later column tag for the same column is
        ' queued for erasure.
        Dim cotTrung As BlockReference = Nothing    ' tag cột đã có
        ' Tag lỗ theo opId → BlockReference.
        Dim mpLo As New Dictionary(Of String, BlockReference)(StringComparer.OrdinalIgnoreCase)
        Dim xoa As New List(Of ObjectId)            ' xóa tag sai / dư
        Dim tagValid As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)  ' Id các lỗ mở còn tồn tại
        ' Built before the scan, this set is consulted only for tags that carry a different handle
        ' and are being re-keyed to this column.
        For Each op As WallOpening In DocLoMo(tr, brId)
            tagValid.Add(op.IdHieuLuc())
        Next
        For Each idr As ObjectId In ms
            Dim e As Entity = TryCast(tr.GetObject(idr, OpenMode.ForRead), Entity)
            If e Is Nothing Then Continue For
            Dim ch As List(Of String) = CacChuoiCK(e)
            ' A tag needs at least its kind and its owner handle.
            If ch.Count < 2 Then Continue For
            If ch(0) <> TAG_COT AndAlso ch(0) <> TAG_LO Then Continue For
            ' Entities that DamEngine.ConGanCha does not accept for this column are skipped
            ' entirely: they are neither kept nor erased.
            If Not DamEngine.ConGanCha(tr, idr, brId) Then Continue For
            ' Tag ghi handle khác: nếu vẫn thuộc cột đó thì bỏ qua, ngược lại gắn lại vào cột này.
            Dim datMoi As Boolean = False
            ' A tag carrying another handle stays with that owner when the handle resolves and
            ' ConGanCha accepts the tag for it. Otherwise datMoi marks the tag to be re-keyed to
            ' this column's handle h.
            If ch(1) <> h Then
                Dim idChinh As ObjectId = DamEngine.IdTuHandle(db, ch(1))
                If Not idChinh.IsNull AndAlso DamEngine.ConGanCha(tr, idr, idChinh) Then Continue For
                datMoi = True
            End If
            Dim brE As BlockReference = TryCast(e, BlockReference)
            If ch(0) = TAG_COT Then
                ' Only a block reference can act as a tag. The first valid one is kept and any
                ' duplicates are erased.
                If brE Is Nothing OrElse cotTrung IsNot Nothing Then
                    xoa.Add(idr)
                Else
                    If datMoi Then
                        Try
                            e.UpgradeOpen()
                            ' Rewrites the marker with the current handle. A failure here is
                            ' swallowed, and the tag is still used for this column.
                            e.XData = WallEngine.MakeMarkerXData(APP_CK, TAG_COT, h)
                        Catch : End Try
                    End If
                    cotTrung = brE
                End If
            ElseIf ch(0) = TAG_LO Then
                ' A missing third string becomes "", which sends the tag to erasure below.
                Dim opId As String = If(ch.Count >= 3, ch(2), "")
                ' Tag lạ không ứng với lỗ mở nào của cột này ⇒ bỏ qua.
                If datMoi AndAlso Not tagValid.Contains(opId) Then Continue For
                ' Non-blocks, tags with no opening Id, and a second tag for an opening that
                ' already has one are erased.
                If brE Is Nothing OrElse opId.Length = 0 OrElse mpLo.ContainsKey(opId) Then
                    xoa.Add(idr)
                Else
                    If datMoi Then
                        Try
                            e.UpgradeOpen()
                            e.XData = WallEngine.MakeMarkerXData(APP_CK, TAG_LO, h, opId)
                        Catch : End Try
                    End If
                    mpLo(opId) = brE
                End If
            End If
        Next
        ' Ghi chú cột: cập nhật tag cũ hoặc chèn mới ở cạnh trên cột.
        Dim tieu As String = If(d.Ten, "").Trim()
        Dim cao As String = "H:" & CInt(d.Cao)
        Dim bbody As String = "B:" & CInt(Math.Max(1, d.RongX)) & "x" & CInt(Math.Max(1, d.Day))
        If cotTrung IsNot Nothing Then
            CapNhatAttTag(tr, cotTrung, tieu, cao, bbody)
        Else
            ' A new tag is inserted at the top-middle of the column's extents. Any failure,
            ' including extents that cannot be computed, silently skips the insertion.
            Try
                Dim bbE As Extents3d = br0.GeometricExtents
                Dim pIns As New Point3d((bbE.MinPoint.X + bbE.MaxPoint.X) / 2.0,
                                        bbE.MaxPoint.Y, 0.0)
                WallEngine.ChenBlockGhiChu(db, tr, ms, pIns, False, ws.TyLeBanVe,
                                           br0.LayerId, tieu, cao, bbody, APP_CK, TAG_COT, h, "", -1)
            Catch
            End Try
        End If
        ' Ghi chú từng lỗ mở: cập nhật tag đã có, hoặc chèn mới tại tâm lỗ.
        For Each op As WallOpening In DocLoMo(tr, brId)
            Dim handleLo As String = op.IdHieuLuc()
            Dim tieuLo As String = If(op.Name.Trim().Length > 0,
                                      op.Name.Trim(), op.LoaiCua)
            ' The sill is shown only when it is above 0.5. Example: DoorHeight 2100 with
            ' SillHeight 900 gives "2100(+900)"; with SillHeight 0 it gives "2100".
            Dim caoLo As String = If(op.SillHeight > 0.5,
                CInt(op.DoorHeight) & "(+" & CInt(op.SillHeight) & ")",
                CStr(CInt(op.DoorHeight)))
            Dim bLo As String = CStr(CInt(op.Width))
            Dim brMo As BlockReference = Nothing
            ' A matched tag is updated and removed from mpLo so the cleanup loop below does not
            ' erase it.
            If mpLo.TryGetValue(handleLo, brMo) Then
                CapNhatAttTag(tr, brMo, tieuLo, caoLo, bLo)
                mpLo.Remove(handleLo)
            ElseIf op.CoViTri Then
                Try
                    ' Tâm lỗ trong hệ tọa độ block ⇒ đổi sang world.
                    Dim pIns As Point3d = (New Point3d(op.TamX, op.TamY, 0.0)).TransformBy(br0.BlockTransform)
                    ' The opening angle plus the column rotation gives its direction in world
                    ' space. ngang is True when that direction is nearer the Y axis than the X
                    ' axis. Example: GocU 0 with a rotation of π/2 gives sin 1 against cos 0, so
                    ' ngang is True.
                    Dim vuot As Double = op.GocU + br0.Rotation
                    Dim ngang As Boolean = Math.Abs(Math.Sin(vuot)) > Math.Abs(Math.Cos(vuot))
                    WallEngine.ChenBlockGhiChu(db, tr, ms, pIns, ngang, ws.TyLeBanVe,
                                               br0.LayerId, tieuLo, caoLo, bLo,
                                               APP_CK, TAG_LO, h, handleLo, -1)
                Catch
                End Try
            End If
        Next
        ' Tag của lỗ không còn ⇒ xóa.
        For Each brTam As BlockReference In mpLo.Values
            ' The tag was opened for read during the scan, so it has to be upgraded before it can
            ' be erased.
            brTam.UpgradeOpen() : brTam.Erase()
        Next
        ' Xóa tag sai / dư.
        For Each idx As ObjectId In xoa
            DirectCast(tr.GetObject(idx, OpenMode.ForWrite), Entity).Erase()
        Next
    End Sub

    ' Handle cột ghi trong tag TAG_COT của entity; "" nếu không có.
    Public Function TagChaHandle(ByVal tr As Transaction, ByVal id As ObjectId) As String
        ' Any read failure, or an entity that is not a column tag, returns "".
        Try
            Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If e Is Nothing Then Return ""
            Dim ch As List(Of String) = CacChuoiCK(e)
            If ch.Count >= 2 AndAlso ch(0) = TAG_COT Then Return ch(1).Trim()
        Catch
        End Try
        Return ""
    End Function

    ' Đọc tag lỗ "CKOPTAG|brH|opId": trả handle cột (hBr) và Id lỗ (opId).
    Public Function TagLoInfo(ByVal tr As Transaction, ByVal id As ObjectId,
                              ByRef hBr As String, ByRef opId As String) As Boolean
        ' hBr and opId are assigned only when True is returned; on False the caller's variables
        ' keep their previous values.
        Try
            Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If e Is Nothing Then Return False
            Dim ch As List(Of String) = CacChuoiCK(e)
            If ch.Count >= 3 AndAlso ch(0) = TAG_LO Then
                hBr = ch(1).Trim() : opId = ch(2).Trim() : Return True
            End If
        Catch
        End Try
        Return False
    End Function

    ' Tìm cấu kiện gốc của một entity: chính nó, cha theo handle, hoặc cấu kiện gần nhất.
    Public Function LanVeCauKien(ByVal db As Database, ByVal tr As Transaction,
                                 ByVal id As ObjectId) As ObjectId
        ' The member itself is tried first, then the handle from DamEngine.MepChaHandle, then a
        ' column-tag handle. Null is returned only when neither gives a handle. A handle that does
        ' not resolve, or that ConGanCha rejects, falls back to the nearest member.
        If DocData(tr, id) IsNot Nothing Then Return id          ' tự nó là cấu kiện
        Dim h As String = DamEngine.MepChaHandle(tr, id)
        If h.Length = 0 Then h = TagChaHandle(tr, id)            ' tag gắn cột
        If h.Length = 0 Then Return ObjectId.Null
        Dim cot As ObjectId = DamEngine.IdTuHandle(db, h)
        If cot.IsNull OrElse Not DamEngine.ConGanCha(tr, id, cot) Then
            Return CauKienGanNhat(db, tr, id)
        End If
        Return cot
    End Function

    ' Cấu kiện gần tâm entity nhất, trong phạm vi max(Day, 200) + 1000.
    Private Function CauKienGanNhat(ByVal db As Database, ByVal tr As Transaction,
                                    ByVal idCon As ObjectId) As ObjectId
        ' Distance is measured from the centre of the child's extents, flattened to Z 0. best
        ' stays Null if no member lies within range.
        Dim best As ObjectId = ObjectId.Null, bd As Double = Double.MaxValue
        Try
            Dim con As Entity = TryCast(tr.GetObject(idCon, OpenMode.ForRead), Entity)
            If con Is Nothing Then Return ObjectId.Null
            Dim be As Extents3d = con.GeometricExtents
            Dim tam As New Point3d((be.MinPoint.X + be.MaxPoint.X) / 2.0,
                                   (be.MinPoint.Y + be.MaxPoint.Y) / 2.0, 0.0)
            Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each idr As ObjectId In ms
                If idr = idCon Then Continue For
                Dim d As CauKienData = DocData(tr, idr)
                If d Is Nothing Then Continue For
                Dim e As Entity = TryCast(tr.GetObject(idr, OpenMode.ForRead), Entity)
                If e Is Nothing Then Continue For
                Dim dist As Double
                Dim cv As Curve = TryCast(e, Curve)
                If cv IsNot Nothing Then           ' đường cong: điểm gần nhất
                    ' For curves, the distance is to the nearest point on the curve itself,
                    ' without extending it.
                    dist = cv.GetClosestPointTo(tam, False).DistanceTo(tam)
                Else                               ' còn lại: khoảng cách tới hộp norlazo
                    Dim eb As Extents3d = e.GeometricExtents
                    ' Distance from a point to a box, which is zero inside it. Example: a box
                    ' spanning X 0..400 and Y 0..300 with the centre at (500,150) gives ngoai 100
                    ' and ngay 0, so dist is 100.
                    Dim ngoai As Double = Math.Max(0, Math.Max(eb.MinPoint.X - tam.X,
                                                               tam.X - eb.MaxPoint.X))
                    Dim ngay As Double = Math.Max(0, Math.Max(eb.MinPoint.Y - tam.Y,
                                                               tam.Y - eb.MaxPoint.Y))
                    dist = Math.Sqrt(ngoai * ngoai + ngay * ngay)
                End If
                ' The reach depends on each candidate's own thickness: Day 220 gives 1220 and Day
                ' 100 gives 1200.
                Dim rang As Double = Math.Max(d.Day, 200) + 1000
                ' The strict comparison keeps the first candidate found when distances tie.
                If dist <= rang AndAlso dist < bd Then bd = dist : best = idr
            Next
        Catch
        End Try
        Return best
    End Function

    ' Thay giá trị thuộc tính W/H/B của block ghi chú.
    Private Sub CapNhatAttTag(ByVal tr As Transaction, ByVal brT As BlockReference,
                              ByVal wVal As String, ByVal hVal As String,
                              ByVal bVal As String)
        ' Tag names are compared after upper-casing, so "w" and "W" both match. Attributes with
        ' any other tag are left unchanged.
        For Each idA As ObjectId In brT.AttributeCollection
            Dim ar As AttributeReference = TryCast(tr.GetObject(idA, OpenMode.ForWrite), AttributeReference)
            If ar Is Nothing Then Continue For
            Select Case ar.Tag.ToUpperInvariant()
                Case "W" : ar.TextString = wVal
                Case "H" : ar.TextString = hVal
                Case "B" : ar.TextString = bVal
            End Select
        Next
    End Sub

    ' Xóa toàn bộ ghi chú (tag cột và tag lỗ) gắn với cột này.
    Public Sub XoaGhiChuCot(ByVal db As Database, ByVal tr As Transaction,
                            ByVal brId As ObjectId)
        Dim h As String
        ' If the handle cannot be read from the id, nothing is erased.
        Try : h = brId.Handle.ToString() : Catch : Return : End Try
        Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                                                  OpenMode.ForRead), BlockTableRecord)
        Dim dotam As New List(Of ObjectId)
        For Each idr As ObjectId In ms
            Dim e As Entity = TryCast(tr.GetObject(idr, OpenMode.ForRead), Entity)
            If e Is Nothing Then Continue For
            Dim ch As List(Of String) = CacChuoiCK(e)
            ' Any tag whose handle string equals this column's handle is erased. Unlike
            ' DatGhiChuCot, there is no ConGanCha check and no re-keying.
            If ch.Count >= 2 AndAlso (ch(0) = TAG_COT OrElse ch(0) = TAG_LO) AndAlso ch(1) = h _
                Then dotam.Add(idr)
        Next
        ' Each erase is guarded on its own, so one failure does not stop the others.
        For Each id As ObjectId In dotam
            Try
                DirectCast(tr.GetObject(id, OpenMode.ForWrite), Entity).Erase()
            Catch
            End Try
        Next
    End Sub

    ' Xóa lỗ mở theo Id.
    Public Sub XoaLoMo(ByVal db As Database, ByVal tr As Transaction,
                       ByVal ent As Entity, ByVal opId As String)
        ' Keeps every value except opening strings whose IdHieuLuc equals opId, ignoring case. The
        ' 1001 app name and the data string are kept, and duplicate openings with the same Id are
        ' all removed together. Without an existing group nothing is written.
        Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
        If rb Is Nothing Then Return
        Dim lst As New List(Of TypedValue)
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                Dim op As WallOpening = WallOpening.Deserialize(CStr(tv.Value))
                If op IsNot Nothing AndAlso
                   String.Equals(op.IdHieuLuc(), opId, StringComparison.OrdinalIgnoreCase) Then Continue For
            End If
            lst.Add(tv)
        Next
        ent.XData = New ResultBuffer(lst.ToArray())
    End Sub

    ' Đọc CauKienData từ XData `APP_CK`.
    Public Function DocData(ByVal tr As Transaction, ByVal id As ObjectId) As CauKienData
        ' Returns the first ASCII string that CauKienData.Deserialize accepts. GanData places the
        ' data string first, so openings stored after it are never reached.
        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
        If ent Is Nothing Then Return Nothing
        Dim rb As ResultBuffer = ent.GetXDataForApplication(APP_CK)
        If rb Is Nothing Then Return Nothing
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                Dim d As CauKienData = CauKienData.Deserialize(CStr(tv.Value))
                If d IsNot Nothing Then Return d
            End If
        Next
        Return Nothing
    End Function

    ' === LINETYPE có chữ tên cấu kiện ===

    Public Function EnsureLinetypeCK(ByVal db As Database, ByVal tr As Transaction,
                                     ByVal tenCK As String) As ObjectId
        ' A null or blank name falls back to "CK".
        Dim ten As String = If(tenCK, "").Trim()
        If ten.Length = 0 Then ten = "CK"
        Dim ltName As String = "SXC_CK_" & ten.ToUpperInvariant()
        ' These characters are replaced with underscores to keep the symbol-table name valid.
        ' Example: "c 1/2" gives "SXC_CK_C_1_2".
        For Each c As Char In " ,;=<>/\:?*|""" : ltName = ltName.Replace(c, "_"c) : Next
        Dim lt As LinetypeTable = DirectCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
        Dim ltr As LinetypeTableRecord
        Dim ltId As ObjectId
        ' An existing record is reopened for write and its pattern is rewritten on every call, so
        ' the definition always follows the current formula.
        If lt.Has(ltName) Then
            ltId = lt(ltName)
            ltr = DirectCast(tr.GetObject(ltId, OpenMode.ForWrite), LinetypeTableRecord)
        Else
            ltr = New LinetypeTableRecord
            ltr.Name = ltName
            lt.UpgradeOpen()
            ltId = lt.Add(ltr)
            tr.AddNewlyCreatedDBObject(ltr, True)
        End If
        ' Text width is estimated at 2 units per character, with a minimum of 2. Example: "C1"
        ' gives wd 4 and gap 3, so the pattern is a 12-unit dash plus two 3-unit gaps, a length of
        ' 18 that matches the sum of the absolute dash lengths.
        Dim wd As Double = Math.Max(2.0, ten.Length * 2.0)
        Dim gap As Double = wd / 2.0 + 1.0
        Try
            ltr.AsciiDescription = "- " & ten & " - " & ten & " -"
            ltr.PatternLength = 12.0 + 2.0 * gap
            ltr.NumDashes = 3
            ltr.SetDashLengthAt(0, 12.0)
            ltr.SetDashLengthAt(1, -gap)
            ltr.SetDashLengthAt(2, -gap)
            ' The name is drawn in the first gap using the database's current text style. The
            ' offset moves it left by half its estimated width and down by half its 2.5 scale, to
            ' centre it in the gap.
            ltr.SetShapeStyleAt(1, db.Textstyle)
            ltr.SetTextAt(1, ten)
            ltr.SetShapeScaleAt(1, 2.5)
            ltr.SetShapeOffsetAt(1, New Vector2d(-wd / 2.0, -1.25))
            ltr.SetShapeRotationAt(1, 0.0)
        Catch
        End Try
        Return ltId
    End Function

    ''' <summary>
    ''' The layer is always set. Block references stop there. Other entities get the name linetype
    ''' scaled by the drawing scale (at least 1), and polylines also get a constant width of 10;
    ''' failures in those steps are ignored.
    ''' </summary>
    Public Sub ApDungThe(ByVal db As Database, ByVal tr As Transaction,
                         ByVal ent As Entity, ByVal tenLayer As String,
                         ByVal mauLayer As Short, ByVal tenCK As String)
        ent.LayerId = LayerHelper.EnsureLayer(db, tr, tenLayer, mauLayer)
        If TypeOf ent Is BlockReference Then Return
        Try
            ent.LinetypeId = EnsureLinetypeCK(db, tr, tenCK)
            ent.LinetypeScale = Math.Max(1.0, WallSettings.Current.TyLeBanVe)
        Catch
        End Try
        Dim pl As Polyline = TryCast(ent, Polyline)
        If pl IsNot Nothing Then
            Try : pl.ConstantWidth = 10.0 : Catch : End Try
        End If
    End Sub

    ' CHIỀU DÀI của đường.
    Public Function ChieuDai(ByVal ent As Entity) As Double
        ' Polyline length includes the closing segment. Other curves use the distance from start
        ' to end parameter. Non-curves, or a failure, give 0.
        Dim pl As Polyline = TryCast(ent, Polyline)
        If pl IsNot Nothing Then Return pl.Length      ' = chu vi khi đóng
        Dim ln As Line = TryCast(ent, Line)
        If ln IsNot Nothing Then Return ln.Length
        Dim c As Curve = TryCast(ent, Curve)
        If c IsNot Nothing Then
            Try : Return c.GetDistanceAtParameter(c.EndParam) - c.GetDistanceAtParameter(c.StartParam) : Catch : End Try
        End If
        Return 0.0
    End Function

    ' DIỆN TÍCH vùng kín của đường.
    Public Function DienTichKin(ByVal ent As Entity) As Double
        ' Uses Curve.Area as an absolute value. Non-curves, or an Area that throws, give 0.
        Dim c As Curve = TryCast(ent, Curve)
        If c IsNot Nothing Then
            Try : Return Math.Abs(c.Area) : Catch : End Try
        End If
        Return 0.0
    End Function

    ' Một dòng của bảng thống kê.
    Public Class DongThongKe
        Public Loai As String = ""
        Public Ten As String = ""
        Public SoLuong As Integer
        Public DaiMm As Double
        Public Mm2 As Double
        Public Mm3 As Double
    End Class

    ' True khi tên rỗng hoặc là tên tự động ("Loai" hoặc "Loai-số").
    Private Function LaTenTuDong(ByVal ten As String, ByVal loai As String) As Boolean
        ' Examples with loai "C": "C" and "c-12" are automatic names. "C-" fails the length check,
        ' and "C-A" and "Cx-1" do not match the pattern. "C--1" counts as automatic because "-1"
        ' parses as an integer. A blank loai makes every non-blank name non-automatic.
        If ten Is Nothing Then Return True
        Dim t As String = ten.Trim()
        If t.Length = 0 Then Return True
        If loai Is Nothing OrElse loai.Length = 0 Then Return False
        If String.Equals(t, loai, StringComparison.OrdinalIgnoreCase) Then Return True
        If t.Length > loai.Length + 1 AndAlso
           t.StartsWith(loai & "-", StringComparison.OrdinalIgnoreCase) Then
            Dim so As Integer
            If Integer.TryParse(t.Substring(loai.Length + 1), so) Then Return True
        End If
        Return False
    End Function

    ' Đánh số tên cấu kiện: cùng loại và cùng đặc trưng ⇒ cùng tên "Loai-n".
    ' Tên người dùng đặt được giữ; nhóm cùng tên nhưng khác đặc trưng được tách thành "Ten-n".
    Public Function DanhSoTatCa(ByVal db As Database, ByVal sel As ObjectIdCollection,
                                Optional ByVal datLaiTatCa As Boolean = False) As Integer
        ' Works in two passes. The first renumbers automatic names by signature. The second splits
        ' groups of user-set names that share a name but differ in signature.
        Dim coLinetype As Boolean = False   ' có đổi linetype ⇒ cần regen
        Dim daDanh As Integer = 0           ' số cấu kiện đã xét
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ids As New List(Of ObjectId)
            If sel IsNot Nothing AndAlso sel.Count > 0 Then
                For Each id As ObjectId In sel : ids.Add(id) : Next
            Else
                Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                For Each id As ObjectId In ms : ids.Add(id) : Next
            End If
            ' Gom chuỗi đặc trưng (loại + kích thước) của từng cấu kiện.
            Dim docXong As New List(Of Object())
            For Each id As ObjectId In ids
                Dim d As CauKienData = DocData(tr, id)
                If d Is Nothing Then Continue For
                ' A symbol that is not found is treated as the TT_MET category.
                Dim loai As LoaiCauKien = LoaiCauKienStore.FindBySymbol(d.Loai)
                Dim tc As String = If(loai IsNot Nothing, loai.TinhChat, "TT_MET")
                If tc = "COT" Then
                    Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    ' Column sizes are re-measured into d before the signature is built. The new
                    ' sizes are stored only if a rename later calls GanData.
                    If br IsNot Nothing Then DoKichThuocCot(tr, br, d)
                End If
                Dim chuoiDG As String
                Select Case tc
                    Case "COT"
                        ' Sizes are rounded with CInt, so members whose sizes differ only below
                        ' the rounding step share a signature.
                        chuoiDG = d.Loai & "|" & CInt(d.RongX) & "|" & CInt(d.Day) & "|" & CInt(d.Cao) & "|" &
                                  d.TratMode & "|" & CInt(d.TratDay) & "|" & CInt(d.TratCao)
                    Case "TT_CAO"
                        Dim enCao As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        chuoiDG = d.Loai & "|" & CInt(ChieuDai(enCao)) & "|" & CInt(d.Cao)
                    Case "TT_MET"
                        Dim enMet As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        chuoiDG = d.Loai & "|" & CInt(ChieuDai(enMet))
                    Case "PHU_M2", "LO_TRU"
                        Dim enm2 As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        ' Area enters the signature in thousands: 1234567 becomes "A1235".
                        chuoiDG = d.Loai & "|A" & CInt(DienTichKin(enm2) / 1000)
                    Case "SAN_DAY"
                        chuoiDG = d.Loai & "|" & CInt(d.Day)
                    Case "TUONG_KHAC"
                        Dim en4 As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        chuoiDG = d.Loai & "|" & CInt(ChieuDai(en4)) & "|" & CInt(d.Day) & "|" & CInt(d.Cao) &
                                              "|" & CInt(d.CaoChan) & "|" & d.TratMode
                    Case "DAM"
                        Dim en3 As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        chuoiDG = d.Loai & "|" & CInt(ChieuDai(en3)) & "|" & CInt(d.Day) & "|" & CInt(d.Cao) &
                                              "|" & CInt(d.CaoSan)
                    Case Else
                        chuoiDG = d.Loai
                End Select
                docXong.Add(New Object() {id, d, chuoiDG})
            Next
            Dim mapTen As New Dictionary(Of String, String)
            Dim mapDem As New Dictionary(Of String, Integer)

            ' Cấu kiện giữ tên người dùng đặt.
            Dim borderBody As New List(Of Object())

            For Each row As Object() In docXong
                Dim id As ObjectId = DirectCast(row(0), ObjectId)
                Dim d As CauKienData = DirectCast(row(1), CauKienData)
                Dim ds As String = CStr(row(2))
                ' Tên do người dùng đặt: giữ lại, xét ở bước sau.
                If Not datLaiTatCa AndAlso Not LaTenTuDong(d.Ten, d.Loai) Then
                    daDanh += 1
                    borderBody.Add(row)
                    Continue For
                End If
                ' Cùng chuỗi đặc trưng ⇒ cùng tên; đặc trưng mới ⇒ số kế tiếp của loại.
                Dim oldVal As String = Nothing
                ' Numbers restart at 1 for each type on every run, in the order the ids were
                ' collected. Example: type C columns with signatures S1, S2, S1 become C-1, C-2,
                ' C-1.
                If Not mapTen.TryGetValue(ds, oldVal) Then
                    Dim tt As Integer = 0
                    mapDem.TryGetValue(d.Loai, tt)
                    tt += 1
                    mapDem(d.Loai) = tt
                    oldVal = d.Loai & "-" & tt
                    mapTen(ds) = oldVal
                End If

                ' Data is written only when the name actually changes; the ordinal comparison
                ' means a change of case alone also triggers a rewrite.
                If Not String.Equals(d.Ten, oldVal, StringComparison.Ordinal) Then
                    d.Ten = oldVal
                    Dim en As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                    If en IsNot Nothing Then
                        GanData(db, tr, en, d)

                        If TypeOf en Is BlockReference Then
                            ' Cột: cập nhật ghi chú theo tên mới.
                            Try
                                DatGhiChuCot(db, tr, id, d)
                            Catch
                            End Try
                        Else
                            ' Đường: đổi linetype theo tên mới.
                            Try
                                en.LinetypeId = EnsureLinetypeCK(db, tr, oldVal)
                                coLinetype = True
                            Catch
                            End Try
                        End If
                    End If
                End If
                daDanh += 1
            Next
            ' Tên người dùng đặt: nhóm cùng tên mà khác đặc trưng ⇒ nhóm đông nhất giữ tên,
            ' các nhóm còn lại nhận "Ten-n" chưa dùng.
            If borderBody.Count > 0 Then
                ' Mọi tên đã có trong bản vẽ.
                Dim daChoNguyen As New HashSet(Of String)(StringComparer.Ordinal)
                Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                For Each idr As ObjectId In ms
                    Dim d As CauKienData = DocData(tr, idr)
                    If d Is Nothing Then Continue For
                    If Not String.IsNullOrEmpty(d.Ten) AndAlso d.Ten.Trim().Length > 0 Then daChoNguyen.Add(d.Ten.Trim())
                Next
                ' Nhóm theo tên.
                Dim nhombang As New Dictionary(Of String, List(Of Object()))(StringComparer.Ordinal)
                For Each row As Object() In borderBody
                    Dim d As CauKienData = DirectCast(row(1), CauKienData)
                    Dim tenCham As String = If(d.Ten, "").Trim()
                    Dim nhom As List(Of Object()) = Nothing
                    If Not nhombang.TryGetValue(tenCham, nhom) Then nhom = New List(Of Object())() : nhombang(tenCham) = nhom
                    nhom.Add(row)
                Next

                For Each kv As KeyValuePair(Of String, List(Of Object())) In nhombang
                    Dim kvName As String = kv.Key
                    ' Trong mỗi tên, nhóm theo chuỗi đặc trưng.
                    Dim bang2 As New Dictionary(Of String, List(Of Object()))(StringComparer.Ordinal)
                    For Each row As Object() In kv.Value
                        Dim loaiDm As String = CStr(row(2))
                        Dim ds As List(Of Object()) = Nothing
                        If Not bang2.TryGetValue(loaiDm, ds) Then ds = New List(Of Object())() : bang2(loaiDm) = ds
                        ds.Add(row)
                    Next
                    ' A name used by only one signature keeps its name unchanged.
                    If bang2.Count <= 1 Then Continue For
                    Dim kl As New List(Of String)(bang2.Keys)
                    ' Groups are sorted largest first, with ties broken by ordinal signature. The
                    ' first group in the sorted list keeps the name.
                    kl.Sort(Function(a, b)
                                Dim c As Integer = bang2(b).Count.CompareTo(bang2(a).Count)   ' nhiều → ít
                                If c <> 0 Then Return c
                                Return String.CompareOrdinal(a, b)
                            End Function)
                    ' Example: name "X" used by groups of 5, 3 and 2. The 5 keep "X", the 3 become
                    ' "X-2" and the 2 become "X-3". If "X-2" already existed, they would become
                    ' "X-3" and "X-4" instead, because each chosen name is added to daChoNguyen.
                    For gi As Integer = 1 To kl.Count - 1
                        Dim tt As Integer = gi + 1
                        Dim rieng As String = kvName & "-" & CStr(tt)
                        Do While daChoNguyen.Contains(rieng) : tt += 1 : rieng = kvName & "-" & CStr(tt) : Loop
                        daChoNguyen.Add(rieng)
                        For Each row As Object() In bang2(kl(gi))
                            Dim id As ObjectId = DirectCast(row(0), ObjectId)
                            Dim d As CauKienData = DirectCast(row(1), CauKienData)
                            d.Ten = rieng
                            Dim en As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                            If en Is Nothing Then Continue For
                            GanData(db, tr, en, d)
                            If TypeOf en Is BlockReference Then
                                Try : DatGhiChuCot(db, tr, id, d) : Catch : End Try
                            Else
                                Try
                                    en.LinetypeId = EnsureLinetypeCK(db, tr, rieng)
                                    coLinetype = True
                                Catch
                                End Try
                            End If
                        Next
                    Next
                Next
            End If
            ' The commit happens before the regen so that the regenerated display shows the new
            ' linetypes.
            tr.Commit()
            If coLinetype Then
                ' Regen runs only when a linetype was changed. It needs an active document, and
                ' any failure is ignored.
                Try : Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen() : Catch : End Try
            End If
        End Using
        ' The count covers every member read, whether renamed or kept under a user-set name.
        Return daDanh
    End Function

    ' Thống kê theo (Loai, Ten): số lượng, chiều dài, diện tích, thể tích.
    Public Function ThongKe(ByVal db As Database,
                            ByVal sel As ObjectIdCollection) As List(Of DongThongKe)
        Dim bang As New Dictionary(Of String, DongThongKe)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ids As New List(Of ObjectId)
            If sel IsNot Nothing AndAlso sel.Count > 0 Then
                For Each id As ObjectId In sel : ids.Add(id) : Next
            Else
                Dim bt As BlockTable =
                    DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms As BlockTableRecord =
                    DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                For Each id As ObjectId In ms : ids.Add(id) : Next
            End If
            For Each id As ObjectId In ids
                Dim d As CauKienData = DocData(tr, id)
                If d Is Nothing Then Continue For
                Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If e Is Nothing Then Continue For
                Dim loai As LoaiCauKien = LoaiCauKienStore.FindBySymbol(d.Loai)
                Dim tc As String = If(loai IsNot Nothing, loai.TinhChat, "TT_MET")
                ' Cột: đo lại kích thước từ block.
                If tc = "COT" AndAlso TypeOf e Is BlockReference Then
                    ' The re-measured sizes live only in this in-memory d and are not written back
                    ' to the entity.
                    DoKichThuocCot(tr, DirectCast(e, BlockReference), d)
                End If
                Dim kh As String = d.Loai & "|" & d.Ten
                Dim dg As DongThongKe = Nothing
                If Not bang.TryGetValue(kh, dg) Then
                    dg = New DongThongKe With {.Loai = d.Loai, .Ten = d.Ten}
                    bang(kh) = dg
                End If
                dg.SoLuong += 1
                Select Case tc
                    ' TT_CAO adds the length and the length × height area; TT_MET adds the length
                    ' only.
                    Case "TT_CAO" : dg.DaiMm += ChieuDai(e) : dg.Mm2 += ChieuDai(e) * d.Cao
                    Case "TT_MET" : dg.DaiMm += ChieuDai(e)
                    Case "SAN_DAY"
                        Dim m As Double = DienTichKin(e)        ' SÀN = DT × Dày
                        dg.Mm2 += m : dg.Mm3 += m * d.Day
                    ' Column volume is DienTich × Cao, using the values just measured from the
                    ' block.
                    Case "COT" : dg.Mm3 += d.DienTich * d.Cao
                        ' Diện tích trát = chu vi × cao trát, trừ phần chồng lấn.
                        If d.TratMode IsNot Nothing AndAlso d.TratMode.Trim().Length > 0 Then
                            ' Plaster height is capped at the column height, and a value of 0 or
                            ' less means full height. Example: Cao 3300 with TratCao 3000 uses
                            ' 3000, and ChuVi 1400 then gives 4200000 before
                            ' WallEngine.TruTratCotChon is subtracted. The result is floored at 0.
                            Dim tc2 As Double = If(d.TratCao > 0, Math.Min(d.TratCao, d.Cao), d.Cao)
                            Dim m As Double = d.ChuVi * tc2
                            Try : m -= WallEngine.TruTratCotChon(db, tr, id, tc2) : Catch : End Try
                            dg.Mm2 += Math.Max(0, m)
                        End If
                    ' All other categories add the enclosed area only.
                    Case Else : dg.Mm2 += DienTichKin(e)
                End Select
            Next
            tr.Commit()
        End Using
        Return New List(Of DongThongKe)(bang.Values)
    End Function

    ' Đo kích thước cột từ block: rộng/dày theo hộp norlazo, diện tích = vòng kín lớn nhất
    ' trừ các vòng kín khác, chu vi = tổng chu vi các vòng kín.
    Public Sub DoKichThuocCot(ByVal tr As Transaction, ByVal br As BlockReference,
                              ByVal data As CauKienData)
        Try
            ' Extents are in world axes, so a rotated reference swaps the sizes: a 400×300 column
            ' rotated 90° gives RongX 300 and Day 400.
            Dim blockExtents As Extents3d = br.GeometricExtents
            data.RongX = blockExtents.MaxPoint.X - blockExtents.MinPoint.X
            data.Day = blockExtents.MaxPoint.Y - blockExtents.MinPoint.Y
        Catch : End Try
        Try
            Dim loncot As Double = 0.0
            Dim hai_Lot As Double = 0.0
            Dim Perimeter As Double = 0.0
            Dim tt As BlockTableRecord = DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            ' Only closed polylines placed directly in the definition count; hatches, nested
            ' blocks and open curves are ignored.
            For Each idr As ObjectId In tt
                Dim pl As Polyline = TryCast(tr.GetObject(idr, OpenMode.ForRead), Polyline)
                If pl IsNot Nothing AndAlso pl.Closed Then
                    Dim dt As Double = Math.Abs(pl.Area)
                    Perimeter += pl.Length
                    ' The largest loop is taken as the outline and every other loop is subtracted,
                    ' whatever their order. Example: loops of 120000, 10000 and 5000 give DienTich
                    ' 105000, and ChuVi is the sum of all three perimeters.
                    If dt > loncot Then
                        ' Vòng lớn hơn: vòng lớn cũ thành phần trừ.
                        If loncot > 0 Then hai_Lot += loncot
                        loncot = dt
                    Else : hai_Lot += dt
                    End If
                End If
            Next
            ' With no closed polyline, DienTich and ChuVi keep their previous values.
            If loncot > 0 Then
                data.DienTich = loncot - hai_Lot
                data.ChuVi = Perimeter
            End If
        Catch : End Try
    End Sub
End Module
End Namespace
