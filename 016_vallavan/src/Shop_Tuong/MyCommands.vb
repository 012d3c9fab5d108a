Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Shop_Tuong
Public Class MyCommands
    ''' <summary>
    ''' Set only by ChonPhamViKL and read right after it returns. When ChonPhamViKL returns Nothing,
    ''' True means the user chose the whole drawing and False means stop. The flag is shared state,
    ''' so it is only meaningful between that call and the check that follows.
    ''' </summary>
    Private Shared _layToanBo As Boolean = False

    ''' <summary>Vẽ tường theo các chấm click (lệnh TVE_SXCAD).
    ''' Thông số lấy từ bảng đang chọn trên palette (WallSettings.Current),
    ''' sửa ngay trên bảng là áp dụng cho nét vẽ kế tiếp.
    ''' Mỗi lần "chấm" thêm một đoạn tường; Enter kết thúc, C khép kín.</summary>
    <CommandMethod("TVE_SXCAD")>
    Public Shared Sub TVE_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' This call comes before WallSettings.Current is read below.
        TuongWPF.DongBoNeuMo()

        Dim s As WallSettings = WallSettings.Current
        Dim width As Double = s.WallWidth
        ' The width is checked before any prompt, so no points are collected for an unusable
        ' width.
        If width <= 0 Then
            ed.WriteMessage(vbLf & "Bề dày tường chưa hợp lệ — nhập trên palette rồi chạy lại.")
            Return
        End If
        Dim khepKin As Boolean = False
        Dim diem As Point3dCollection = ChonChuoiDiem(ed, width, s.Justification, khepKin)
        If diem Is Nothing OrElse diem.Count < 2 Then
            ed.WriteMessage(vbLf & "Cần ít nhất 2 điểm để tạo tường.")
            Return
        End If

        Dim tim As New Polyline()
        For i As Integer = 0 To diem.Count - 1
            tim.AddVertexAt(i, New Point2d(diem(i).X, diem(i).Y), 0, 0, 0)
        Next
        ' Closing needs at least 3 points. C is offered from the second point on, so a two-point
        ' chain ended with C stays open.
        If khepKin AndAlso diem.Count >= 3 Then tim.Closed = True

        Dim chuan As Polyline = WallEngine.OffsetToCenter(tim, width, s.Justification)
        ' OffsetToCenter may return the same polyline it was given. The temporary one is disposed
        ' only when a different object came back; otherwise the centerline about to be used would
        ' be disposed.
        If chuan IsNot tim Then tim.Dispose()

        Try
            WallEngine.CreateWall(db, chuan, s.TaoWallData(), s.DrawFill)
            ' The segment count is points minus one, plus one for the closing segment. Four points
            ' closed give 4 segments; open they give 3.
            Dim soDoanTheoLenhHienTai As Integer = diem.Count - 1
            If khepKin AndAlso diem.Count >= 3 Then soDoanTheoLenhHienTai += 1
            ed.WriteMessage(vbLf & $"Đã vẽ tường {s.WallName} dày {width} gồm {soDoanTheoLenhHienTai} đoạn.")
        Catch ex As System.Exception
            ' Only a polyline that never reached the database is disposed here. Once it has an
            ' ObjectId, the database owns it.
            If Not chuan.IsDisposed AndAlso chuan.ObjectId.IsNull Then chuan.Dispose()
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>"Chèn tường" — chấm 2 điểm, vẽ ĐÚNG 1 đoạn tường rồi thoát lệnh.</summary>
    <CommandMethod("TCHEN_SXCAD")>
    Public Shared Sub TCHEN_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        Dim s As WallSettings = WallSettings.Current
        Dim width As Double = s.WallWidth
        If width <= 0 Then
            ed.WriteMessage(vbLf & "Bề dày tường chưa hợp lệ — nhập trên palette rồi chạy lại.")
            Return
        End If

        ' Điểm đầu
        Dim kq1 As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm đầu"))
        If kq1.Status <> PromptStatus.OK Then Return

        Dim diemClick As New Point3dCollection()
        diemClick.Add(kq1.Value)

        ' Điểm cuối — có preview tường
        Dim jig As New WallJig(diemClick, width, s.Justification, "Điểm cuối", False)
        Dim kq2 As PromptResult = ed.Drag(jig)
        If kq2.Status <> PromptStatus.OK Then Return

        ' The end point is taken from the jig, not from the PromptResult.
        Dim diemCuoi As Point3d = jig.DiemHienTai
        Dim tim As New Polyline()
        tim.AddVertexAt(0, New Point2d(kq1.Value.X, kq1.Value.Y), 0, 0, 0)
        tim.AddVertexAt(1, New Point2d(diemCuoi.X, diemCuoi.Y), 0, 0, 0)

        Dim chuan As Polyline = WallEngine.OffsetToCenter(tim, width, s.Justification)
        If chuan IsNot tim Then tim.Dispose()

        Try
            WallEngine.CreateWall(db, chuan, s.TaoWallData(), s.DrawFill)
            ed.WriteMessage(vbLf & "Đã chèn tường dày " & width & ".")
        Catch ex As System.Exception
            ' Same ownership rule as in TVE_SXCAD: dispose only if CreateWall did not add it to
            ' the database.
            If Not chuan.IsDisposed AndAlso chuan.ObjectId.IsNull Then chuan.Dispose()
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>"Chuyển tường" — chuyển line/polyline/arc đã có thành Smart Wall
    ''' theo THÔNG SỐ ĐANG CHỌN trên palette (WallSettings.Current). Đối tượng
    ''' vốn đã là tường thì bỏ qua.</summary>
    <CommandMethod("TCHUYEN_SXCAD")>
    Public Shared Sub TCHUYEN_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        Dim s As WallSettings = WallSettings.Current
        Dim width As Double = s.WallWidth
        If width <= 0 Then
            ed.WriteMessage(vbLf & "Bề dày tường chưa hợp lệ — nhập trên palette rồi chạy lại.")
            Return
        End If

        Dim filter As New SelectionFilter({
            New TypedValue(CInt(DxfCode.Operator), "<OR"),
            New TypedValue(CInt(DxfCode.Start), "LINE"),
            New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"),
            New TypedValue(CInt(DxfCode.Start), "ARC"),
            New TypedValue(CInt(DxfCode.Operator), "OR>")
        })
        Dim opts As New PromptSelectionOptions()
        opts.MessageForAdding = vbLf & "Chọn các Line / Polyline / Arc làm tim tường (chọn nhiều được)"
        Dim ketQua As PromptSelectionResult = ed.GetSelection(opts, filter)
        If ketQua.Status <> PromptStatus.OK Then Return

        ' Lọc ra các đối tượng chưa là wall (bỏ qua đối tượng đã là wall)
        Dim dsTimCanChuyen As New List(Of ObjectId)()
        Dim soBoQua As Integer = 0
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In ketQua.Value.GetObjectIds()
                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                ' Non-entities are dropped without being counted as skipped.
                If ent Is Nothing Then Continue For
                ' XData under s.AppName marks an entity as already being a wall. Such entities are
                ' counted and skipped, never converted a second time.
                If ent.GetXDataForApplication(s.AppName) IsNot Nothing Then
                    soBoQua += 1
                    Continue For
                End If
                dsTimCanChuyen.Add(id)
            Next
            tr.Commit()
        End Using

        If dsTimCanChuyen.Count = 0 Then
            ed.WriteMessage(vbLf & "Không có đối tượng hợp lệ để chuyển" &
                If(soBoQua > 0, $" (đã bỏ qua {soBoQua} đối tượng vốn đã là tường).", "."))
            Return
        End If

        ' Asked once for the whole batch. Enter keeps the default yes, while ESC keeps the
        ' originals.
        Dim xoaGoc As Boolean = HoiCoKhong(ed, "Xóa đối tượng gốc?", True)

        Dim soThanhCong As Integer = 0
        Dim soLoi As Integer = 0
        ' Each object is converted on its own. A null result or an exception counts as an error,
        ' and the loop goes on with the rest; exception messages are not shown.
        For Each timId As ObjectId In dsTimCanChuyen
            Try
                Dim result As ObjectId = WallEngine.ConvertToWall(db, timId, s.TaoWallData(), s.DrawFill, xoaGoc)
                If result.IsNull Then
                    soLoi += 1
                Else
                    soThanhCong += 1
                End If
            Catch ex As System.Exception
                soLoi += 1
            End Try
        Next
        ed.WriteMessage(vbLf & $"Đã chuyển {soThanhCong} tường dày {width}" &
            If(soBoQua > 0, $" — bỏ qua {soBoQua} (đã là tường)", "") &
            If(soLoi > 0, $" — lỗi {soLoi}", "") & ".")
    End Sub

    ''' <summary>Sửa tường: click vào một phần tử của tường (tim, đường norlazo, hatch,
    ''' nét trát, ghi chú tường) — nạp thông số lên palette để chỉnh, bấm
    ''' "Cập nhật tường" trên palette để cập nhật.</summary>
    <CommandMethod("TSUA_SXCAD")>
    Public Shared Sub TSUA_SXCAD()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim kq As PromptEntityResult = ed.GetEntity(ChonTuong("Chọn tường cần sửa (click tim / mép / hatch / nét trát / ghi chú đều được)"))
        If kq.Status <> PromptStatus.OK Then
            If TuongWPF.CurrentInstance IsNot Nothing Then TuongWPF.CurrentInstance.HuyDangSua()
            Return
        End If

        Dim d As WallData = Nothing
        Dim timId As ObjectId = ObjectId.Null
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' A pick on any part of a wall (outline, hatch, plaster line or tag) is mapped back to
            ' its centerline. A null id means the pick is not a wall, and d stays Nothing.
            timId = WallEngine.ResolveCenterlineId(db, tr, kq.ObjectId)
            If Not timId.IsNull Then d = WallEngine.ReadWallData(tr, timId)
            tr.Commit()
        End Using

        If d Is Nothing Then
            ed.WriteMessage(vbLf & "Đối tượng được chọn không phải là tường.")
            Return
        End If

        Try
            ' Mở palette nếu chưa mở, rồi nạp thông số tường cần sửa lên UI
            Global.vallavan.Mat_Bang_Tuong.MyCommands.TUONG_SXCAD()
            Global.vallavan.Mat_Bang_Tuong.MyCommands._ShopTuongWPF.LoadWallToUI(timId, d)
            ed.WriteMessage(vbLf & "Đã nạp thông số tường lên palette — sửa xong bấm 'Cập nhật tường'.")
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Xóa toàn bộ một bức tường — click vào tường (tim, mép, hatch,
    ''' nét trát hoặc ghi chú tường đều được).</summary>
    <CommandMethod("TXOA_SXCAD")>
    Public Shared Sub TXOA_SXCAD()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim kq As PromptEntityResult = ed.GetEntity(ChonTuong("Chọn tường cần xóa"))
        If kq.Status <> PromptStatus.OK Then
            If TuongWPF.CurrentInstance IsNot Nothing Then TuongWPF.CurrentInstance.HuyDangSua()
            Return
        End If

        Try
            WallEngine.DeleteWall(db, kq.ObjectId)
            ' HuyDangSua runs only after DeleteWall succeeds; an exception skips it.
            If TuongWPF.CurrentInstance IsNot Nothing Then TuongWPF.CurrentInstance.HuyDangSua()
            ed.WriteMessage(vbLf & "Đã xóa bức tường.")
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Mở lỗ hở / cửa trên tường: chọn tường, chấm điểm đầu và điểm cuối
    ''' của lỗ, nhập thông số cửa trên hộp thoại. Thông tin cửa lưu vào tường,
    ''' sửa tường thì lỗ tự cắt lại.</summary>
    <CommandMethod("TMOLO_SXCAD")>
    Public Shared Sub TMOLO_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor


        Dim kqTuong As PromptEntityResult = ed.GetEntity(ChonTuong("Chọn tường cần mở lỗ / cửa"))
        If kqTuong.Status <> PromptStatus.OK Then
            Return
        End If

        Dim kqDiemMo As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm bắt đầu lỗ mở"))
        If kqDiemMo.Status <> PromptStatus.OK Then Return

        Dim kqDiemKT As PromptPointResult = ed.GetPoint(
            New PromptPointOptions(vbLf & "Điểm kết thúc lỗ mở") With
            {.UseBasePoint = True, .BasePoint = kqDiemMo.Value})
        If kqDiemKT.Status <> PromptStatus.OK Then Return

        ' === CỬA SỔ HỘP THOẠI ===
        ' Chiều cao bậu (Sill) mặc định 0, chiều cao cửa mặc định 2200.
        Dim dlgCua As New CuaDialog(False) ' False = Mở lỗ mới
        ' The preset width is the distance between the two picks. A new opening is cut from
        ' kqDiemMo and kqDiemKT themselves, since InsertOpening takes no width from the dialog.
        dlgCua.NapGiaTri("D", "D", 0, 2200, kqDiemMo.Value.DistanceTo(kqDiemKT.Value), "")

        If Application.ShowModalWindow(dlgCua) Then
            Try
                Dim res As String = WallEngine.InsertOpening(db, kqTuong.ObjectId,
                                       kqDiemMo.Value, kqDiemKT.Value,
                                       dlgCua.TenCua, dlgCua.CaoBau, dlgCua.CaoCua, dlgCua.LoaiCua, dlgCua.KyHieuCanh)
                ' InsertOpening reports its outcome as a string code. Any code not listed here
                ' gets the generic failure message.
                Select Case res
                    Case "ok"
                        ed.WriteMessage(vbLf & "Đã mở lỗ/cửa — thông tin đã lưu vào tường (sửa tường lỗ tự cắt lại).")
                    Case "notwall"
                        ed.WriteMessage(vbLf & "Đối tượng được chọn không phải là tường.")
                    Case "curved"
                        ed.WriteMessage(vbLf & "Chỉ hỗ trợ mở lỗ trên tường thẳng.")
                    Case "size"
                        ed.WriteMessage(vbLf & "Khoảng cách 2 điểm quá nhỏ, không tạo được lỗ.")
                    Case "overlap"
                        ed.WriteMessage(vbLf & "Vị trí này chồng lấn lỗ/cửa đã có trên tường.")
                    Case Else
                        ed.WriteMessage(vbLf & "Không thực hiện được.")
                End Select
            Catch ex As System.Exception
                NorlazoLoi(ex)
            End Try
        End If
    End Sub
    ''' <summary>Sửa cửa đã mở — click vào má cửa / nhãn cửa (hoặc tường gần cửa)
    ''' để mở lại hộp thoại và sửa thông số cửa/lỗ, hoặc xóa cửa (tường vá liền lại).</summary>
    <CommandMethod("TSUACUA_SXCAD")>
    Public Shared Sub TSUACUA_SXCAD()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor


        Dim kq As PromptEntityResult = ed.GetEntity(ChonTuong("Chọn má cửa / nhãn cửa (hoặc tường, gần cửa cần sửa)"))
        If kq.Status <> PromptStatus.OK Then Return

        Dim timId As ObjectId = ObjectId.Null
        Dim cua As WallOpening = Nothing
        ' The picked point is passed along so that a click on the wall itself can be matched to an
        ' opening. On False, no dialog opens.
        If Not WallEngine.LayCuaTaiDiem(db, kq.ObjectId, kq.PickedPoint, timId, cua) Then
            ed.WriteMessage(vbLf & "Không tìm thấy cửa trên tường này.")
            Return
        End If

        Dim dlg As New CuaDialog(True) ' True = Sửa cửa đã mở sẵn
        dlg.NapGiaTri(cua.Name, cua.LoaiCua, cua.SillHeight, cua.DoorHeight, cua.Width, cua.KyHieuCanh)
        If Application.ShowModalWindow(dlg) Then
            Try
                ' The opening is addressed by cua.Id on wall timId. When XoaCua is set, the
                ' opening is removed instead of updated.
                Dim kq2 As String = WallEngine.CapNhatCua(db, timId, cua.Id, dlg.XoaCua, dlg.TenCua, dlg.LoaiCua, dlg.CaoBau, dlg.CaoCua, dlg.RongCua, dlg.KyHieuCanh)
                Select Case kq2
                    Case "ok"
                        ed.WriteMessage(vbLf & If(dlg.XoaCua, "Đã xóa cửa — tường vá liền lại.", "Đã cập nhật cửa."))
                    Case "overlap"
                        ed.WriteMessage(vbLf & "Bề rộng mới chồng lấn cửa khác — không áp dụng.")
                    Case "size"
                        ed.WriteMessage(vbLf & "Bề rộng không hợp lệ.")
                    Case Else
                        ed.WriteMessage(vbLf & "Không tìm thấy cửa để cập nhật.")
                End Select
            Catch ex As System.Exception
                NorlazoLoi(ex)
            End Try
        End If
    End Sub

    ''' <summary>Dọn giao tường (T / + / L) — dữ liệu tường giữ nguyên, tường vẫn
    ''' sửa / mở cửa / thống kê được; sửa xong chạy lại lệnh được.</summary>
    <CommandMethod("TDONGIAO_SXCAD")>
    Public Shared Sub TDONGIAO_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ed.WriteMessage(vbLf & "Chọn các tường cần dọn giao (T / + / L) — dữ liệu tường giữ " &
            "nguyên, sửa xong chạy lại được.")
        Dim kq As PromptSelectionResult = ed.GetSelection()
        If kq.Status <> PromptStatus.OK Then Return

        ' Every selected id is passed on unfiltered, and DonGiaoTuong reports how many walls it
        ' handled. Zero is shown as no walls found.
        Dim dsTim As New ObjectIdCollection()
        For Each id As ObjectId In kq.Value.GetObjectIds()
            dsTim.Add(id)
        Next
        Try
            Dim n As Integer = WallEngine.DonGiaoTuong(db, dsTim)
            If n > 0 Then
                ed.WriteMessage(vbLf & "Đã dọn giao " & n & " tường — tường vẫn sửa / " &
                    "mở cửa / thống kê bình thường.")
            Else
                ed.WriteMessage(vbLf & "Không tìm thấy tường trong vùng chọn.")
            End If
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Xuất đường norlazo (thao tác MỘT CHIỀU) — tường thành đường norlazo hợp nhất
    ''' (đã trừ lỗ cửa), mất dữ liệu tường: hết sửa / thống kê. Hỏi xác nhận trước
    ''' khi chạy; nên chạy trên bản copy.</summary>
    <CommandMethod("TXUATBAO_SXCAD")>
    Public Shared Sub TXUATBAO_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ed.WriteMessage(vbLf & "CẢNH BÁO: thao tác MỘT CHIỀU — tường sẽ thành đường norlazo " &
            "chết (mất dữ liệu, hết sửa/thống kê). Nên chạy trên bản copy.")
        ' The default here is No, so Enter or ESC leaves the drawing untouched.
        If Not HoiCoKhong(ed, "Tiếp tục xuất đường norlazo?", False) Then Return

        Dim kq As PromptSelectionResult = ed.GetSelection()
        If kq.Status <> PromptStatus.OK Then Return

        Dim dsTim As New ObjectIdCollection()
        For Each id As ObjectId In kq.Value.GetObjectIds()
            dsTim.Add(id)
        Next
        Try
            ' Zero from JoinWalls is reported as no straight walls in the selection.
            Dim n As Integer = WallEngine.JoinWalls(db, dsTim)
            If n > 0 Then
                ed.WriteMessage(vbLf & "Đã xuất " & n & " đoạn đường norlazo hợp nhất (đã trừ lỗ cửa).")
            Else
                ed.WriteMessage(vbLf & "Không tìm thấy tường thẳng trong vùng chọn.")
            End If
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Ghi chú (tag) tường — quét chọn tường, gắn block ghi chú (ATT) đánh
    ''' số tự động theo tên tường; tường giống hệt nhau dùng cùng số.</summary>
    <CommandMethod("TGHICHU_SXCAD")>
    Public Shared Sub TGHICHU_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        ed.WriteMessage(vbLf & "Quét chọn các tường cần ghi chú — đánh số tự động '" &
            WallSettings.Current.WallName & "-1, -2...' (tường giống hệt nhau cùng số).")
        Dim kq As PromptSelectionResult = ed.GetSelection()
        If kq.Status <> PromptStatus.OK Then Return

        Dim dsTim As New ObjectIdCollection()
        For Each id As ObjectId In kq.Value.GetObjectIds()
            dsTim.Add(id)
        Next
        ' Chọn "Không" thì tên đã sửa tay được giữ lại.

        Dim danhLai As Boolean = HoiCoKhong(ed, "Đánh lại tên TẤT CẢ (kể cả tên đã sửa tay)?",
                                            False)
        Try
            Dim soCua As Integer = 0
            Dim n As Integer = WallEngine.GhiChuTatCa(db, dsTim, soCua, danhLai)
            If n > 0 Then
                ed.WriteMessage(vbLf & "Đã ghi chú " & n & " tường (block ATT), đánh số " &
                    soCua & " cửa.")
            Else
                ed.WriteMessage(vbLf & "Không tìm thấy tường trong vùng chọn.")
            End If
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Cập nhật hàng loạt toàn bộ ghi chú tường trên bản vẽ.</summary>
    <CommandMethod("TCAPNHAT_SXCAD")>
    Public Shared Sub TCAPNHAT_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Try
            Dim n As Integer = WallEngine.UpdateAllTags(db)
            ed.WriteMessage(vbLf & "Đã cập nhật " & n & " ghi chú.")
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Xoay hướng ghi chú — chọn trước các block ghi chú bằng chuột rồi chạy
    ''' lệnh; mỗi lần chạy xoay mỗi ghi chú đang chọn một lần. Không chọn gì thì bỏ qua.</summary>
    <CommandMethod("TXOAYGC_SXCAD", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub TXOAYGC_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim kq As PromptSelectionResult = ed.SelectImplied()
        ' An empty or missing pickfirst set ends the command. UsePickSet on the attribute is what
        ' lets SelectImplied see the selection made before the command.
        If kq.Status <> PromptStatus.OK OrElse kq.Value Is Nothing OrElse kq.Value.Count = 0 Then
            ed.WriteMessage(vbLf & "Hãy CHỌN ghi chú (bằng chuột) trước, rồi bấm nút để xoay hướng.")
            Return
        End If

        Dim thanhCong As New List(Of ObjectId)()
        For Each item As SelectedObject In kq.Value
            If item Is Nothing Then Continue For
            Try
                Dim moi As ObjectId = WallEngine.XoayHuongTag(db, item.ObjectId)
                If Not moi.IsNull Then thanhCong.Add(moi)
            Catch ex As System.Exception
                ' A failure on one tag is reported and the remaining tags are still rotated.
                NorlazoLoi(ex)
            End Try
        Next
        If thanhCong.Count = 0 Then
            ed.WriteMessage(vbLf & "Đối tượng đang chọn không có block ghi chú nào.")
            Return
        End If
        ' It is the ids returned by XoayHuongTag that are reselected, not the originals.
        ed.SetImpliedSelection(thanhCong.ToArray())
        ' Chọn lại các tag vừa xoay — gọi lệnh ngay lại là xoay
        ' tiếp mà không cần bấm chọn lại.
        ed.WriteMessage(vbLf & "Đã xoay " & thanhCong.Count &
                        " ghi chú — bấm tiếp để xoay nữa, ESC để kết thúc.")
    End Sub

    ''' <summary>"Thống kê" — quét toàn bộ tường trong bản vẽ và in báo cáo ra dòng
    ''' lệnh (chỉ đọc, không sửa bản vẽ).</summary>
    <CommandMethod("TTHONGKE_SXCAD")>
    Public Shared Sub TTHONGKE_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Try
            ed.WriteMessage(vbLf & WallEngine.ScanWalls(db))
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>"Tạo 3D" (TuongWPF): the selected walls and members become solids
    ''' (Shop3DEngine.Tao3D).</summary>
    <CommandMethod("TS3D_SXCAD")>
    Public Shared Sub TS3D_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim kq As PromptSelectionResult = doc.Editor.GetSelection()
        If kq.Status <> PromptStatus.OK Then Return
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Shop3DEngine.Tao3D(doc.Database, tr, kq.Value.GetObjectIds().ToList())
            tr.Commit()
        End Using
    End Sub

    ''' <summary>"Xóa 3D" (TuongWPF): the solids Shop3DEngine made (LaKhoi3D) are erased.</summary>
    <CommandMethod("TS3DXOA_SXCAD")>
    Public Shared Sub TS3DXOA_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each id In Mat_Bang_Dam.EDs.SelectAll(doc.Editor, 0, "3DSOLID")
                If Shop3DEngine.LaKhoi3D(tr, id) Then tr.GetObject(id, OpenMode.ForWrite).Erase()
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Lập bảng khối lượng tường + cửa thành table AutoCAD.</summary>
    <CommandMethod("TBANGKL_SXCAD")>
    Public Shared Sub TBANGKL_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        Dim dsTim As ObjectIdCollection = ChonPhamViKL(ed)
        ' Nothing together with _layToanBo means the whole drawing, and dsTim is handed to ThuThap
        ' still as Nothing.
        If dsTim Is Nothing AndAlso Not _layToanBo Then Return
        Dim danhLai As Boolean = HoiCoKhong(ed, "Đánh lại tên TẤT CẢ (kể cả tên đã sửa tay)?",
                                            False)

        Try
            Dim tuongs As New List(Of KLTuongDong)()
            Dim cuas As New List(Of KLCuaDong)()
            If BangKhoiLuong.ThuThap(db, dsTim, tuongs, cuas, danhLai) = 0 Then
                ed.WriteMessage(vbLf & "Không tìm thấy tường để lập bảng.")
                Return
            End If
            ' The placement point is asked for only after ThuThap found walls, so an empty result
            ' ends without a prompt.
            Dim dp As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm đặt bảng (góc trên-trái)"))
            If dp.Status <> PromptStatus.OK Then Return
            BangKhoiLuong.TaoBangCad(db, dp.Value, tuongs, cuas)
            ed.WriteMessage(vbLf & "Đã tạo bảng: " & tuongs.Count & " loại tường, " & cuas.Count & " loại cửa. Dùng 'Nối bảng ↔ cấu kiện' để kiểm tra vị trí.")
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub
    ''' <summary>Xuất bảng khối lượng ra file Excel.</summary>
    <CommandMethod("TKLEXCEL_SXCAD")>
    Public Shared Sub TKLEXCEL_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        Dim dsTim As ObjectIdCollection = ChonPhamViKL(ed)
        If dsTim Is Nothing AndAlso Not _layToanBo Then Return
        Dim danhLai As Boolean = HoiCoKhong(ed, "Đánh lại tên TẤT CẢ (kể cả tên đã sửa tay)?",
                                            False)

        Try
            Dim tuongs As New List(Of KLTuongDong)()
            Dim cuas As New List(Of KLCuaDong)()
            If BangKhoiLuong.ThuThap(db, dsTim, tuongs, cuas, danhLai) = 0 Then
                ed.WriteMessage(vbLf & "Không tìm thấy tường để lập bảng.")
                Return
            End If

            Dim tenFile As String = ""
            ' tenFile is filled by XuatExcel. A zero-length path is treated as failure, and
            ' tenFile is then printed as the reason.
            Dim duongDan As String = BangKhoiLuong.XuatExcel(db, tuongs, cuas, tenFile)
            If duongDan.Length > 0 Then
                ed.WriteMessage(vbLf & "Đã xuất Excel: " & duongDan)
            Else
                ed.WriteMessage(vbLf & "Lỗi xuất Excel: " & tenFile)
            End If
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Nối line từ 1 dòng bảng khối lượng đến cấu kiện — click vào ô KÝ
    ''' HIỆU của dòng cần nối trong bảng; lệnh tìm mọi cấu kiện mang ký hiệu đó
    ''' rồi vẽ line nối từ ô ký hiệu đến từng cấu kiện (layer SXC_NOIKL).</summary>
    <CommandMethod("TNOIKL_SXCAD")>
    Public Shared Sub TNOIKL_SXCAD()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim dpt As PromptPointResult = ed.GetPoint(New PromptPointOptions(
            vbLf & "Click vào ô KÝ HIỆU của dòng cần nối trong bảng khối lượng:"))
        If dpt.Status <> PromptStatus.OK Then Return
        Dim diemBam As Point3d = dpt.Value

        Try
            ' Tìm bảng chứa điểm bấm rồi lấy ô ký hiệu của dòng tương ứng.
            Dim kyHieu As String = ""
            Dim diemDauBam As Point3d = diemBam   ' điểm bắt đầu nối (giữa ô ký hiệu)
            Dim timThay As Boolean = False
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                For Each bid As ObjectId In btr
                    Dim tb As Autodesk.AutoCAD.DatabaseServices.Table = TryCast(tr.GetObject(bid, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Table)
                    If tb Is Nothing Then Continue For

                    ' Bỏ qua bảng không chứa điểm bấm.
                    Try
                        ' GeometricExtents can throw for a table; such a table is skipped rather
                        ' than ending the command.
                        Dim exTb As Extents3d = tb.GeometricExtents
                        If diemBam.X < exTb.MinPoint.X OrElse diemBam.X > exTb.MaxPoint.X _
                            OrElse diemBam.Y < exTb.MinPoint.Y OrElse diemBam.Y > exTb.MaxPoint.Y Then Continue For
                    Catch
                        Continue For
                    End Try
                    timThay = True
                    ' Row lookup walks down from the table's top edge, adding row heights until
                    ' the running total reaches the click depth. With rows 10, 8, 8 high and a
                    ' click 15 below the top, the totals are 10 and then 18, so row 1 is hit. A
                    ' click below every row leaves hang at -1 and kyHieu empty.
                    Dim yTb As Double = tb.Position.Y   ' mép trên của bảng
                    Dim yMin As Double = 0
                    Dim hang As Integer = -1

                    For i As Integer = 0 To tb.Rows.Count - 1
                        yMin += tb.Rows(i).Height
                        If (yTb - diemBam.Y) <= yMin Then
                            hang = i
                            Exit For
                        End If
                    Next
                    If hang >= 0 Then
                        Try
                            ' The code is always read from column 1 of the hit row, whichever
                            ' column was clicked.
                            kyHieu = tb.Cells(hang, 1).TextString
                            ' The line starts at the centre of that column-1 cell. With column
                            ' widths 15 and 30 and row 1 ending at a total of 18 with height 8,
                            ' the point is 30 right of the left edge and 14 below the top.
                            diemDauBam = New Point3d(tb.Position.X + tb.Columns(0).Width + tb.Columns(1).Width / 2, yTb - (yMin - tb.Rows(hang).Height / 2), 0)
                        Catch
                            ' bỏ qua
                        End Try
                    End If
                    ' Only the first model-space table whose extents contain the click is
                    ' examined, even when no row matched in it.
                    Exit For
                Next
                tr.Commit()
            End Using
            ' Điểm click không nằm trong bảng khối lượng nào — báo cho người dùng.
            If Not timThay Then
                ed.WriteMessage(vbLf & "Điểm click không nằm trong bảng khối lượng nào.")
                Return
            End If
            If kyHieu Is Nothing OrElse kyHieu.Trim().Length = 0 Then
                ed.WriteMessage(vbLf & "Dòng này không có ký hiệu cấu kiện.")
                Return
            End If

            Dim n As Integer = BangKhoiLuong.NoiLine(db, kyHieu.Trim(), diemDauBam, True, Nothing)
            If n > 0 Then
                ed.WriteMessage(vbLf & $"Đã nối {n} line đến cấu kiện '" & kyHieu.Trim() & "' (layer SXC_NOIKL).")
            Else
                ed.WriteMessage(vbLf & "Không tìm thấy cấu kiện mang ký hiệu '" & kyHieu.Trim() & "'.")
            End If
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub

    ''' <summary>Xóa toàn bộ line nối do lệnh nối tạo (nằm ở SXC_NOIKL).</summary>
    <CommandMethod("TXOANOIKL_SXCAD")>
    Public Shared Sub TXOANOIKL_SXCAD()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Try
            Dim xoa As Integer = 0
            Using doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    For Each id As ObjectId In btr
                        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        ' Every model-space entity on layer SXC_NOIKL is erased, whatever its
                        ' type. Other layouts are not scanned.
                        If ent Is Nothing OrElse ent.Layer <> "SXC_NOIKL" Then Continue For
                        ent.UpgradeOpen()
                        ent.Erase()
                        xoa += 1
                    Next
                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & If(xoa > 0 _
                                     , "Đã xóa " & xoa & " line nối bảng ↔ cấu kiện." _
                                     , "Không có line nối nào (layer SXC_NOIKL) để xóa."))
        Catch ex As System.Exception
            NorlazoLoi(ex)
        End Try
    End Sub
    ' ===================== DIM TUONG =====================

    ''' <summary>Dim tường — click vào tim / mép / hatch / nét trát / block tag
    ''' đều được. Vẽ xong lệnh quay lại hỏi chọn tường tiếp theo;
    ''' bấm Enter / ESC thì thoát.</summary>
    <CommandMethod("TDIMTUONG_SXCAD")>
    Public Shared Sub TDIMTUONG_SXCAD()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        TuongWPF.DongBoNeuMo()

        ' Vòng lặp chạy liên tiếp: vẽ xong quay lại hỏi chọn tường tiếp theo,
        ' Enter/ESC mới thoát.
        Do
            Dim kqEnt As PromptEntityResult =
                ed.GetEntity(ChonTuong("Chọn đoạn tường cần dim (Enter/ESC = thoát)"))
            If kqEnt.Status <> PromptStatus.OK Then Return

            ' A pick that does not resolve to a centerline returns to the wall prompt instead of
            ' ending the loop.
            Dim id As ObjectId = ObjectId.Null
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                id = WallEngine.ResolveCenterlineId(db, tr, kqEnt.ObjectId)
                tr.Commit()
            End Using
            If id.IsNull Then
                ed.WriteMessage(vbLf & "Đối tượng được chọn không phải là tường.")
                Continue Do
            End If

            Try
                Dim loi As String = ""
                Dim info As DimTuong.ThongTinDim = Nothing
                ' ChuanBiDim uses the picked point and fills info, or fills loi with the reason it
                ' cannot dimension.
                If Not DimTuong.ChuanBiDim(db, id, kqEnt.PickedPoint, info, loi) Then
                    ed.WriteMessage(vbLf & "Không dim được: " & loi)
                    Continue Do
                End If

                Dim jig As New DimTuong.DimTuongJig(info)
                Dim kq As PromptResult = ed.Drag(jig)
                ' Cancelling the placement drag skips this wall only; the loop still asks for the
                ' next one.
                If kq.Status <> PromptStatus.OK Then Continue Do
                Dim n As Integer
                Using doc.LockDocument()
                    n = DimTuong.VeDimTheoDiem(db, info, jig.DiemDat)
                End Using
                ed.WriteMessage(vbLf & "Đã vẽ " & n & " dim. Chọn tường tiếp theo hoặc Enter/ESC thoát.")
            Catch ex As System.Exception
                NorlazoLoi(ex)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Returns the picked ids when selection succeeds. Returns Nothing with _layToanBo False on
    ''' ESC. On any other status, such as Enter with nothing picked, it asks a question and sets
    ''' _layToanBo only on a yes.
    ''' </summary>
    Private Shared Function ChonPhamViKL(ed As Editor) As ObjectIdCollection
        ' The flag is reset first so a whole-drawing answer from a previous run never carries
        ' over.
        _layToanBo = False
        ed.WriteMessage(vbLf & "Quét chọn tường lập bảng (Enter = toàn bộ bản vẽ).")
        Dim kq As PromptSelectionResult = ed.GetSelection()
        If kq.Status = PromptStatus.OK Then
            Dim dsTim As New ObjectIdCollection()
            For Each id As ObjectId In kq.Value.GetObjectIds()
                dsTim.Add(id)
            Next
            Return dsTim
        ElseIf kq.Status = PromptStatus.Cancel Then
            ed.WriteMessage(vbLf & "Đã hủy lệnh.")
            Return Nothing
        End If
        If HoiCoKhong(ed, "Không quét chọn — lấy TOÀN BỘ tường trên bản vẽ?", True) Then
            _layToanBo = True
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the message is shown, and nothing is written when no document is active.
    ''' </summary>
    Private Shared Sub NorlazoLoi(ex As System.Exception)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then doc.Editor.WriteMessage(vbLf & "Lỗi sxcad: " & ex.Message)
    End Sub

    Private Shared Function ChonTuong(nhac As String) As PromptEntityOptions
        Dim opt As New PromptEntityOptions(vbLf & nhac)
        opt.SetRejectMessage(vbLf & "Hãy chọn một đối tượng tường (tim, mép, hatch, trát hoặc tag).")
        ' An empty pick is not accepted as a valid answer.
        opt.AllowNone = False
        Return opt
    End Function

    ''' <summary>Chấm chuỗi điểm kiểu polyline: Enter kết thúc; từ điểm thứ 2 có thêm
    ''' tùy chọn C để khép kín. Trả về Nothing nếu người dùng ESC.</summary>
    Private Shared Function ChonChuoiDiem(ed As Editor, width As Double, justification As String,
                                          ByRef khepKin As Boolean) As Point3dCollection
        khepKin = False
        Dim ds As New Point3dCollection()
        Dim ptStart As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Chọn điểm bắt đầu tim tường"))
        If ptStart.Status <> PromptStatus.OK Then Return Nothing

        ds.Add(ptStart.Value)
        While True
            ' Tùy chọn C chỉ mở khi đã có từ 2 điểm
            Dim coC As Boolean = ds.Count >= 2

            Dim nhanC As String = If(coC,
                                     "Chọn điểm tiếp theo [Enter = Kết thúc / C = Khép kín]",
                                     "Chọn điểm tiếp theo [Enter = Kết thúc]")
            ' A new jig is built for each point, and it receives the growing point list for the
            ' preview.
            Dim jig As New WallJig(ds, width, justification, nhanC, coC)
            Dim kq As PromptResult = ed.Drag(jig)
            ' TuKhoa is checked before the status, so C ends the chain as closed whatever status
            ' Drag reports. Any other keyword falls to the Keyword case and ends the chain open.
            If jig.TuKhoa = "C" Then
                khepKin = True
                Exit While
            End If
            Select Case kq.Status
                Case PromptStatus.OK
                    ds.Add(jig.DiemHienTai)
                Case PromptStatus.None, PromptStatus.Keyword
                    Exit While
                Case Else
                    ' Cancel or error discards every point picked so far, and the caller then
                    ' reports that fewer than 2 points were given.
                    Return Nothing
            End Select
        End While
        Return ds
    End Function

    ''' <summary>Hỏi Co/Khong trên dòng lệnh, dùng chung trong nhiều lệnh. Phím Enter = mặc định.</summary>
    Private Shared Function HoiCoKhong(ed As Editor, nhac As String, macDinhCo As Boolean) As Boolean
        Dim po As New PromptKeywordOptions(vbLf & nhac)
        po.Keywords.Add("Co")
        po.Keywords.Add("Khong")
        po.Keywords.Default = If(macDinhCo, "Co", "Khong")
        po.AllowNone = True
        Dim kq As PromptResult = ed.GetKeywords(po)
        ' Only the keyword Co counts as yes.
        If kq.Status = PromptStatus.OK Then Return (kq.StringResult = "Co")
        If kq.Status = PromptStatus.None Then Return macDinhCo ' Enter
        ' ESC gives False even when macDinhCo is True. In ChonPhamViKL this means an ESC at the
        ' follow-up question never selects the whole drawing.
        Return False ' ESC = Không
    End Function
End Class
End Namespace
