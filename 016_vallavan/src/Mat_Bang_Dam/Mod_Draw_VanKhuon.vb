Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
    Public Module Mod_Draw_VanKhuon

        <CommandMethod("RVS_VALLAVAN")>
        Public Sub RaiVanSan()
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Dim ed = doc.Editor
            mdl_Chung.SetupDrawingScale()

            Try

                Dim coHoChonLoThung As Boolean = False
                Dim dayVan As Double = 18.0
                If MyCommands._CaiDatGiaoWPF IsNot Nothing Then
                    If MyCommands._CaiDatGiaoWPF.cCHoChonLoThung IsNot Nothing Then coHoChonLoThung = MyCommands._CaiDatGiaoWPF.cCHoChonLoThung.IsChecked
                    If MyCommands._CaiDatGiaoWPF.tbDayVan IsNot Nothing Then Double.TryParse(MyCommands._CaiDatGiaoWPF.tbDayVan.Text, dayVan)
                End If

                ' ====================================================================================================
                ' BƯỚC 1: CẤU HÌNH KÍCH THƯỚC VÁN CÔNG NGHIỆP (từ Tab Nesting)
                ' ====================================================================================================
                Dim coW As Double
                Dim coH As Double

                GetVanSheetSize(coW, coH)

                ' ====================================================================================================
                ' BƯỚC 2 & 3: CHỌN POLYLINE BIÊN SÀN & LỖ THỦNG
                ' ====================================================================================================
                Dim sel = ed.GetSelection(New PromptSelectionOptions() With {
                .MessageForAdding = vbLf & ">> VẼ VÁN KHUÔN SÀN: Quét chọn các Polyline biên sàn: "
            }, New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "LWPOLYLINE")}))

                If sel.Status <> PromptStatus.OK Then Return

                ' The holes are cloned so they stay usable after this transaction closes. The
                ' clones are never added to the database.
                Dim listLoThungCloned As New List(Of Polyline)
                If coHoChonLoThung Then
                    Dim selHoles = ed.GetSelection(New PromptSelectionOptions() With {
                    .MessageForAdding = vbLf & ">> Quét chọn các Polyline LỖ THỦNG vật cản (Enter = bỏ qua): ",
                    .AllowDuplicates = False
                }, New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "LWPOLYLINE")}))
                    ' If the user presses Enter or cancels, the list stays empty and the slabs are
                    ' laid without any subtraction.
                    If selHoles.Status = PromptStatus.OK Then
                        Using tr = doc.TransactionManager.StartTransaction()
                            For i = 0 To selHoles.Value.Count - 1
                                Dim ent = DirectCast(tr.GetObject(selHoles.Value(i).ObjectId, OpenMode.ForRead), Entity)
                                If TypeOf ent Is Polyline Then listLoThungCloned.Add(DirectCast(ent.Clone(), Polyline))
                            Next
                            tr.Commit()
                        End Using
                    End If
                End If

                ' ====================================================================================================
                ' BƯỚC 4: CHỌN ANGLE & HƯỚNG SÀN — giống quy trình rải ngựa / rào chắn
                ' ====================================================================================================
                ed.WriteMessage(vbLf & $">> CHỌN ĐIỂM GỐC VÀ HƯỚNG SÀN (Mạch ván khuôn gốc {coW}): ")
                Dim dir = ScaffoldHelper.PromptSlabDirection(ed)
                ' With no direction picked, the grid follows world X and Y from the world origin.
                If dir Is Nothing Then dir = New Tuple(Of Vector3d, Vector3d, Point3d)(Vector3d.XAxis, Vector3d.YAxis, Point3d.Origin)
                Dim dirX As Vector3d = dir.Item1
                Dim dirY As Vector3d = dir.Item2
                Dim origin As Point3d = dir.Item3

                ' ====================================================================================================
                ' Đảm bảo Layer Ván khuôn Sàn: Màu 42 (SC_VanKhuon_San) và Màu 1 (SC_VanKhuon_San_Meo)
                ' ====================================================================================================
                EnsureLayerVD("SC_VanKhuon_San", 42)
                ' Layers are created in their own committed transactions, so they already exist
                ' when block references are assigned to them below.
                EnsureLayerVD("SC_VanKhuon_San_Meo", 1)

                Using tr = doc.TransactionManager.StartTransaction()
                    Dim btrWCS = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    For i = 0 To sel.Value.Count - 1
                        Dim slabEnt = DirectCast(tr.GetObject(sel.Value(i).ObjectId, OpenMode.ForRead), Entity)
                        Dim poly = TryCast(slabEnt, Polyline)
                        If poly Is Nothing Then Continue For

                        ' ==========================================================
                        ' CHUYỂN POLYLINE BIÊN SÀN THÀNH REGION
                        ' ==========================================================
                        Dim regionSan = CreateRegionFromPolyline(poly)
                        ' A polyline that cannot form a region, such as an open outline, is
                        ' skipped without any message.
                        If regionSan Is Nothing Then Continue For

                        ' ==========================================================
                        ' TRỪ ĐI CÁC LỖ THỦNG BẰNG BooleanOperation
                        ' ==========================================================
                        For Each hole As Polyline In listLoThungCloned
                            ' Hole regions are rebuilt for each slab from the cloned polylines, so
                            ' one hole list serves every slab.
                            Dim regionHole = CreateRegionFromPolyline(hole)
                            If regionHole IsNot Nothing Then
                                regionSan.BooleanOperation(BooleanOperationType.BoolSubtract, regionHole)
                                regionHole.Dispose()
                            End If
                        Next

                        ' ==========================================================
                        ' TỐI ƯU HÓA DỮ LIỆU PHÂN TÍCH
                        ' Sử dụng phép chiếu tọa độ phẳng: Global (POINT3d) -> Local Align (Point3d)
                        ' ==========================================================
                        Dim matCoord = Matrix3d.AlignCoordinateSystem(origin,
                                                                      dirX, dirY, Vector3d.ZAxis,
                                                                      Point3d.Origin,
                                                                      Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                        ' The inverse takes local sheet cells and block references back to the
                        ' slab's world position.
                        Dim matCoordInverse = matCoord.Inverse()

                        Dim polyLocal = CType(poly.Clone(), Polyline)
                        polyLocal.TransformBy(matCoord)

                        Dim slabBoundLocal = polyLocal.GeometricExtents
                        Dim slabMinX = slabBoundLocal.MinPoint.X
                        Dim slabMaxX = slabBoundLocal.MaxPoint.X
                        Dim slabMinY = slabBoundLocal.MinPoint.Y
                        Dim slabMaxY = slabBoundLocal.MaxPoint.Y
                        polyLocal.Dispose()

                        ' Mở rộng biên bounding box ra để đảm bảo lấp kín sạch các vùng góc và giao thoa viền 
                        Dim startX = Math.Floor(slabMinX / coW) * coW
                        Dim endX = Math.Ceiling(slabMaxX / coW) * coW

                        Dim startY = Math.Floor(slabMinY / coH) * coH
                        Dim endY = Math.Ceiling(slabMaxY / coH) * coH

                        Dim curX As Double = startX
                        ' These loops end because GetVanSheetSize only ever returns positive
                        ' sizes.
                        While curX < endX
                            Dim curY As Double = startY
                            While curY < endY
                                ' CỨ MỖI Ô ĐƯỢC RẢI, BỌC VÁN CHỈ 1 LẦN DUY NHẤT dưới dạng Polyline tinh gọn
                                Dim vPolyLocal As New Polyline()
                                vPolyLocal.AddVertexAt(0, New Point2d(curX, curY), 0, 0, 0)
                                vPolyLocal.AddVertexAt(1, New Point2d(curX + coW, curY), 0, 0, 0)
                                vPolyLocal.AddVertexAt(2, New Point2d(curX + coW, curY + coH), 0, 0, 0)
                                vPolyLocal.AddVertexAt(3, New Point2d(curX, curY + coH), 0, 0, 0)
                                vPolyLocal.Closed = True

                                ' Biến đổi tọa độ tấm ván vuông (Local) quay về tọa độ nghiêng của Sàn (WCS)
                                vPolyLocal.TransformBy(matCoordInverse)

                                Dim regionVan = CreateRegionFromPolyline(vPolyLocal)
                                If regionVan IsNot Nothing Then
                                    ' Phép toán Region giao nhau thuần túy giữa VÁN CÔNG NGHIỆP & SÀN (để chắt lọc diện tích thực)
                                    Dim regionIntersect = CType(regionSan.Clone(), Region)
                                    regionIntersect.BooleanOperation(BooleanOperationType.BoolIntersect, regionVan)

                                    Dim areaIntersect = regionIntersect.Area
                                    ' Cells whose overlap with the slab is 1 square unit or less
                                    ' are dropped. This removes edge-only touches and slivers left
                                    ' by boolean rounding.
                                    If areaIntersect > 1.0 Then ' Vượt qua sai số vật lý 1mm2

                                        ' Nhận diện tấm ván nguyên bằng Diện tích
                                        Dim areaVanFull As Double = coW * coH
                                        ' A full sheet is one whose overlap equals coW * coH
                                        ' within 1. For example, 2440 * 1220 = 2,976,800.
                                        Dim isVanFull As Boolean = (Math.Abs(areaIntersect - areaVanFull) < 1.0)

                                        ' Đưa mảnh ván về hệ tọa độ Local, gốc tại góc ô ván
                                        Dim vClone = CType(regionIntersect.Clone(), Region)
                                        ' The piece is moved into the local frame with the cell
                                        ' corner at 0,0. Its extents then give L along dirX and W
                                        ' along dirY, and the block contents stay close to the
                                        ' block origin.
                                        vClone.TransformBy(matCoord)
                                        vClone.TransformBy(Matrix3d.Displacement(New Vector3d(-curX, -curY, 0)))
                                        Dim extBB = vClone.GeometricExtents
                                        Dim L As Object = extBB.MaxPoint.X - extBB.MinPoint.X
                                        Dim W = extBB.MaxPoint.Y - extBB.MinPoint.Y

                                        ' Kiểm định và nhận diện loại mảnh ván (mảnh chữ nhật hay mảnh méo)
                                        Dim areaBoundingBox = L * W
                                        ' A piece counts as rectangular when its area matches its
                                        ' local bounding box within 1. Full sheets pass this too.
                                        ' An L-shaped or sloped-edge piece fails and becomes an
                                        ' odd piece.
                                        Dim isRect = Math.Abs(areaBoundingBox - areaIntersect) < 1.0

                                        Dim vanColorIdx1 As Integer = 42
                                        Dim vanLayer As String = "SC_VanKhuon_San"
                                        Dim tagVD_San As String = "VD_San"
                                        ' Full sheets keep colour 42 and tag VD_San. Rectangular
                                        ' cut pieces take colour 11 on the same layer. Odd pieces
                                        ' take colour 1 on the _Meo layer.
                                        If Not isVanFull Then
                                            If isRect Then
                                                vanColorIdx1 = 11
                                                vanLayer = "SC_VanKhuon_San"
                                                tagVD_San = "VD_San_Cat"
                                            Else
                                                vanColorIdx1 = 1 ' Màu đỏ
                                                vanLayer = "SC_VanKhuon_San_Meo"
                                                tagVD_San = "VD_San_Meo"
                                            End If
                                        End If

                                        ' Khai báo thông tin Block Name & Extents Tag.
                                        ' TỐI ƯU: Chuẩn hóa giá trị Area về đơn vị Tấm (Tấm) để dễ tính toán đơn giá/Tấm trên bảng dự toán Phụ kiện.
                                        Dim areaTam As String = Math.Round(areaIntersect / 1000000.0, 3).ToString() ' Chấp nhận 3 số lẻ Tấm/m2

                                        Dim vanBlockName As String
                                        If isRect Then
                                            ' Rectangular pieces are named by their rounded size,
                                            ' so pieces of equal size and outline share one definition.
                                            vanBlockName = String.Format("VK_{0}x{1}", Math.Round(L), Math.Round(W))
                                        Else
                                            ' Với tấm nhỏ, để tiện tính toán áp lực/tôn tấm, ta tag tấm diện tích này là 1 block riêng biệt
                                            Dim keyHinh As String = Math.Abs(Math.Round(extBB.MinPoint.X + extBB.MaxPoint.Y)).ToString()
                                            vanBlockName = String.Format("VK_Meo_{0}x{1}_{2}_{3}", Math.Round(L), Math.Round(W), areaTam, keyHinh)
                                        End If

                                        ' === TẠO BLOCK TẤM VÁN & CHÈN ===
                                        Dim verified As ObjectId
                                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                        ' An existing definition is reused as it stands. A
                                        ' rectangular piece first takes a name whose stored outline
                                        ' matches its own.
                                        If isRect Then vanBlockName = ResolveVanBlockName(tr, bt, vanBlockName, New Point2d(extBB.MinPoint.X, extBB.MinPoint.Y), New Point2d(extBB.MaxPoint.X, extBB.MaxPoint.Y))
                                        If bt.Has(vanBlockName) Then
                                            verified = bt(vanBlockName)
                                        Else
                                            If Not bt.IsWriteEnabled Then bt.UpgradeOpen()
                                            Dim btrVan As New BlockTableRecord()
                                            btrVan.Name = vanBlockName
                                            verified = bt.Add(btrVan)
                                            tr.AddNewlyCreatedDBObject(btrVan, True)
                                            If isRect Then
                                                Dim p1 As New Point2d(extBB.MinPoint.X, extBB.MinPoint.Y)
                                                Dim p2 As New Point2d(extBB.MaxPoint.X, extBB.MinPoint.Y)
                                                Dim p3 As New Point2d(extBB.MaxPoint.X, extBB.MaxPoint.Y)
                                                Dim p4 As New Point2d(extBB.MinPoint.X, extBB.MaxPoint.Y)
                                                Dim plVan As New Polyline()
                                                plVan.AddVertexAt(0, p1, 0, 0, 0)
                                                plVan.AddVertexAt(1, p2, 0, 0, 0)
                                                plVan.AddVertexAt(2, p3, 0, 0, 0)
                                                plVan.AddVertexAt(3, p4, 0, 0, 0)
                                                plVan.Closed = True
                                                plVan.ColorIndex = vanColorIdx1
                                                btrVan.AppendEntity(plVan)
                                                tr.AddNewlyCreatedDBObject(plVan, True)
                                                ' The two diagonals mark the piece as a sheet in
                                                ' plan.
                                                Dim ln1 As New Line(New Point3d(p1.X, p1.Y, 0), New Point3d(p3.X, p3.Y, 0))
                                                ln1.ColorIndex = vanColorIdx1
                                                btrVan.AppendEntity(ln1)
                                                tr.AddNewlyCreatedDBObject(ln1, True)
                                                Dim ln2 As New Line(New Point3d(p2.X, p2.Y, 0), New Point3d(p4.X, p4.Y, 0))
                                                ln2.ColorIndex = vanColorIdx1
                                                btrVan.AppendEntity(ln2)
                                                tr.AddNewlyCreatedDBObject(ln2, True)
                                            Else
                                                ' Mảnh méo: phá Region thành các đường biên thực tế
                                                Dim exploded As New DBObjectCollection()
                                                ' The region is broken into its boundary curves.
                                                ' These new curves become the block contents, each
                                                ' with the piece colour.
                                                vClone.Explode(exploded)
                                                For Each obj As DBObject In exploded
                                                    Dim subEnt = TryCast(obj, Entity)
                                                    If subEnt IsNot Nothing Then
                                                        subEnt.ColorIndex = vanColorIdx1
                                                        btrVan.AppendEntity(subEnt)
                                                        tr.AddNewlyCreatedDBObject(subEnt, True)
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' Block geometry is stored relative to the cell corner.
                                        ' The reference therefore moves by (curX, curY) in the
                                        ' local frame first and is only then mapped back to world.
                                        ' Swapping these two steps would shift pieces along world
                                        ' axes instead of slab axes.
                                        Dim br = New BlockReference(Point3d.Origin, verified)
                                        br.TransformBy(Matrix3d.Displacement(New Vector3d(curX, curY, 0)))
                                        br.TransformBy(matCoordInverse)
                                        br.Layer = vanLayer
                                        br.ColorIndex = vanColorIdx1

                                        ' Tạo XData ván khuôn sàn
                                        Dim loaiVan As String = If(isRect, "VanChuan", "VanHutMeo")
                                        Dim xdataVD_San As String
                                        If isRect Then
                                            xdataVD_San = String.Format("{0}x{1}", Math.Round(L), Math.Round(W))
                                        Else
                                            xdataVD_San = areaTam
                                        End If
                                        ' The XData layout is the app name, then the tag (VD_San,
                                        ' VD_San_Cat or VD_San_Meo), then the kind, then "LxW" for
                                        ' rectangles or the area in m² for odd pieces.
                                        Dim rb As New ResultBuffer(
                                            New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "VALLAVAN_VANKHUON"),
                                            New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), tagVD_San),
                                            New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), loaiVan),
                                            New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), xdataVD_San)
                                        )

                                        ' This must run before XData is assigned, because AutoCAD
                                        ' rejects XData whose application name is not registered.
                                        ' After the first call it is only a lookup.
                                        RegisterAppVKHUON(tr, db)
                                        br.XData = rb

                                        btrWCS.AppendEntity(br)
                                        tr.AddNewlyCreatedDBObject(br, True)

                                        vClone.Dispose()
                                    End If
                                    regionIntersect.Dispose()
                                    regionVan.Dispose()
                                End If
                                vPolyLocal.Dispose()
                                curY += coH
                            End While
                            curX += coW
                        End While
                        regionSan.Dispose()
                    Next
                    ' A single commit covers every slab. An AutoCAD exception before this point
                    ' drops all pieces from this run.
                    tr.Commit()
                End Using
                For Each hole As Polyline In listLoThungCloned
                    hole.Dispose()
                Next
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage(vbLf & "Lỗi rải ván sàn: " & ex.Message)
            End Try
        End Sub

        <CommandMethod("RVD_VALLAVAN")>
        Public Sub RaiVanDam()
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            mdl_Chung.SetupDrawingScale()

            Try
                ' ====================================================================================================
                ' BƯỚC 1: CHỌN DẦM
                ' ====================================================================================================
                Dim sel = ed.GetSelection(New PromptSelectionOptions() With {
                .MessageForAdding = vbLf & ">> VẼ VÁN KHUÔN DẦM: Quét chọn các đoạn Dầm (Lines/Polylines): "
            }, New SelectionFilter(New TypedValue() {
                New TypedValue(CInt(DxfCode.Operator), "<OR"),
                New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"),
                New TypedValue(CInt(DxfCode.Start), "LINE"),
                New TypedValue(CInt(DxfCode.Operator), "OR>")
            }))

                If sel.Status <> PromptStatus.OK Then Return

                ' ====================================================================================================
                ' BƯỚC 2: CẤU HÌNH KÍCH THƯỚC DẦM & DÀY VÁN (từ Tab Giàn giáo)
                ' ====================================================================================================
                Dim rongC As Double = 300.0
                Dim caoXuong As Double = 500.0
                ' Đọc dày ván: dùng cho ván đáy (ván hộp) và ván thành dầm
                Dim dayPlywood As Double = 18.0
                ' daiVanTinh: Chiều dài ván (dọc theo dầm) – dùng để tính số ván.
                ' Giá trị đồng bộ với GetVanSheetSize() từ tbSheetW.
                Dim daiVanTinh As Double

                ' Đọc hệ C-nem / Ringlock từ tab Giàn giáo.
                If MyCommands._GiaoNemWPF IsNot Nothing Then
                    ' Text that does not parse leaves the default of 300 or 500 in place. The
                    ' C-nem panel takes priority whenever it exists.
                    rongC = ToDouble(MyCommands._GiaoNemWPF.tbRongDam.Text, rongC)
                    caoXuong = ToDouble(MyCommands._GiaoNemWPF.tbCaoDam.Text, caoXuong)
                ElseIf MyCommands._GiaoRinglockWPF IsNot Nothing Then
                    rongC = ToDouble(MyCommands._GiaoRinglockWPF.tbRongDam.Text, rongC)
                    caoXuong = ToDouble(MyCommands._GiaoRinglockWPF.tbCaoDam.Text, caoXuong)
                End If

                If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.tbDayVan IsNot Nothing Then
                    dayPlywood = ToDouble(MyCommands._CaiDatGiaoWPF.tbDayVan.Text, dayPlywood)
                End If

                ' ====================================================================================================
                ' BƯỚC 3: KÍCH THƯỚC TẤM VÁN CÔNG NGHIỆP (coCao không dùng ở đây)
                ' ====================================================================================================
                Dim coCao As Double
                GetVanSheetSize(daiVanTinh, coCao)

                ' ====================================================================================================
                ' Đảm bảo Layer Ván khuôn Dầm: Màu 42 (SC_VanKhuon_Dam)
                ' ====================================================================================================
                EnsureLayerVD("SC_VanKhuon_Dam", 42)

                Using tr = doc.TransactionManager.StartTransaction()
                    Dim btrWCS = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    For i = 0 To sel.Value.Count - 1
                        Dim ent = TryCast(tr.GetObject(sel.Value(i).ObjectId, OpenMode.ForRead), Entity)
                        Dim lineEnt = TryCast(ent, Line)
                        Dim pline = TryCast(ent, Polyline)

                        If lineEnt Is Nothing AndAlso pline Is Nothing Then Continue For

                        ' ====================================================================================================
                        ' ĐỌC KÍCH THƯỚC DẦM TỪ XDATA ("B=...", "H=...")
                        ' Nếu không có XDATA thì dùng giá trị từ Tab Giàn giáo.
                        ' ====================================================================================================
                        Dim rongDam As Double = rongC
                        Dim caoDam As Double = caoXuong

                        Dim xB As String = GetXDataThongTinDam(ent, "B")
                        ' Beam size stored in the entity's XData ("B=300", "H=600") overrides the
                        ' panel values for this beam only. Text that is present but does not parse
                        ' sets the size to 0.
                        If Not String.IsNullOrEmpty(xB) Then Double.TryParse(xB, rongDam)

                        Dim xH As String = GetXDataThongTinDam(ent, "H")
                        If Not String.IsNullOrEmpty(xH) Then Double.TryParse(xH, caoDam)

                        Dim ProcessSegment = Sub(pStart As Point3d, pEnd As Point3d)
                                                 Dim vecLen As Double = pStart.DistanceTo(pEnd)
                                                 ' Segments shorter than 1 unit are skipped. This
                                                 ' also avoids normalising a zero-length vector.
                                                 If vecLen < 1.0 Then Return

                                                 Dim vecX = (pEnd - pStart).GetNormal()
                                                 Dim ang = Math.Atan2(vecX.Y, vecX.X)
                                                 ' Hướng 90 độ của vecX quanh trục Z
                                                 Dim vecY = Vector3d.ZAxis.CrossProduct(vecX)

                                                 ' Rải ván dọc theo chiều dài của dầm
                                                 Dim nFull = Math.Floor(vecLen / daiVanTinh)
                                                 Dim remLen = vecLen - nFull * daiVanTinh

                                                 ' Ván đáy: rộng dầm cộng 2 * dayPlywood (Ván hộp); Ván thành: cao dầm
                                                 Dim zVC_visual As Double = rongDam + 2 * dayPlywood
                                                 Dim zCAO_visual As Double = caoDam

                                                 ' Chèn 1 tấm ván tại tâm pCen, dịch ngang bDichY theo vecY
                                                 Dim InsertVan = Sub(pCen As Point3d, pLen As Double, pWidVisual As Double, pWidLogical As Double, bDichY As Double)
                                                                     ' The rotation takes local X to the beam direction,
                                                                     ' and the displacement is applied after it. Because
                                                                     ' the block is centred on its origin, pCen ends up
                                                                     ' as the panel centre.
                                                                     Dim matRot = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, vecX, vecY, Vector3d.ZAxis)
                                                                     Dim pIns = pCen + vecY * bDichY
                                                                     Dim matLocalToWorld = Matrix3d.Displacement(pIns.GetAsVector()) * matRot
                                                                     ' Beam pieces always go in as rectangular. The drawn
                                                                     ' outline is pLen by visualW, while the name, tag
                                                                     ' and area use pLen and logicalW.
                                                                     InsertVanBlock(tr, db, btrWCS, Point3d.Origin, pLen, pWidVisual, pWidLogical, matLocalToWorld, "SC_VanKhuon_Dam", 42, True, pLen * pWidLogical, "VD_Dam")
                                                                 End Sub

                                                 ' Vẽ các ván chuẩn nguyên cữ: ván đáy và 2 ván thành
                                                 For k As Double = 0 To nFull - 1
                                                     Dim pCentral = pStart + vecX * (k * daiVanTinh + daiVanTinh / 2)
                                                     InsertVan(pCentral, daiVanTinh, zVC_visual, zVC_visual, 0)
                                                     ' A side panel is drawn as a strip of sheet
                                                     ' thickness set at the outer edge of the bottom
                                                     ' panel. With rongDam = 300 and dayPlywood = 18, the
                                                     ' offset is ±(336 / 2 - 9) = ±159.
                                                     InsertVan(pCentral, daiVanTinh, dayPlywood, zCAO_visual, zVC_visual / 2 - dayPlywood / 2)
                                                     InsertVan(pCentral, daiVanTinh, dayPlywood, zCAO_visual, -zVC_visual / 2 + dayPlywood / 2)
                                                 Next

                                                 ' Vẽ thanh ván nhỏ xén phần dư (nếu còn sót)
                                                 If remLen > 1.0 Then
                                                     Dim pCentral = pStart + vecX * (nFull * daiVanTinh + remLen / 2)
                                                     InsertVan(pCentral, remLen, zVC_visual, zVC_visual, 0)
                                                     InsertVan(pCentral, remLen, dayPlywood, zCAO_visual, zVC_visual / 2 - dayPlywood / 2)
                                                     InsertVan(pCentral, remLen, dayPlywood, zCAO_visual, -zVC_visual / 2 + dayPlywood / 2)
                                                 End If
                                             End Sub

                        If lineEnt IsNot Nothing Then
                            ProcessSegment(lineEnt.StartPoint, lineEnt.EndPoint)
                        ElseIf pline IsNot Nothing Then
                            ' Each pair of consecutive vertices is laid as its own straight
                            ' segment.
                            For j = 0 To pline.NumberOfVertices - 2
                                ProcessSegment(pline.GetPoint3dAt(j), pline.GetPoint3dAt(j + 1))
                            Next
                        End If
                    Next

                    tr.Commit()
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage(vbLf & "Lỗi rải ván dầm: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Defaults are 2440 x 1220. Only a value that parses and is positive replaces a default,
        ''' so both outputs are always positive.
        ''' </summary>
        Private Sub GetVanSheetSize(ByRef sheetW As Double, ByRef sheetH As Double)
            sheetW = 2440.0
            sheetH = 1220.0
            Try
                If MyCommands._NestingWPF IsNot Nothing Then
                    If MyCommands._NestingWPF.tbSheetW IsNot Nothing Then
                        Dim val As Double
                        If Double.TryParse(MyCommands._NestingWPF.tbSheetW.Text, val) AndAlso val > 0 Then sheetW = val
                    End If
                    If MyCommands._NestingWPF.tbSheetH IsNot Nothing Then
                        Dim val As Double
                        If Double.TryParse(MyCommands._NestingWPF.tbSheetH.Text, val) AndAlso val > 0 Then sheetH = val
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Chuyển đổi một Polyline (phải là đường khép kín) thành một đối tượng Region.
        ''' </summary>
        Private Function CreateRegionFromPolyline(pline As Polyline) As Region
            Try
                Dim curves As New DBObjectCollection()
                curves.Add(pline)
                Dim regions = Region.CreateFromCurves(curves)
                If regions.Count > 0 Then Return TryCast(regions(0), Region)
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Hàm tạo hoặc lấy Block chứa Polyline nằm ngang theo trục X (W hướng ra Y) 
        ''' để hỗ trợ AutoDim Label đọc được Width = Kích thước L chuẩn.
        ''' </summary>
        Private Function EnsureVanKhuonBlock(ByVal db As Database, ByVal tr As Transaction, ByVal blkName As String, ByVal L As Double, ByVal W As Double, ByVal clr As Integer) As ObjectId
            ' A name that already exists returns the stored definition when its outline matches;
            ' otherwise a suffixed name is used.
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            blkName = ResolveVanBlockName(tr, bt, blkName, New Point2d(-L / 2, -W / 2), New Point2d(L / 2, W / 2))
            If bt.Has(blkName) Then Return bt(blkName)
            If Not bt.IsWriteEnabled Then bt.UpgradeOpen()
            Dim btr As New BlockTableRecord() With {.Name = blkName}
            Dim btrId = bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            ' Tạo mảng 4 điểm hình chữ nhật: Dài L (trục X) x Rộng W (trục Y)
            Dim p1 As New Point2d(-L / 2, -W / 2)
            Dim p2 As New Point2d(L / 2, -W / 2)
            Dim p3 As New Point2d(L / 2, W / 2)
            Dim p4 As New Point2d(-L / 2, W / 2)
            Dim pl As New Polyline()
            pl.AddVertexAt(0, p1, 0, 0, 0)
            pl.AddVertexAt(1, p2, 0, 0, 0)
            pl.AddVertexAt(2, p3, 0, 0, 0)
            pl.AddVertexAt(3, p4, 0, 0, 0)
            pl.Closed = True
            pl.ColorIndex = clr
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            Dim ln1 As New Line(New Point3d(p1.X, p1.Y, 0), New Point3d(p3.X, p3.Y, 0))
            ln1.ColorIndex = clr
            btr.AppendEntity(ln1)
            tr.AddNewlyCreatedDBObject(ln1, True)
            Dim ln2 As New Line(New Point3d(p2.X, p2.Y, 0), New Point3d(p4.X, p4.Y, 0))
            ln2.ColorIndex = clr
            btr.AppendEntity(ln2)
            tr.AddNewlyCreatedDBObject(ln2, True)
            Return btrId
        End Function

        Private Function ResolveVanBlockName(tr As Transaction, bt As BlockTable, baseName As String, minPt As Point2d, maxPt As Point2d) As String
            Dim name As String = baseName
            Dim n As Integer = 1
            While bt.Has(name)
                Dim btr = DirectCast(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
                Dim ext As New Extents3d()
                Dim coExt As Boolean = False
                For Each id As ObjectId In btr
                    Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If e Is Nothing Then Continue For
                    If coExt Then ext.AddExtents(e.GeometricExtents) Else ext = e.GeometricExtents
                    coExt = True
                Next
                If coExt AndAlso Math.Abs(ext.MinPoint.X - minPt.X) < 1.0 AndAlso Math.Abs(ext.MinPoint.Y - minPt.Y) < 1.0 AndAlso Math.Abs(ext.MaxPoint.X - maxPt.X) < 1.0 AndAlso Math.Abs(ext.MaxPoint.Y - maxPt.Y) < 1.0 Then Return name
                n += 1
                name = baseName & "_" & n.ToString()
            End While
            Return name
        End Function

        ''' <summary>
        ''' Hàm chèn Block tấm ván được xoay.
        ''' </summary>
        Private Sub InsertVanBlock(tr As Transaction,
                                   db As Database,
                                   btrWCS As BlockTableRecord,
                                   insPtLocal As Point3d,
                                   pLen As Double,
                                   visualW As Double,
                                   logicalW As Double,
                                   matLocalToWorld As Matrix3d,
                                   layerName As String,
                                   clr As Integer,
                                   isRect As Boolean,
                                   overlapArea As Double,
                                   tag As String)

            ' Length and width are sorted so that 2440x500 and 500x2440 get the same block name
            ' and the same XData size.
            Dim baseL As Double = Math.Max(pLen, logicalW) ' Chiều dài lớn
            Dim baseW As Double = Math.Min(pLen, logicalW) ' Chiều rộng nhỏ

            ' Tối ưu: Chuẩn hóa giá trị Area về đơn vị Tấm để dễ tính toán đơn giá/Tấm trên bảng dự toán Phụ kiện Ván khuôn.
            Dim areaTam As String = Math.Round(overlapArea / 1000000.0, 3).ToString() ' Chấp nhận 3 số lẻ Tấm/m2

            ' Đặt tên Block động dựa theo kích thước và loại mảnh ván. Chuẩn AutoDim Label AutoCAD đọc Width = baseL
            Dim blkName As String
            If isRect Then
                blkName = String.Format("VK_{0}x{1}", Math.Round(baseL), Math.Round(baseW))
            Else
                ' Tấm kích thước nhỏ Đính kèm Tấm để tiện tính Diện tích & Đơn giá/Tấm
                blkName = String.Format("VK_Meo_{0}x{1}_{2}", Math.Round(baseL), Math.Round(baseW), areaTam)
            End If

            ' The block is drawn centred on its origin with pLen along X. If the name already
            ' exists with another outline, a suffixed name is used instead.
            Dim verifiedBtrId As ObjectId = EnsureVanKhuonBlock(db, tr, blkName, pLen, visualW, clr)

            Dim br As New BlockReference(Point3d.Origin, verifiedBtrId)
            br.TransformBy(Matrix3d.Displacement(insPtLocal.GetAsVector()))
            br.TransformBy(matLocalToWorld)
            br.Layer = layerName
            br.ColorIndex = clr

            ' Lưu XData Tấm vào Block: kích thước nếu là Ván chuẩn, Area nếu là Ván Cắt.
            Dim xdataVD_San As String
            If isRect Then
                xdataVD_San = String.Format("{0}x{1}", Math.Round(baseL), Math.Round(baseW))
            Else
                xdataVD_San = areaTam
            End If
            Dim rb As New ResultBuffer(
                New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "VALLAVAN_VANKHUON"),
                New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), tag),
                New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), If(isRect, "VanChuan", "VanHutMeo")),
                New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), xdataVD_San)
            )

            RegisterAppVKHUON(tr, db)
            br.XData = rb

            btrWCS.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
        End Sub

        ''' <summary>
        ''' Đăng ký AppName "VALLAVAN_VANKHUON" vào Registered Applications Table.
        ''' AppName phải được đăng ký trước khi dùng làm XDATA Application Header (1001).
        ''' </summary>
        Private Sub RegisterAppVKHUON(ByVal tr As Transaction, ByVal db As Database)
            ' The table is opened for write only when the name is missing, and goes back to read
            ' after the add.
            Dim regAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            If Not regAppTable.Has("VALLAVAN_VANKHUON") Then
                regAppTable.UpgradeOpen()
                Dim newAppRecord As New RegAppTableRecord With {.Name = "VALLAVAN_VANKHUON"}
                regAppTable.Add(newAppRecord)
                tr.AddNewlyCreatedDBObject(newAppRecord, True)
                regAppTable.DowngradeOpen() ' Trả lại quyền chỉ đọc cho table
            End If
        End Sub

        ''' <summary>
        ''' Returns the text after the last "=" of the first ASCII XData string that starts with key
        ''' and "=". For example, "B=300" gives "300". Returns "" when nothing matches or XData is
        ''' absent.
        ''' </summary>
        Private Function GetXDataThongTinDam(ByVal ent As Entity, ByVal key As String) As String
            If ent.XData Is Nothing Then Return ""
            Try
                For Each tv In ent.XData
                    If tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                        Dim valStr = tv.Value.ToString()
                        If valStr.StartsWith(key & "=") Then
                            Return valStr.Split("="c).Last()
                        End If
                    End If
                Next
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' An existing layer keeps its current colour. Only a missing layer is created, with the
        ''' given ACI colour.
        ''' </summary>
        Private Sub EnsureLayerVD(layerName As String, colorIndex As Short)
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr = doc.TransactionManager.StartTransaction()
                Dim lt As LayerTable = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                If Not lt.Has(layerName) Then
                    lt.UpgradeOpen()
                    Dim ltr As New LayerTableRecord()
                    ltr.Name = layerName
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, colorIndex)
                    lt.Add(ltr)
                    tr.AddNewlyCreatedDBObject(ltr, True)
                End If
                tr.Commit()
            End Using
        End Sub

    End Module
End Namespace
