' Defines the AutoCAD commands behind the structural-component tab of a palette, compiled only
' when the BanQuyenShop symbol is defined. The commands draw new components, turn selected
' geometry into components, edit, delete, count, annotate, hide and show them, and cut or patch
' openings in column blocks. Most commands read their settings through LayPalette, make their
' drawing changes under LockDocument in one transaction committed at the end, and attach data with
' CauKienEngine.GanData followed by CauKienEngine.ApDungThe. Wall geometry and openings come from
' WallEngine, and beam outlines from DamEngine. To cut an opening in a column, TachDinhNghiaRieng
' first gives the reference its own definition, DucLoVach then cuts it and NhanTenLo labels it,
' while VaLoVach undoes a cut before an edit or removal.
#If BanQuyenShop Then
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
''' <summary>
''' All members are Shared, so the commands keep no state between runs. What carries across calls is
''' the palette instance, the component data stored on entities and the wall data read from centre
''' lines.
''' </summary>
Public Class CauKienCommands

    '==========================================================================
    '   CÁC LỆNH CỦA TAB CẤU KIỆN TRÊN PALETTE
    '==========================================================================

    ' --- VẼ: biết loại cấu kiện (đã chọn trên palette) -----------------------
    ' COT/VACH  : click chèn block (mỗi điểm 1 cái, hỏi điểm tới Enter kết thúc)
    ' TUONG_KHAC: tường thu hồi / tường cong
    ' DAM       : kéo polyline dầm/giằng, lanh tô theo 2 điểm mép cửa
    ' SAN_DAY   : pline kín cho HATCH sàn
    ' PHU_M2    : pline kín cho gạch lót m2
    <CommandMethod("CKVE_VALLAVAN")>
    Public Shared Sub CKVE_VALLAVAN()
        ' Every later step runs only when this check returns True; otherwise the command ends
        ' before touching the drawing.
        If Not BanQuyenShop.CoBanQuyenShop() Then Return

        ' MdiActiveDocument is Nothing when no drawing is active, and then there is nothing to
        ' work on.
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor

        Dim data As CauKienData = Nothing
        Dim laCot As String = "", tenLayer As String = "" : Dim mau As Short = 4
        ' LayPalette fills data, the kind string laCot, the layer name and the colour index, and
        ' prints a hint when it fails. The branches below test laCot in a fixed order: COT,
        ' TUONG_KHAC, DAM with Loai GT, DAM with LaDM True, any other DAM as a lintel, then an
        ' outline for every remaining kind. Each branch ends with Return, so only one of them
        ' runs.
        If Not LayPalette(ed, data, laCot, tenLayer, mau) Then Return

        ' --- CỘT: chèn block -----------------------------------------------
        If laCot = "COT" Then
            ' Diện tích + chu vi theo kích thước rộng × dày trên palette — tag
            ' cột sẽ lấy dữ liệu từ đây.
            data.DienTich = Math.Max(1, data.RongX) * Math.Max(1, data.Day)
            ' Math.Max raises a zero or negative palette size to 1, matching the size ChenBlockCot
            ' builds the block with. Example: RongX 300 and Day 0 give DienTich 300 × 1 = 300 and
            ' ChuVi 2 × (300 + 1) = 602. The same data object is attached to every column inserted
            ' by this loop.
            data.ChuVi = 2 * (Math.Max(1, data.RongX) + Math.Max(1, data.Day))
            Dim dem As Integer = 0
            ' Each pass asks for one insertion point. AllowNone lets Enter return
            ' PromptStatus.None, and any status other than OK, Esc included, ends the loop. Every
            ' column gets its own lock and transaction, so a failure at one point is reported, the
            ' loop carries on, and columns inserted earlier stay committed.
            Do
                Dim pr As New PromptPointOptions(vbLf & "Điểm chèn '" & data.Ten & "' (" & CInt(data.RongX) & "×" & CInt(data.Day) & ") — Enter kết thúc")
                pr.AllowNone = True
                Dim p As PromptPointResult = ed.GetPoint(pr)
                If p.Status <> PromptStatus.OK Then Exit Do
                Try
                    Using doc.LockDocument()
                        Using tr = db.TransactionManager.StartTransaction()
                            ' ChenBlockCot finds or builds the size-named definition and also
                            ' appends the reference to model space. That gives br an ObjectId
                            ' before GanData, ApDungThe and DatGhiChuCot use it.
                            Dim br = ChenBlockCot(db, tr, p.Value, data)
                            CauKienEngine.GanData(db, tr, br, data)
                            CauKienEngine.ApDungThe(db, tr, br, tenLayer, mau, data.Ten)
                            ' cột vẽ bằng block: ghi chú tự sinh ngay tại điểm chèn
                            CauKienEngine.DatGhiChuCot(db, tr, br.ObjectId, data)
                            tr.Commit()
                        End Using
                    End Using
                    ' dem grows only after a successful Commit. An exception skips this line and
                    ' goes to the Catch, so the final count leaves out failed inserts.
                    dem += 1
                Catch ex As System.Exception
                    ed.WriteMessage(vbLf & "Lỗi chèn: " & ex.Message)
                End Try
            Loop
            ed.WriteMessage(vbLf & "Đã chèn " & dem & " cột/trụ/vách '" & data.Ten & "'.")
            Return
        End If
        ' --- TƯỜNG KHÁC: tường thu hồi / tường cong, võ dầm tự sinh ----------
        If laCot = "TUONG_KHAC" Then
            ' Thickness and height must both be positive before any point is picked, because the
            ' centre offset and the stored heights are taken from them.
            If data.Day <= 0 OrElse data.Cao <= 0 Then
                ed.WriteMessage(vbLf & "Nhập CHIỀU DÀY và CHIỀU CAO trên palette trước.") : Return
            End If
            ' canLeDM stays "Tim" when no palette instance is open. Otherwise the palette's
            ' alignment choice is passed to WallEngine.OffsetToCenter for every picked segment.
            Dim canLeDM As String = "Tim"
            If CauKienWPF.CurrentInstance IsNot Nothing Then canLeDM = CauKienWPF.CurrentInstance.CanLeDam()
            ' Mỗi đối tượng: pline + cao chân/đỉnh (dữ liệu đối tượng).
            ' Loại Thu hồi → chân1 → đỉnh → chân2, hoặc gõ [2Diem] để vẽ
            ' 1 đoạn nghiêng đơn H1→H2.
            Dim danhSach As New List(Of Object())() ' (pline, caoChan, cao)
            ' Loai "TH", in any case, selects the foot–apex–foot sequence. Every other Loai under
            ' this kind draws a three-point arc instead.
            Dim laTH As Boolean = String.Equals(data.Loai, "TH", StringComparison.OrdinalIgnoreCase)
            If laTH Then
                Dim rC1 = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm CHÂN thứ 1 (cao chân = " & CInt(data.CaoChan) & ")"))
                If rC1.Status <> PromptStatus.OK Then Return
                Dim ptd As New PromptPointOptions(vbLf & "Điểm ĐỈNH (cao đỉnh = " & CInt(data.Cao) & ") hoặc [2Diem = vẽ 1 đoạn H1→H2]")
                ' The 2Diem keyword lets the apex prompt end the sequence early. The base point
                ' draws a rubber band from the first foot.
                ptd.Keywords.Add("2Diem") : ptd.UseBasePoint = True : ptd.BasePoint = rC1.Value
                Dim rd = ed.GetPoint(ptd)
                ' The keyword returns no point, so the segment end is asked for separately. The
                ' single segment then stores CaoChan as its first height and Cao as its second.
                If rd.Status = PromptStatus.Keyword Then
                    ' đoạn nghiêng đơn H1→H2: đỉnh H2, chân H1
                    Dim ptc2 As New PromptPointOptions(vbLf & "Điểm CUỐI đoạn (cao H2 = " & CInt(data.Cao) & ")")
                    ptc2.UseBasePoint = True : ptc2.BasePoint = rC1.Value
                    Dim rC2 = ed.GetPoint(ptc2)
                    If rC2.Status <> PromptStatus.OK Then Return
                    Dim p1 As New Polyline()
                    p1.AddVertexAt(0, New Point2d(rC1.Value.X, rC1.Value.Y), 0, 0, 0)
                    p1.AddVertexAt(1, New Point2d(rC2.Value.X, rC2.Value.Y), 0, 0, 0)
                    danhSach.Add(New Object() {p1, data.CaoChan, data.Cao})
                ElseIf rd.Status = PromptStatus.OK Then
                    ' đoạn 1: chân1 → đỉnh
                    Dim ptc2 As New PromptPointOptions(vbLf & "Điểm CHÂN thứ 2 (cao chân = " & CInt(data.CaoChan) & ")")
                    ptc2.UseBasePoint = True : ptc2.BasePoint = rd.Value
                    Dim rC2 = ed.GetPoint(ptc2)
                    If rC2.Status <> PromptStatus.OK Then Return
                    Dim p1 As New Polyline()
                    p1.AddVertexAt(0, New Point2d(rC1.Value.X, rC1.Value.Y), 0, 0, 0)
                    p1.AddVertexAt(1, New Point2d(rd.Value.X, rd.Value.Y), 0, 0, 0)
                    danhSach.Add(New Object() {p1, data.CaoChan, data.Cao})
                    ' đoạn 2: đỉnh → chân2 (cao đầu = đỉnh, cao cuối = chân)
                    Dim p2 As New Polyline()
                    p2.AddVertexAt(0, New Point2d(rd.Value.X, rd.Value.Y), 0, 0, 0)
                    p2.AddVertexAt(1, New Point2d(rC2.Value.X, rC2.Value.Y), 0, 0, 0)
                    danhSach.Add(New Object() {p2, data.Cao, data.CaoChan})
                Else
                    ' Esc or any other status ends without drawing. Nothing has been added yet,
                    ' because all geometry waits in danhSach until the transaction below.
                    Return ' Esc
                End If
            Else
                ' The curved wall is set by a start point, a point on the arc and an end point.
                ' Each prompt rubber-bands from the previous point, and any non-OK answer ends the
                ' command.
                Dim rS = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm ĐẦU cung tường cong"))
                If rS.Status <> PromptStatus.OK Then Return
                Dim ptE As New PromptPointOptions(vbLf & "Điểm TRÊN CUNG (điểm giữa)")
                ptE.UseBasePoint = True : ptE.BasePoint = rS.Value
                Dim rE = ed.GetPoint(ptE)
                If rE.Status <> PromptStatus.OK Then Return
                Dim ptC As New PromptPointOptions(vbLf & "Điểm CUỐI cung")
                ptC.UseBasePoint = True : ptC.BasePoint = rE.Value
                Dim rC = ed.GetPoint(ptC)
                If rC.Status <> PromptStatus.OK Then Return
                ' cung qua 3 điểm → pline 2 đỉnh có bulge
                Dim bulge = BulgeQua3Diem(rS.Value, rE.Value, rC.Value)
                Dim pl As New Polyline()
                pl.AddVertexAt(0, New Point2d(rS.Value.X, rS.Value.Y), bulge, 0, 0)
                pl.AddVertexAt(1, New Point2d(rC.Value.X, rC.Value.Y), 0, 0, 0)
                ' The curved wall is stored with CaoChan 0.0; only TH segments keep a foot height
                ' in the loop below.
                danhSach.Add(New Object() {pl, 0.0, data.Cao})
            End If
            ' All segments go into one transaction. An exception on any of them leaves the Using
            ' without Commit, so none of them is kept, and the Catch only reports the message.
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        For Each cap In danhSach
                            Dim raw = DirectCast(cap(0), Polyline)
                            ' When OffsetToCenter hands back a different polyline, the raw one was
                            ' never added to the database, so it is disposed here. When it hands
                            ' back the same object, that object is the one appended and must not
                            ' be disposed.
                            Dim pl = WallEngine.OffsetToCenter(raw, data.Day, canLeDM)
                            If Not ReferenceEquals(pl, raw) Then raw.Dispose()
                            btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                            ' A fresh CauKienData is built for each segment so each can carry its
                            ' own heights. Only the listed fields are copied from the palette, and
                            ' CaoChan is forced to 0 for curved walls.
                            Dim dt As New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                                .Day = data.Day, .CaoChan = If(laTH, CDbl(cap(1)), 0), .Cao = CDbl(cap(2)),
                                .TratMode = data.TratMode, .TratDay = data.TratDay, .TratCao = data.TratCao}
                            CauKienEngine.GanData(db, tr, pl, dt)
                            CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, dt.Ten)
                            ' VeVoDam receives pl.ObjectId, which exists only after AppendEntity,
                            ' so it runs after the polyline is in model space and has its data.
                            DamEngine.VeVoDam(db, tr, pl.ObjectId, dt)
                        Next
                        tr.Commit()
                    End Using
                End Using
                ' The summary counts danhSach entries, so an apex sequence reports 2 segments and
                ' the 2Diem option reports 1.
                ed.WriteMessage(vbLf & "Đã vẽ " &
                    If(laTH, "tường thu hồi (" & danhSach.Count & " đoạn, đỉnh " & CInt(data.Cao) & ", chân " & CInt(data.CaoChan) & ")", "tường cong") &
                    " '" & data.Ten & "'.")
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi vẽ tường cong/thu hồi: " & ex.Message)
            End Try
            Return
        End If

        ' --- GIẰNG: kéo polyline; bề rộng giằng lấy theo tường bên dưới (không
        '     thấy tường thì hỏi). ---------------------------------------------
        If laCot = "DAM" AndAlso String.Equals(data.Loai, "GT", StringComparison.OrdinalIgnoreCase) Then
            ' dsG collects the picked points in order. khepG records whether the user typed C to
            ' close the run.
            Dim dsG As New List(Of Point3d)() : Dim khepG As Boolean = False
            Dim pG = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm bắt đầu giằng '" & data.Ten & "'"))
            If pG.Status <> PromptStatus.OK Then Return
            dsG.Add(pG.Value)
            Do
                ' The close option appears only once dsG holds three points, the least a closed
                ' run can have.
                Dim nhacG = If(dsG.Count >= 3, "Điểm tiếp theo [Enter = Kết thúc / C = Khép kín]",
                                           "Điểm tiếp theo (Enter = Kết thúc)")
                ' A new jig is built on every pass because the prompt text and the close option
                ' depend on the current count. The jig holds dsG itself and draws its rubber band
                ' from the last point.
                Dim jigG As New CkVeJig(dsG, nhacG, dsG.Count >= 3)
                Dim kqG = ed.Drag(jigG)
                ' Drag returns OK only for a picked point. Enter and the C keyword both end the
                ' drag with a non-OK status, so the jig's KhepKin and KetThuc flags tell them
                ' apart. Any other ending, such as Esc, leaves both flags False and returns with
                ' nothing drawn.
                If kqG.Status = PromptStatus.OK Then
                    dsG.Add(jigG.DiemMoi)
                ElseIf jigG.KhepKin Then
                    khepG = True : Exit Do
                ElseIf jigG.KetThuc Then
                    Exit Do
                Else
                    Return ' ESC
                End If
            Loop
            ' A tie needs at least one segment; a single point stops the command here.
            If dsG.Count < 2 Then ed.WriteMessage(vbLf & "Cần ít nhất 2 điểm.") : Return
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        Dim pl As New Polyline()
                        For j = 0 To dsG.Count - 1
                            pl.AddVertexAt(j, New Point2d(dsG(j).X, dsG(j).Y), 0, 0, 0)
                        Next
                        ' Closed is set only when C was typed, and C is offered only from three
                        ' points onward.
                        pl.Closed = khepG
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                        ' bề rộng giằng: đo tường dưới điểm giữa giằng
                        Dim rongG As Double = DoDayTuongTai(db, tr, pl.GetPointAtDist(pl.Length / 2))
                        If rongG <= 0 Then
                            Dim ipD As New PromptDoubleOptions(vbLf & "Không thấy tường — nhập RỘNG giằng (mm):")
                            ipD.AllowNegative = False : ipD.AllowZero = False
                            Dim ipR = ed.GetDouble(ipD)
                            ' The prompt refuses zero and negative values. On Esc or any other
                            ' non-OK status the width falls back to 220.
                            rongG = If(ipR.Status = PromptStatus.OK, ipR.Value, 220)
                        End If
                        ' The stored data copies only Ten, Loai, Cao and CaoDo from the palette,
                        ' and takes Day from the measured or typed width.
                        Dim dtG = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                            .Cao = data.Cao, .Day = rongG, .CaoDo = data.CaoDo}
                        CauKienEngine.GanData(db, tr, pl, dtG)
                        CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, dtG.Ten)
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã vẽ giằng '" & data.Ten & "'.")
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi vẽ giằng: " & ex.Message)
            End Try
            Return
        End If

        ' --- DẦM: kéo polyline theo căn lề đang chọn, võ dầm theo rộng/cao ----
        If laCot = "DAM" AndAlso LaDM(data) Then
            If data.Day <= 0 OrElse data.Cao <= 0 Then
                ed.WriteMessage(vbLf & "Nhập RỘNG dầm và CAO dầm trên palette trước.") : Return
            End If
            Dim canLeDM As String = "Tim"
            If CauKienWPF.CurrentInstance IsNot Nothing Then canLeDM = CauKienWPF.CurrentInstance.CanLeDam()
            ' ds and khep play the same roles as dsG and khepG in the tie branch, with the same
            ' three-point rule for closing.
            Dim ds As New List(Of Point3d)() : Dim khep As Boolean = False
            Dim p0 = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm bắt đầu dầm '" & data.Ten & "' (căn lề: " & canLeDM & ")"))
            If p0.Status <> PromptStatus.OK Then Return
            ds.Add(p0.Value)
            Do
                Dim nhac = If(ds.Count >= 3, "Điểm tiếp theo [Enter = Kết thúc / C = Khép kín]",
                                         "Điểm tiếp theo (Enter = Kết thúc)")
                Dim jig As New CkVeJig(ds, nhac, ds.Count >= 3)
                ' Statuses are handled as in the tie loop: OK adds the point, C closes, Enter
                ' ends, and anything else returns with nothing drawn.
                Dim kq = ed.Drag(jig)
                If kq.Status = PromptStatus.OK Then
                    ds.Add(jig.DiemMoi)
                ElseIf jig.KhepKin Then
                    khep = True : Exit Do
                ElseIf jig.KetThuc Then
                    Exit Do
                Else
                    Return ' ESC
                End If
            Loop
            If ds.Count < 2 Then ed.WriteMessage(vbLf & "Cần ít nhất 2 điểm.") : Return
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        ' pline vẽ theo căn lề đang chọn — dời về đường TIM dầm
                        Dim raw As New Polyline()
                        For j = 0 To ds.Count - 1
                            raw.AddVertexAt(j, New Point2d(ds(j).X, ds(j).Y), 0, 0, 0)
                        Next
                        raw.Closed = khep
                        ' The polyline is built where the user picked and is then shifted by
                        ' OffsetToCenter according to the alignment and the beam width Day. The
                        ' stored geometry is therefore the offset result, not the picked line.
                        Dim pl = WallEngine.OffsetToCenter(raw, data.Day, canLeDM)
                        If Not ReferenceEquals(pl, raw) Then raw.Dispose()
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                        ' CaoDo is the current FloorTopElev minus the beam height. With
                        ' FloorTopElev 3300 and Cao 400 it is 2900, the same number the message
                        ' prints after the size.
                        Dim dt = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                            .Cao = data.Cao, .Day = data.Day, .CaoSan = data.CaoSan,
                            .TruSan = data.TruSan, .CaoDo = WallSettings.Current.FloorTopElev - data.Cao}
                        CauKienEngine.GanData(db, tr, pl, dt)
                        CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, dt.Ten)
                        ' tự võ dầm và lan can theo dữ liệu mới
                        DamEngine.VeLaiVoDamVaLanCan(db, tr, pl.ObjectId, dt)
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã vẽ dầm '" & data.Ten & "' (" &
                    CInt(data.Day) & "×" & CInt(data.Cao) & ", đáy = " &
                    CInt(WallSettings.Current.FloorTopElev - data.Cao) & ").")
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi vẽ dầm: " & ex.Message)
            End Try
            Return
        End If

        ' --- LT: lanh tô — chọn 2 điểm mép cửa trên tường -------------------
        If laCot = "DAM" Then
            Dim ptA = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm mép cửa thứ 1 (trên tường)"))
            If ptA.Status <> PromptStatus.OK Then Return
            Dim ptB As New PromptPointOptions(vbLf & "Điểm mép cửa thứ 2")
            ptB.UseBasePoint = True : ptB.BasePoint = ptA.Value
            Dim ptBResult = ed.GetPoint(ptB)
            If ptBResult.Status <> PromptStatus.OK Then Return

            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Model space is opened only for reading here; TaoLanhTo opens it for
                        ' write when it appends the lintel.
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

                        ' tìm tường (pline tim có dữ liệu tường) gần cả 2 điểm nhất
                        Dim timTuong As Polyline = Nothing
                        Dim wd As WallData = Nothing
                        Dim khoangC As Double = Double.MaxValue
                        ' The wall chosen is the one whose centre line lies within half its width
                        ' plus 50 of both picked points and has the smallest sum of the two
                        ' distances. Example: for a wall 200 wide the limit is 150, so distances
                        ' 40 and 60 (sum 100) beat another wall at 70 and 60 (sum 130).
                        For Each eid As ObjectId In btr
                            Dim pl2 As Polyline = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
                            If pl2 Is Nothing Then Continue For
                            Dim w2 = WallEngine.ReadWallData(tr, eid)
                            If w2 Is Nothing Then Continue For
                            ' GetClosestPointTo can throw on some polylines; such a wall is
                            ' skipped instead of ending the command.
                            Try
                                Dim da = pl2.GetClosestPointTo(ptA.Value, False).DistanceTo(ptA.Value)
                                Dim db2 = pl2.GetClosestPointTo(ptBResult.Value, False).DistanceTo(ptBResult.Value)
                                If da <= w2.Width / 2 + 50 AndAlso db2 <= w2.Width / 2 + 50 AndAlso da + db2 < khoangC Then
                                    khoangC = da + db2 : timTuong = pl2 : wd = w2
                                End If
                            Catch
                            End Try
                        Next
                        ' Returning here leaves the transaction uncommitted. Nothing has been
                        ' written yet, so the drawing is unchanged.
                        If timTuong Is Nothing Then
                            ed.WriteMessage(vbLf & "2 điểm phải nằm trên một bức tường (module Shop Tường).")
                            Return
                        End If
                        ' Both clicks are projected onto the centre line and turned into distances
                        ' from its start. They are then swapped if needed so that s1 ≤ s2,
                        ' whichever side was clicked first.
                        Dim s1 = timTuong.GetDistAtPoint(timTuong.GetClosestPointTo(ptA.Value, False))
                        Dim s2 = timTuong.GetDistAtPoint(timTuong.GetClosestPointTo(ptBResult.Value, False))
                        If s2 < s1 Then
                            Dim st = s1
                            s1 = s2 : s2 = st
                        End If

                        ' Đối chiếu với cửa/lỗ trên tường. Có thì dùng cao ĐÁY + rộng
                        ' lỗ; KHÔNG có thì hỏi cao độ đáy lanh tô.
                        data.CaoDo = 0 : data.RongX = s2 - s1 : data.IdCua = ""
                        Dim mo = False
                        For Each op As WallOpening In wd.Openings
                            ' An opening matches when its span overlaps [s1, s2] with 1 unit of
                            ' slack on each side, and the first match wins. Example: s1 1000 and
                            ' s2 1900 against an opening at DistAlong 1100 with Width 800 gives
                            ' 1100 < 1901 and 1900 > 999, so CaoDo becomes SillHeight + DoorHeight
                            ' and RongX becomes 800.
                            If op.DistAlong < s2 + 1 AndAlso op.DistAlong + op.Width > s1 - 1 Then
                                data.CaoDo = op.SillHeight + op.DoorHeight : data.RongX = op.Width
                                data.IdCua = op.IdHieuLuc() : mo = True : Exit For
                            End If
                        Next
                        ' Without a matching opening the bottom elevation must be typed. Negative
                        ' values are refused, zero is accepted, and Esc returns without
                        ' committing.
                        If Not mo Then
                            Dim ipD As New PromptDoubleOptions(vbLf & "Không thấy cửa — nhập CAO ĐỘ ĐÁY lanh tô (mm):")
                            ipD.AllowNegative = False
                            Dim ipR = ed.GetDouble(ipD)
                            If ipR.Status <> PromptStatus.OK Then Return
                            data.CaoDo = ipR.Value
                        End If

                        ' TaoLanhTo extends the span by Ngam on each side and clips it to the wall
                        ' length. When it returns False no message is printed, but the transaction
                        ' is still committed.
                        If TaoLanhTo(db, tr, timTuong, wd.Width, s1, s2, data, tenLayer, mau) Then
                            ed.WriteMessage(vbLf & "Đã vẽ lanh tô '" & data.Ten & "' (dài = rộng lỗ + 2×" & CInt(data.Ngam) & ").")
                        End If
                        tr.Commit()
                    End Using
                End Using
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi vẽ lanh tô: " & ex.Message)
            End Try
            Return
        End If

        ' --- Các loại còn lại: kéo polyline (sàn/phủ m2/lỗ trụ khép kín) -----
        Dim khopKin As Boolean = (laCot = "SAN_DAY" OrElse laCot = "PHU_M2" OrElse laCot = "LO_TRU")

        ' SAN_DAY, PHU_M2 and LO_TRU always become closed outlines (khopKin). Other kinds stay
        ' open unless the user types C.
        Dim ds2 As New List(Of Point3d)() : Dim khep2 As Boolean = False
        Dim pBatDau = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm bắt đầu cấu kiện '" & data.Ten & "'"))
        If pBatDau.Status <> PromptStatus.OK Then Return
        ds2.Add(pBatDau.Value)
        Do
            ' Here the close option appears from two points onward, one point earlier than for
            ' beams and ties.
            Dim bep = If(ds2.Count >= 2, "Điểm tiếp theo [Enter = Kết thúc / C = Khép kín]",
                                     "Điểm tiếp theo [Enter = Kết thúc]")
            Dim jb As New CkVeJig(ds2, bep, ds2.Count >= 2)
            Dim kq2 = ed.Drag(jb)
            If kq2.Status = PromptStatus.OK Then
                ds2.Add(jb.DiemMoi)
            ElseIf jb.KhepKin Then
                khep2 = True : Exit Do
            ElseIf jb.KetThuc Then
                Exit Do
            Else
                Return
            End If
        Loop
        ' An open outline needs 2 points and a closed one needs 3. Example: a SAN_DAY outline
        ' ended after 2 points stops with the three-point message.
        If ds2.Count < 2 OrElse ((khopKin OrElse khep2) AndAlso ds2.Count < 3) Then
            ed.WriteMessage(vbLf & If(khopKin, "Cần ít nhất 3 điểm cho vùng kín.", "Cần ít nhất 2 điểm.")) : Return
        End If

        Try
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim pl As New Polyline()
                    For j = 0 To ds2.Count - 1
                        pl.AddVertexAt(j, New Point2d(ds2(j).X, ds2(j).Y), 0, 0, 0)
                    Next
                    ' The outline is closed when its kind requires it or the user typed C. In
                    ' either case the count check above guarantees at least three vertices.
                    pl.Closed = (khopKin OrElse khep2)

                    Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)

                    ' Unlike the beam and wall branches, the palette's data object is attached as
                    ' it is, without a copy.
                    CauKienEngine.GanData(db, tr, pl, data)
                    CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, data.Ten)

                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & "Đã vẽ cấu kiện '" & data.Ten & "' — thông tin đã lưu trong đối tượng.")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi vẽ cấu kiện: " & ex.Message)
        End Try
    End Sub

    ' --- CHUYỂN: biến đối tượng có sẵn thành cấu kiện ------------------------
    <CommandMethod("CKCHUYEN_VALLAVAN")>
    Public Shared Sub CKCHUYEN_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return

        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor

        Dim data As CauKienData = Nothing
        Dim laCot As String = "", tenLayer As String = "" : Dim mau As Short = 4
        ' The palette is read as in the drawing command, and the branches below test laCot in the
        ' same order. Each branch works on the whole selection and ends with Return.
        If Not LayPalette(ed, data, laCot, tenLayer, mau) Then Return

        ' sàn/phủ m2/lỗ trụ: chỉ nhận pline KÍN
        Dim khopKin As Boolean = (laCot = "SAN_DAY" OrElse laCot = "PHU_M2" OrElse laCot = "LO_TRU")
        ed.WriteMessage(vbLf & "Quét chọn pline/line cần chuyển thành '" & data.Ten & "':")
        ' Any status other than OK ends the command without changing anything.
        Dim res = ed.GetSelection()
        If res.Status <> PromptStatus.OK Then Return

        ' nd counts converted objects and loai counts skipped ones; both feed the closing message
        ' of whichever branch runs.
        Dim nd As Integer = 0 : Dim loai As Integer = 0
        ' giằng: mỗi đường chọn thành 1 giằng, bề rộng đo theo tường bên dưới;
        ' không thấy tường thì hỏi 1 lần rộng dùng chung
        If laCot = "DAM" AndAlso String.Equals(data.Loai, "GT", StringComparison.OrdinalIgnoreCase) Then
            Try
                ' rongGCu caches the width typed for the first selected curve that has no wall
                ' under it, so the user is asked at most once per run. It stays 0 until then.
                Dim rongGCu As Double = 0
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        For Each sid In res.Value.GetObjectIds()
                            Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Entity)
                            Dim crv = TryCast(ent, Curve)
                            ' Only finite curves are accepted. Ray and Xline are Curve types too
                            ' but are skipped, as is anything that is not a Curve.
                            If crv Is Nothing OrElse TypeOf ent Is Ray OrElse TypeOf ent Is Xline Then
                                loai += 1 : Continue For
                            End If
                            ' bề rộng giằng: đo tường dưới điểm giữa giằng
                            Dim pGiua As Point3d
                            Try
                                ' The midpoint is taken at half the distance to EndParam. A curve
                                ' that cannot answer this is counted as skipped instead of
                                ' stopping the batch.
                                pGiua = crv.GetPointAtDist(crv.GetDistanceAtParameter(crv.EndParam) / 2)
                            Catch
                                loai += 1 : Continue For
                            End Try
                            Dim rong As Double = DoDayTuongTai(db, tr, pGiua)
                            If rong <= 0 Then
                                ' Esc or any other non-OK answer sets the cached width to 220.
                                ' That value also counts as an answer, so later curves reuse it
                                ' without asking again.
                                If rongGCu <= 0 Then
                                    Dim ipD As New PromptDoubleOptions(vbLf & "Không thấy tường — nhập RỘNG giằng dùng chung (mm):")
                                    ipD.AllowNegative = False : ipD.AllowZero = False
                                    Dim ipR = ed.GetDouble(ipD)
                                    rongGCu = If(ipR.Status = PromptStatus.OK, ipR.Value, 220)
                                End If
                                rong = rongGCu
                            End If
                            Dim dtG = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                                .Cao = data.Cao, .Day = rong, .CaoDo = data.CaoDo}
                            ' The selected object keeps its geometry. It was opened for write so
                            ' that GanData and ApDungThe can change it in place.
                            CauKienEngine.GanData(db, tr, ent, dtG)
                            CauKienEngine.ApDungThe(db, tr, ent, tenLayer, mau, dtG.Ten)
                            nd += 1
                        Next
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã chuyển " & nd & " đối tượng thành giằng '" & data.Ten & "'." &
                    If(loai > 0, " Bỏ qua " & loai & ".", ""))
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi chuyển giằng: " & ex.Message)
            End Try
            Return
        End If

        ' tường cong/thu hồi: mỗi arc/line/pline chọn → 1 tường; căn lề Tim với
        ' pline thì giữ nguyên đối tượng gốc, còn lại tạo pline mới và xóa gốc
        If laCot = "TUONG_KHAC" Then
            ' Each selected arc, line or polyline becomes one wall; any other type only raises the
            ' skip count.
            If data.Day <= 0 OrElse data.Cao <= 0 Then
                ed.WriteMessage(vbLf & "Nhập CHIỀU DÀY và CHIỀU CAO trên palette trước.") : Return
            End If
            Dim canLeDM As String = "Tim"
            If CauKienWPF.CurrentInstance IsNot Nothing Then canLeDM = CauKienWPF.CurrentInstance.CanLeDam()
            Dim laTH As Boolean = String.Equals(data.Loai, "TH", StringComparison.OrdinalIgnoreCase)
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        For Each sid In res.Value.GetObjectIds()
                            Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Entity)
                            ' mỗi arc/line/pline → 1 đối tượng tường
                            Dim pl As Polyline = Nothing
                            ' The source is turned into a polyline: a polyline is cloned, a line
                            ' becomes two vertices, and an arc becomes two vertices with a bulge
                            ' computed by BulgeQua3Diem from its start, its mid-length point and
                            ' its end.
                            Dim srcPl = TryCast(ent, Polyline)
                            Dim srcLn = TryCast(ent, Line)
                            Dim srcAr = TryCast(ent, Arc)
                            If srcPl IsNot Nothing Then
                                pl = DirectCast(srcPl.Clone(), Polyline)
                            ElseIf srcLn IsNot Nothing Then
                                pl = New Polyline()
                                pl.AddVertexAt(0, New Point2d(srcLn.StartPoint.X, srcLn.StartPoint.Y), 0, 0, 0)
                                pl.AddVertexAt(1, New Point2d(srcLn.EndPoint.X, srcLn.EndPoint.Y), 0, 0, 0)
                            ElseIf srcAr IsNot Nothing Then
                                ' arc → pline 2 đỉnh, bulge tính qua 3 điểm đầu → giữa → cuối
                                Dim diemGiua As Point3d = srcAr.GetPointAtDist(srcAr.Length / 2)
                                Dim bng As Double = BulgeQua3Diem(srcAr.StartPoint, diemGiua, srcAr.EndPoint)
                                pl = New Polyline()
                                pl.AddVertexAt(0, New Point2d(srcAr.StartPoint.X, srcAr.StartPoint.Y), bng, 0, 0)
                                pl.AddVertexAt(1, New Point2d(srcAr.EndPoint.X, srcAr.EndPoint.Y), 0, 0, 0)
                            Else
                                loai += 1 : Continue For
                            End If
                            ' The offset works on the new polyline, so the source stays untouched
                            ' until the branch below decides whether to keep or erase it.
                            Dim plN = WallEngine.OffsetToCenter(pl, data.Day, canLeDM) : If Not ReferenceEquals(plN, pl) Then pl.Dispose()
                            Dim dt = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai, .Cao = data.Cao,
                                .Day = data.Day, .CaoChan = If(laTH, data.CaoChan, 0.0),
                                .TratMode = data.TratMode, .TratDay = data.TratDay, .TratCao = data.TratCao}
                            ' Tim (mặc định) + pline: giữ nguyên đối tượng gốc
                            If canLeDM = "Tim" AndAlso TypeOf ent Is Polyline Then
                                ' plN is not used in this case and never entered the database, so
                                ' it is disposed. When OffsetToCenter handed back the clone
                                ' itself, this disposes that clone.
                                plN.Dispose()
                                CauKienEngine.GanData(db, tr, ent, dt)
                                CauKienEngine.ApDungThe(db, tr, ent, tenLayer, mau, dt.Ten)
                                DamEngine.VeVoDam(db, tr, ent.ObjectId, dt)
                            Else
                                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                btr.AppendEntity(plN) : tr.AddNewlyCreatedDBObject(plN, True)
                                CauKienEngine.GanData(db, tr, plN, dt)
                                CauKienEngine.ApDungThe(db, tr, plN, tenLayer, mau, dt.Ten)
                                DamEngine.VeVoDam(db, tr, plN.ObjectId, dt)
                                ' The source is erased only after its replacement has its data and
                                ' VeVoDam has run. An exception anywhere in the batch rolls back
                                ' every conversion, this erase included.
                                ent.Erase()
                            End If
                            nd += 1
                        Next
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã chuyển " & nd & " đối tượng thành " &
                    If(laTH, "tường thu hồi", "tường cong") & " '" & data.Ten & "'." &
                    If(loai > 0, " Bỏ qua " & loai & " (không phải arc/line/pline).", ""))
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi chuyển tường cong/thu hồi: " & ex.Message)
            End Try
            Return
        End If

        ' dầm: quét chọn pline/line/arc rồi chuyển thành dầm (chọn NHIỀU đối
        ' tượng cùng lúc được)
        If laCot = "DAM" AndAlso LaDM(data) Then
            ' Several lines, polylines and arcs can be converted in one run; every other type only
            ' raises the skip count.
            If data.Day <= 0 OrElse data.Cao <= 0 Then
                ed.WriteMessage(vbLf & "Nhập RỘNG dầm và CAO dầm trên palette trước.") : Return
            End If
            Dim canLeDM As String = "Tim"
            If CauKienWPF.CurrentInstance IsNot Nothing Then canLeDM = CauKienWPF.CurrentInstance.CanLeDam()
            ' hoiXoa is asked once for the whole batch, and only when the alignment is not Tim.
            ' The default is Co, and Enter or Esc also count as deleting; only an explicit Khong
            ' keeps the sources.
            Dim hoiXoa As Boolean = False
            If canLeDM <> "Tim" Then
                Dim kk As New PromptKeywordOptions(vbLf & "Căn lề " & canLeDM & " — tạo tim mới. Xóa đối tượng gốc?")
                kk.Keywords.Add("Co") : kk.Keywords.Add("Khong")
                kk.Keywords.Default = "Co" : kk.AllowNone = True
                Dim kr = ed.GetKeywords(kk)
                hoiXoa = (kr.Status <> PromptStatus.OK OrElse kr.StringResult <> "Khong")
            End If
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        ' The bottom elevation is computed once from FloorTopElev and the palette
                        ' height and is shared by every converted beam.
                        Dim caoDay As Double = WallSettings.Current.FloorTopElev - data.Cao
                        For Each sid In res.Value.GetObjectIds()
                            Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Entity)
                            Dim srcPl = TryCast(ent, Polyline)
                            Dim srcLn = TryCast(ent, Line)
                            Dim srcAr = TryCast(ent, Arc)
                            If srcPl Is Nothing AndAlso srcLn Is Nothing AndAlso srcAr Is Nothing Then loai += 1 : Continue For
                            Dim raw As Polyline
                            If srcPl IsNot Nothing Then
                                raw = DirectCast(srcPl.Clone(), Polyline)
                            ElseIf srcAr IsNot Nothing Then
                                ' arc → polyline 2 đỉnh + bulge
                                Dim sweep = srcAr.EndAngle - srcAr.StartAngle
                                ' The bulge is tan(sweep / 4), where sweep is the
                                ' counter-clockwise angle from StartAngle to EndAngle raised into
                                ' (0, 2π]. Example: StartAngle 3π/2 and EndAngle π/2 give −π,
                                ' raised to π, so the bulge is tan(π/4) = 1, a half circle.
                                If sweep <= 0 Then sweep += 2 * Math.PI
                                raw = New Polyline()
                                raw.AddVertexAt(0, New Point2d(srcAr.StartPoint.X, srcAr.StartPoint.Y),
                                                Math.Tan(sweep / 4), 0, 0)
                                raw.AddVertexAt(1, New Point2d(srcAr.EndPoint.X, srcAr.EndPoint.Y), 0, 0, 0)
                            Else
                                ' line → polyline 2 đỉnh
                                raw = New Polyline()
                                raw.AddVertexAt(0, New Point2d(srcLn.StartPoint.X, srcLn.StartPoint.Y), 0, 0, 0)
                                raw.AddVertexAt(1, New Point2d(srcLn.EndPoint.X, srcLn.EndPoint.Y), 0, 0, 0)
                            End If
                            Dim pl = WallEngine.OffsetToCenter(raw, data.Day, canLeDM)
                            If Not ReferenceEquals(pl, raw) Then raw.Dispose()
                            Dim dt = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                                .Cao = data.Cao, .Day = data.Day, .CaoSan = data.CaoSan,
                                .TruSan = data.TruSan, .CaoDo = caoDay}
                            ' A polyline under the default alignment keeps its identity. The
                            ' unused offset result is disposed and the data goes onto the source.
                            If canLeDM = "Tim" AndAlso TypeOf ent Is Polyline Then
                                pl.Dispose()
                                CauKienEngine.GanData(db, tr, ent, dt)
                                CauKienEngine.ApDungThe(db, tr, ent, tenLayer, mau, dt.Ten)
                                DamEngine.VeLaiVoDamVaLanCan(db, tr, ent.ObjectId, dt)
                            Else
                                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                                CauKienEngine.GanData(db, tr, pl, dt)
                                CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, dt.Ten)
                                ' Under an alignment other than Tim, the source is erased only
                                ' when hoiXoa is True. Under Tim only lines and arcs reach this
                                ' branch, and they are always replaced by the new polyline.
                                If canLeDM <> "Tim" AndAlso hoiXoa Then
                                    ent.Erase()
                                ElseIf canLeDM = "Tim" Then
                                    ent.Erase() ' line/arc ở tim: thay bằng pline mới
                                End If
                                ' The beam outline is redrawn for the new polyline after the
                                ' source decision, as the last step for this object.
                                DamEngine.VeLaiVoDamVaLanCan(db, tr, pl.ObjectId, dt)
                            End If
                            nd += 1
                        Next
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã chuyển " & nd & " đối tượng thành dầm '" & data.Ten & "'." &
                    If(loai > 0, " Bỏ qua " & loai & " (không phải line/pline/arc).", ""))
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi chuyển dầm: " & ex.Message)
            End Try
            Return
        End If

        ' lanh tô: quét chọn tường (tim/mép/cửa) → sinh lanh tô cho mọi cửa
        ' trên tường chưa có lanh tô
        If laCot = "DAM" Then
            ' Three scans of model space build the lookup state before anything is generated: the
            ' door ids that already carry a lintel, the wall each such lintel sits on, and new ids
            ' for openings copied onto other walls.
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        ' Id cửa đã có lanh tô
                        Dim daCo As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                        ' daCo gathers every non-empty IdCua found on component data in model
                        ' space, compared without case. An opening whose effective id is in it is
                        ' skipped below.
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                        For Each eid As ObjectId In btr
                            Dim dl = CauKienEngine.DocData(tr, eid)
                            If dl IsNot Nothing AndAlso dl.IdCua IsNot Nothing AndAlso dl.IdCua.Length > 0 Then daCo.Add(dl.IdCua)
                        Next
                        ' Id cửa → tường đang mang lanh tô của cửa đó
                        Dim tuongCuaLT As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
                        ' For each linked lintel, its midpoint is tested against every wall centre
                        ' line, using half the wall width plus 50 as the limit, and the first wall
                        ' found is recorded. The first lintel met for an id wins.
                        For Each eid As ObjectId In btr
                            Dim dl = CauKienEngine.DocData(tr, eid)
                            If dl Is Nothing OrElse dl.IdCua Is Nothing OrElse dl.IdCua.Length = 0 Then Continue For
                            If tuongCuaLT.ContainsKey(dl.IdCua) Then Continue For
                            Dim plLT = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
                            ' Lintels shorter than 1 are skipped.
                            If plLT Is Nothing OrElse plLT.Length < 1 Then Continue For
                            Dim giua As Point3d = plLT.GetPointAtDist(plLT.Length / 2)
                            For Each wid As ObjectId In btr
                                Dim plW = TryCast(tr.GetObject(wid, OpenMode.ForRead), Polyline)
                                If plW Is Nothing Then Continue For
                                Dim wdW = WallEngine.ReadWallData(tr, wid)
                                If wdW Is Nothing Then Continue For
                                Try
                                    If plW.GetClosestPointTo(giua, False).DistanceTo(giua) <= wdW.Width / 2 + 50 Then
                                        tuongCuaLT(dl.IdCua) = wid
                                        Exit For
                                    End If
                                Catch
                                End Try
                            Next
                        Next
                        ' copy mặt bằng: cửa trên tường khác trùng Id → cấp Id mới
                        Dim soTrung As Integer = 0
                        ' An opening whose id is already tied to another wall gets a new id, while
                        ' an id seen for the first time is tied to the current wall. So the wall
                        ' already recorded for an id keeps it, and later copies are renamed.
                        ' GhiLaiWallData writes a wall back only when one of its ids changed.
                        For Each wid As ObjectId In btr
                            Dim plW = TryCast(tr.GetObject(wid, OpenMode.ForRead), Polyline)
                            If plW Is Nothing Then Continue For
                            Dim wdW = WallEngine.ReadWallData(tr, wid)
                            If wdW Is Nothing Then Continue For
                            Dim doiId As Boolean = False
                            For Each op As WallOpening In wdW.Openings
                                If op.Id Is Nothing OrElse op.Id.Length = 0 Then Continue For
                                Dim idCu As ObjectId = ObjectId.Null
                                If tuongCuaLT.TryGetValue(op.Id, idCu) Then
                                    If idCu <> wid Then
                                        ' Format N gives 32 hex digits without dashes, and the
                                        ' first 8 become the new id.
                                        op.Id = Guid.NewGuid().ToString("N").Substring(0, 8)
                                        doiId = True
                                        soTrung += 1
                                    End If
                                Else
                                    tuongCuaLT(op.Id) = wid
                                End If
                            Next
                            If doiId Then WallEngine.GhiLaiWallData(tr, wid, wdW)
                        Next
                        If soTrung > 0 Then ed.WriteMessage(vbLf & "Phát hiện " & soTrung & " cửa TRÙNG Id (copy mặt bằng) — đã cấp Id mới.")
                        Dim soTuong As Integer = 0, soCua As Integer = 0, soDaCo As Integer = 0
                        ' daXet holds centre lines already handled, so picking a wall's centre
                        ' line, edges and doors together processes that wall once.
                        Dim daXet As New HashSet(Of ObjectId)()
                        For Each sid In res.Value.GetObjectIds()
                            ' ResolveCenterlineId maps the picked centre line, edge or door to its
                            ' wall centre line; Null means the object belongs to no wall.
                            Dim idTim As ObjectId = WallEngine.ResolveCenterlineId(db, tr, sid)
                            If idTim.IsNull OrElse Not daXet.Add(idTim) Then Continue For
                            Dim timTuong = TryCast(tr.GetObject(idTim, OpenMode.ForRead), Polyline)
                            Dim wd As WallData = WallEngine.ReadWallData(tr, idTim)
                            If timTuong Is Nothing OrElse wd Is Nothing Then Continue For
                            ' A picked edge or door must have the centre of its extents within the
                            ' wall width plus 5000 of the centre line. If reading the extents
                            ' throws, the check is skipped and the wall is kept.
                            If sid <> idTim Then
                                ' đối tượng chọn (mép/cửa) phải ở gần tim tường
                                Try
                                    Dim entChon = TryCast(tr.GetObject(sid, OpenMode.ForRead), Entity)
                                    If entChon IsNot Nothing Then
                                        Dim box As Extents3d = entChon.GeometricExtents
                                        Dim tam As New Point3d((box.MinPoint.X + box.MaxPoint.X) / 2, (box.MinPoint.Y + box.MaxPoint.Y) / 2, 0)
                                        If timTuong.GetClosestPointTo(tam, False).DistanceTo(tam) > wd.Width + 5000 Then Continue For
                                    End If
                                Catch
                                End Try
                            End If
                            soTuong += 1
                            ' Every opening counts toward soCua, and one already in daCo counts
                            ' toward soDaCo. Otherwise the palette data is filled from the
                            ' opening, and TaoLanhTo spans DistAlong to DistAlong + Width, plus
                            ' Ngam on each side. A success adds the id to daCo, so the same id is
                            ' not generated twice in one run.
                            For Each op As WallOpening In wd.Openings
                                soCua += 1
                                If daCo.Contains(op.IdHieuLuc()) Then
                                    soDaCo += 1
                                Else
                                    data.CaoDo = op.SillHeight + op.DoorHeight
                                    data.RongX = op.Width
                                    data.IdCua = op.IdHieuLuc()
                                    If TaoLanhTo(db, tr, timTuong, wd.Width, op.DistAlong, op.DistAlong + op.Width, data, tenLayer, mau) Then
                                        daCo.Add(op.IdHieuLuc())
                                        nd += 1
                                    End If
                                End If
                            Next
                        Next
                        ' The commit comes before the messages. The message used is the first that
                        ' applies: no wall, walls without openings, only existing lintels,
                        ' otherwise the summary.
                        tr.Commit()
                        If soTuong = 0 Then
                            ed.WriteMessage(vbLf & "Không nhận ra TƯỜNG nào trong vùng chọn — hãy quét chọn cả bức tường (tim/mép/cửa đều được), đối tượng phải thuộc module Shop Tường.")
                        ElseIf soCua = 0 Then
                            ed.WriteMessage(vbLf & "Đã nhận " & soTuong & " tường nhưng KHÔNG có cửa/lỗ nào trên đó (cửa phải mở bằng lệnh Mở lỗ / cửa của Shop Tường).")
                        ElseIf nd = 0 AndAlso soDaCo > 0 Then
                            ed.WriteMessage(vbLf & "Cả " & soDaCo & "/" & soCua & " cửa ĐÃ CÓ lanh tô nên bỏ qua — lanh tô cũ là pline nằm TRÙNG TIM TƯỜNG tại vị trí cửa (click 'Chọn sửa' vào đó sẽ thấy). Muốn sinh lại: xóa lanh tô cũ bằng 'Xóa cấu kiện' rồi chạy lại.")
                        Else
                            ed.WriteMessage(vbLf & "Đã sinh " & nd & "/" & soCua & " lanh tô trên " & soTuong & " tường" &
                                If(soDaCo > 0, " (" & soDaCo & " cửa đã có lanh tô — bỏ qua)", "") & ".")
                        End If
                    End Using
                End Using
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi sinh lanh tô: " & ex.Message)
            End Try
            Return
        End If

        ' cột/vách: quét chọn pline kín — pline nằm trong pline kín khác là lỗ
        ' vành; mỗi cột (pline ngoài cùng) gom thành BLOCK riêng kèm các lỗ
        If laCot = "COT" Then
            ' Each root outline and the polylines nested in it become one new block, hatched solid
            ' with the holes left out.
            Try
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        Dim cots As New List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)()
                        For Each sid In res.Value.GetObjectIds()
                            ' Only closed polylines are used. They are opened for write because
                            ' BlockHoaCot erases them once they are copied into the block.
                            Dim plo = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Polyline)
                            If plo IsNot Nothing AndAlso plo.Closed Then
                                cots.Add(plo)
                            Else
                                loai += 1 ' bỏ qua đối tượng không phải pline kín
                            End If
                        Next

                        ' tìm cha — pline norlazo ngoài có diện tích nhỏ nhất
                        Dim chaCua(Math.Max(0, cots.Count - 1)) As Integer
                        ' chaCua(i) is the index of the smallest-area polyline whose extents
                        ' strictly enclose those of polyline i, or −1 when there is none. The
                        ' array bound is at least 0, so an empty selection still gets an array.
                        ' Example: with nested boxes of 1000×1000, 600×600 and 200×200, the 200
                        ' box's parent is the 600 box, the 600 box's parent is the 1000 box, and
                        ' the 1000 box gets −1. Only bounding boxes are compared.
                        For ic = 0 To cots.Count - 1
                            chaCua(ic) = -1
                            Dim box As Extents3d = cots(ic).GeometricExtents
                            Dim nhoNhat As Double = Double.MaxValue
                            For jc = 0 To cots.Count - 1
                                If jc = ic Then Continue For
                                Dim cha As Extents3d = cots(jc).GeometricExtents
                                If box.MinPoint.X > cha.MinPoint.X AndAlso box.MinPoint.Y > cha.MinPoint.Y AndAlso
                                   box.MaxPoint.X < cha.MaxPoint.X AndAlso box.MaxPoint.Y < cha.MaxPoint.Y Then
                                    Dim dtCha As Double = Math.Abs(cots(jc).Area)
                                    If dtCha < nhoNhat Then nhoNhat = dtCha : chaCua(ic) = jc
                                End If
                            Next
                        Next
                        ' mỗi cột chính (không có cha) thành BLOCK riêng, pline con
                        ' đưa vào cùng block làm lỗ; HATCH đặc có trừ lỗ
                        For ic = 0 To cots.Count - 1
                            ' Only roots become blocks, each collecting the polylines whose parent
                            ' is that root. In the nested example, the 200 box's parent is itself
                            ' a child, so the 200 box joins no block and stays in the drawing as
                            ' it was.
                            If chaCua(ic) >= 0 Then Continue For ' con, đi theo cha
                            Dim nhomCon As New List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)()
                            Dim dtCon As Double = 0 : Dim chuVCon As Double = 0
                            For ic2 = 0 To cots.Count - 1
                                If chaCua(ic2) = ic Then
                                    nhomCon.Add(cots(ic2)) : dtCon += Math.Abs(cots(ic2).Area)
                                    chuVCon += cots(ic2).Length
                                End If
                            Next
                            ' diện tích vành = đặc − lỗ; chu vi gồm cả chu vi lỗ
                            Dim box As Extents3d = cots(ic).GeometricExtents
                            ' RongX and Day come from the root's bounding box, so an outline that
                            ' is not an upright rectangle records the size of its box.
                            Dim dataC = New CauKienData With {.Ten = data.Ten, .Loai = data.Loai,
                                .Cao = data.Cao, .RongX = box.MaxPoint.X - box.MinPoint.X,
                                .Day = box.MaxPoint.Y - box.MinPoint.Y,
                                .TratMode = data.TratMode, .TratDay = data.TratDay, .TratCao = data.TratCao}
                            ' Example: a 600×600 outline (area 360000, length 2400) with one
                            ' 200×200 hole (area 40000, length 800) stores DienTich 320000 and
                            ' ChuVi 3200.
                            dataC.DienTich = Math.Abs(cots(ic).Area) - dtCon
                            dataC.ChuVi = cots(ic).Length + chuVCon
                            Dim d0 = dataC
                            ' pline giữ nguyên vị trí người dùng vẽ (không căn lề)
                            Dim br = BlockHoaCot(db, tr, cots(ic), nhomCon)
                            If br Is Nothing Then loai += 1 : Continue For
                            CauKienEngine.GanData(db, tr, br, d0)
                            CauKienEngine.ApDungThe(db, tr, br, tenLayer, mau, d0.Ten)
                            CauKienEngine.DatGhiChuCot(db, tr, br.ObjectId, d0)
                            nd += 1
                        Next
                        tr.Commit()
                    End Using
                End Using
                ed.WriteMessage(vbLf & "Đã chuyển " & nd & " cột/vách (pline nằm trong pline khác = lỗ vành)." & If(loai > 0, " Bỏ qua " & loai & " đối tượng không phải pline kín.", ""))
            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi chuyển đổi: " & ex.Message)
            End Try
            Return
        End If

        ' các loại còn lại: gán dữ liệu cấu kiện cho từng đường được chọn
        Try
            ' For the remaining kinds, each accepted curve gets the component data in place and
            ' keeps its own geometry.
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    For Each sid In res.Value.GetObjectIds()
                        Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Entity)
                        Dim plc = TryCast(ent, Curve)
                        If plc Is Nothing OrElse TypeOf ent Is Ray OrElse TypeOf ent Is Xline Then
                            loai += 1 : Continue For
                        End If
                        ' SAN_DAY, PHU_M2 and LO_TRU need a closed outline, so an open curve is
                        ' skipped for them.
                        If khopKin AndAlso Not plc.Closed Then loai += 1 : Continue For
                        If laCot = "COT" Then
                            Dim plg = TryCast(ent, Polyline)
                            If plg Is Nothing OrElse Not plg.Closed Then loai += 1 : Continue For
                            Dim box As Extents3d = plg.GeometricExtents
                            Dim dt As New CauKienData With {.Ten = data.Ten, .Loai = data.Loai, .Cao = data.Cao,
                                .RongX = box.MaxPoint.X - box.MinPoint.X, .Day = box.MaxPoint.Y - box.MinPoint.Y,
                                .TratMode = data.TratMode, .TratDay = data.TratDay, .TratCao = data.TratCao}
                            dt.DienTich = Math.Abs(plg.Area) : dt.ChuVi = plg.Length
                            Dim br = BlockHoaCot(db, tr, plg, Nothing)
                            If br Is Nothing Then loai += 1 : Continue For
                            CauKienEngine.GanData(db, tr, br, dt)
                            CauKienEngine.ApDungThe(db, tr, br, tenLayer, mau, dt.Ten)
                        Else
                            ' The same palette data object is attached to every accepted curve.
                            CauKienEngine.GanData(db, tr, ent, data)
                            CauKienEngine.ApDungThe(db, tr, ent, tenLayer, mau, data.Ten)
                        End If
                        nd += 1
                    Next
                tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & "Đã chuyển " & nd & " đối tượng thành cấu kiện '" & data.Ten & "'." &
                If(loai > 0, " Bỏ qua " & loai & " đối tượng không hợp lệ" & If(khopKin, " (loại này cần pline KÍN).", "."), ""))
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi chuyển đổi: " & ex.Message)
        End Try
    End Sub

    ' --- SỬA: nạp lại dữ liệu lên palette đang mở ----------------------------
    <CommandMethod("CKSUA_VALLAVAN")>
    Public Shared Sub CKSUA_VALLAVAN()

        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor

        ' A single pick, which may land on the component itself or on something attached to it,
        ' such as a tag or hatch.
        Dim res = ed.GetEntity(New PromptEntityOptions(vbLf & "Chọn cấu kiện cần sửa"))
        If res.Status <> PromptStatus.OK Then
            ' On cancel, HuyDangSuaCK is called on the palette when one is open.
            If CauKienWPF.CurrentInstance IsNot Nothing Then CauKienWPF.CurrentInstance.HuyDangSuaCK()
            Return
        End If

        Dim data As CauKienData = Nothing : Dim layer As String = "" : Dim targetId As ObjectId = res.ObjectId
        ' This transaction only reads, so it runs without LockDocument and is committed at once.
        Using tr = db.TransactionManager.StartTransaction()
            data = CauKienEngine.DocData(tr, targetId)
            If data Is Nothing Then
                ' click nhầm tag/hatch — tự tìm cấu kiện chủ qua handle
                Dim objId As ObjectId = CauKienEngine.LanVeCauKien(db, tr, targetId)
                If Not objId.IsNull Then targetId = objId : data = CauKienEngine.DocData(tr, targetId)
            End If
            If data IsNot Nothing Then
                Dim objCK = TryCast(tr.GetObject(targetId, OpenMode.ForRead), Entity)
                ' The layer is read from the resolved component rather than from the tag or hatch
                ' that was picked.
                If objCK IsNot Nothing Then layer = objCK.Layer
            End If
            tr.Commit()
        End Using
        If data Is Nothing Then
            ed.WriteMessage(vbLf & "Đối tượng được chọn không phải cấu kiện (chưa gán dữ liệu).") : Return
        End If

        Try
            ' mở tab CẤU KIỆN rồi nạp dữ liệu vào tab này
            Global.vallavan.Mat_Bang_Tuong.MyCommands.MoTabCauKien()
            ' The tab is opened before CurrentInstance is checked, and LoadCauKienToUI receives
            ' the resolved component id rather than the picked id.
            If CauKienWPF.CurrentInstance IsNot Nothing Then CauKienWPF.CurrentInstance.LoadCauKienToUI(targetId, data, layer)
            ed.WriteMessage(vbLf & "Đã nạp cấu kiện lên palette — sửa xong bấm '✔ Cập nhật'.")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi: " & ex.Message)
        End Try
    End Sub

    ' --- XÓA ------------------------------------------------------------------
    <CommandMethod("CKXOA_VALLAVAN")>
    Public Shared Sub CKXOA_VALLAVAN()

        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor

        Dim res = ed.GetEntity(New PromptEntityOptions(vbLf & "Chọn cấu kiện cần xóa"))
        If res.Status <> PromptStatus.OK Then Return
        Try
            Dim xoaDuoc As Boolean = False
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    ' chọn nhầm tag/hatch cũng tìm được cấu kiện (qua handle)
                    Dim targetId As ObjectId = res.ObjectId
                    ' The pick is resolved as in the edit command: a picked tag or hatch leads
                    ' back to its owning component.
                    Dim data = CauKienEngine.DocData(tr, targetId)
                    If data Is Nothing Then
                        Dim objId As ObjectId = CauKienEngine.LanVeCauKien(db, tr, targetId)
                        If Not objId.IsNull Then targetId = objId : data = CauKienEngine.DocData(tr, targetId)
                    End If
                    If data IsNot Nothing Then
                        ' dầm: thu thập các dầm giao (nếu có) để võ lại SAU khi xóa
                        Dim vanhList As New List(Of Object())()
                        ' For beams, neighbours are gathered with DamLanCan while the beam still
                        ' exists, and its outline is removed. After the beam is erased, each
                        ' neighbour is redrawn with VeVoDam. The order is therefore collect,
                        ' remove, erase, redraw.
                        If DamEngine.LaDamDM(data) Then
                            Dim plDam = TryCast(tr.GetObject(targetId, OpenMode.ForRead), Polyline)
                            If plDam IsNot Nothing Then vanhList = DamEngine.DamLanCan(db, tr, targetId, plDam, data.Day)
                            DamEngine.XoaVoDam(db, tr, targetId)
                        End If
                        ' The kind's TinhChat decides the extra cleanup: column notes for COT and
                        ' the drawn outline for TUONG_KHAC. An unknown Loai gets no cleanup and is
                        ' only erased.
                        Dim ltC As LoaiCauKien = LoaiCauKienStore.FindBySymbol(data.Loai)
                        If ltC IsNot Nothing AndAlso ltC.TinhChat = "COT" Then CauKienEngine.XoaGhiChuCot(db, tr, targetId)
                        If ltC IsNot Nothing AndAlso ltC.TinhChat = "TUONG_KHAC" Then DamEngine.XoaVoDam(db, tr, targetId)
                        DirectCast(tr.GetObject(targetId, OpenMode.ForWrite), Entity).Erase()
                        For Each vp In vanhList
                            DamEngine.VeVoDam(db, tr, DirectCast(vp(0), ObjectId), DirectCast(vp(1), CauKienData))
                        Next
                        xoaDuoc = True
                    End If
                    tr.Commit()
                End Using
            End Using
            ' HuyDangSuaCK is called only when a component was actually erased.
            If xoaDuoc Then
                If CauKienWPF.CurrentInstance IsNot Nothing Then CauKienWPF.CurrentInstance.HuyDangSuaCK()
                ed.WriteMessage(vbLf & "Đã xóa cấu kiện.")
            Else
                ed.WriteMessage(vbLf & "Đối tượng được chọn không phải cấu kiện.")
            End If
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi xóa: " & ex.Message)
        End Try
    End Sub

    ' --- THỐNG KÊ: đếm/cộng theo loại + tên ----------------------------------
    ' quét chọn để thống kê 1 phần; bấm thẳng Enter = toàn bộ bản vẽ
    <CommandMethod("CKTHONGKE_VALLAVAN")>
    Public Shared Sub CKTHONGKE_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        ed.WriteMessage(vbLf & "Quét chọn cấu kiện cần thống kê (Enter = toàn bộ bản vẽ, ESC = hủy).")
        Dim idc As ObjectIdCollection = Nothing
        Dim res = ed.GetSelection()
        ' Esc ends the command. An empty Enter gives a status other than OK or Cancel, so idc
        ' stays Nothing; the prompt describes that case as the whole drawing.
        If res.Status = PromptStatus.Cancel Then Return
        If res.Status = PromptStatus.OK Then idc = New ObjectIdCollection(res.Value.GetObjectIds())
        Try
            Dim dong = CauKienEngine.ThongKe(db, idc)
            If dong.Count = 0 Then ed.WriteMessage(vbLf & "Không có cấu kiện nào trong phạm vi chọn.") : Return
            ' Rows are ordered by an ordinal comparison of Loai and Ten joined into one string.
            dong.Sort(Function(a, b) String.CompareOrdinal(a.Loai & a.Ten, b.Loai & b.Ten))
            ed.WriteMessage(vbLf & "================ THỐNG KÊ CẤU KIỆN ================")
            ed.WriteMessage(vbLf & "Loại | Tên | SL | Dài (m) | DT (m2) | KL (m3)")
            For Each r In dong
                Dim ltR As LoaiCauKien = LoaiCauKienStore.FindBySymbol(r.Loai)
                Dim tenLoai As String = If(ltR IsNot Nothing, ltR.Name, r.Loai)
                ' Totals kept in millimetre units are printed in metres: DaiMm / 1000, Mm2 / 10^6
                ' and Mm3 / 10^9, each with two decimals. Example: Mm2 2500000 prints 2.50 and Mm3
                ' 1800000000 prints 1.80.
                ed.WriteMessage(vbLf & tenLoai & " | " & r.Ten & " | " & r.SoLuong & " | " &
                    (r.DaiMm / 1000).ToString("0.00") & " | " &
                    (r.Mm2 / 1000000).ToString("0.00") & " | " &
                    (r.Mm3 / 1000000000).ToString("0.00"))
            Next
            ed.WriteMessage(vbLf & "===================================================")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi thống kê: " & ex.Message)
        End Try
    End Sub

    ' --- MỞ LỖ VÁCH: thêm lỗ trên thân cột/vách -------------------------------
    ' Lỗ lưu ID, cao độ, tâm và hướng trên cột/vách (+ tên lỗ). KL vách tự trừ
    ' khi lập bảng.
    <CommandMethod("CKMOLO_VALLAVAN")>
    Public Shared Sub CKMOLO_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor

        Dim res = ed.GetEntity(New PromptEntityOptions(vbLf & "Chọn cột/vách cần mở lỗ / ô thủng"))
        If res.Status <> PromptStatus.OK Then Return
        Dim data As CauKienData = Nothing
        Using tr = db.TransactionManager.StartTransaction()
            ' The pick is only read here; LockDocument is taken later, after the points and the
            ' dialog.
            data = CauKienEngine.DocData(tr, res.ObjectId)
            tr.Commit()
        End Using
        Dim ltCot As LoaiCauKien = If(data IsNot Nothing, LoaiCauKienStore.FindBySymbol(data.Loai), Nothing)
        ' Only a component whose kind has TinhChat COT can take an opening. Missing data and an
        ' unknown Loai give the same message.
        If ltCot Is Nothing OrElse ltCot.TinhChat <> "COT" Then
            ed.WriteMessage(vbLf & "Đối tượng được chọn không phải cột/vách của module Cấu kiện.") : Return
        End If

        ' 2 điểm mép lỗ — đoạn nối phải cắt qua thân cột/vách; rộng lỗ =
        ' khoảng cách 2 điểm, thông số còn lại nhập ở DIALOG
        Dim pt1 As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm bắt đầu lỗ (trên thân vách)"))
        If pt1.Status <> PromptStatus.OK Then Return
        Dim ptB As New PromptPointOptions(vbLf & "Điểm kết thúc lỗ")
        ptB.UseBasePoint = True : ptB.BasePoint = pt1.Value
        Dim pt2 As PromptPointResult = ed.GetPoint(ptB)
        If pt2.Status <> PromptStatus.OK Then Return
        ' The opening width is the straight distance between the two picks; below 2 the command
        ' stops.
        Dim rongLo As Double = pt1.Value.DistanceTo(pt2.Value)
        If rongLo < 2 Then ed.WriteMessage(vbLf & "Khoảng cách 2 điểm quá nhỏ.") : Return

        Dim dlg As New CuaDialog(False)
        dlg.NapGiaTri("OT", "OT", 0, 1000, rongLo, "")
        ' ShowModalWindow returns a nullable Boolean, and only an explicit True continues. Closing
        ' or cancelling the dialog leaves the drawing unchanged.
        If Not Application.ShowModalWindow(dlg).GetValueOrDefault(False) Then Return

        ' MỞ LỖ trên thân vách (trong block riêng của cây này) + tên lỗ;
        ' KL vách tự trừ khi lập bảng
        Try
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim br = DirectCast(tr.GetObject(res.ObjectId, OpenMode.ForWrite), BlockReference)
                    Dim btrDuTru = DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    ' TachDinhNghiaRieng may point br at a new definition of its own. Every later
                    ' step edits the returned record, never a definition still shared with other
                    ' references.
                    btrDuTru = TachDinhNghiaRieng(db, tr, br, btrDuTru) ' đục lỗ riêng cây này
                    ' The picks are in world coordinates while the block geometry is local, so
                    ' both are first transformed by the inverse of BlockTransform.
                    Dim bInv = br.BlockTransform.Inverse()
                    Dim q1 = pt1.Value.TransformBy(bInv), q2 = pt2.Value.TransformBy(bInv)
                    Dim dam = DucLoVach(tr, btrDuTru, q1, q2)
                    ' A result of 0 means no material strip was crossed. Returning without Commit
                    ' also discards any definition copied above.
                    If dam <= 0 Then
                        ed.WriteMessage(vbLf & "2 điểm phải nằm TRÊN THÂN vách (đoạn cắt ngang thân).") : Return
                    End If

                    ' Direction and centre are stored in block-local coordinates. Example: q1 (0,
                    ' 0) and q2 (0, 300) give GocU = atan2(1, 0) = π/2 and a centre at (0, 150).
                    Dim huong As Vector3d = (q2 - q1).GetNormal()
                    Dim tamLo As Point3d = q1 + (q2 - q1) / 2
                    ' DistAlong receives the cut width returned by DucLoVach. CoViTri True marks
                    ' TamX, TamY and GocU as valid, which VaLoVach, NhanTenLo and the
                    ' pick-by-centre search all require before they act.
                    Dim op As New WallOpening With {.Name = dlg.TenCua, .LoaiCua = dlg.LoaiCua,
                        .Width = rongLo, .DoorHeight = dlg.CaoCua, .SillHeight = dlg.CaoBau,
                        .DistAlong = dam, .Id = Guid.NewGuid().ToString("N").Substring(0, 8),
                        .TamX = tamLo.X, .TamY = tamLo.Y, .GocU = Math.Atan2(huong.Y, huong.X), .CoViTri = True}
                    ' The opening data is saved first, then the label goes into the block's own
                    ' definition, and the column note is refreshed with the data read at the
                    ' start.
                    CauKienEngine.ThemLoMo(db, tr, br, op)
                    NhanTenLo(tr, btrDuTru, op)
                    ' số lỗ đổi → làm mới ghi chú cột/vách
                    CauKienEngine.DatGhiChuCot(db, tr, br.ObjectId, data)
                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & "Đã mở lỗ '" & dlg.TenCua & "' trên vách (không nét trát) — KL vách tự trừ khi lập bảng.")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi mở lỗ vách: " & ex.Message)
        End Try
    End Sub

    ' --- ĐỒNG BỘ LANH TÔ: kéo lanh tô bám kích thước lỗ/tường hiện tại --------
    ' so khớp theo ID cửa — vị trí, rộng lỗ, cao đáy và dày theo tường.
    ' Lanh tô vẽ tay (không gắn ID) chỉ đồng bộ dày theo tường.
    <CommandMethod("CKDONGBOLT_VALLAVAN")>
    Public Shared Sub CKDONGBOLT_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        Try
            Dim nd As Integer = 0, datbia As Integer = 0, buqua As Integer = 0
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    ' bảng tra cứu cửa: ID -> {tim tường, dữ liệu tường, lỗ}
                    Dim cua As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
                    ' Openings are keyed by effective id without case. When two walls carry the
                    ' same id, the wall met later in model space replaces the earlier entry.
                    For Each eid As ObjectId In btr
                        Dim pl As Polyline = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
                        If pl Is Nothing Then Continue For
                        Dim w = WallEngine.ReadWallData(tr, eid)
                        If w Is Nothing Then Continue For
                        For Each op In w.Openings
                            cua(op.IdHieuLuc()) = New Object() {pl, w, op}
                        Next
                    Next
                    For Each eid As ObjectId In btr
                        Dim pl As Polyline = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
                        If pl Is Nothing Then Continue For
                        Dim data = CauKienEngine.DocData(tr, eid)
                        If data Is Nothing Then Continue For
                        Dim lt = LoaiCauKienStore.FindBySymbol(data.Loai)
                        If lt Is Nothing OrElse lt.TinhChat <> "DAM" Then Continue For
                        ' Items that pass LaDM are skipped, so only Loai LT and GT items of a DAM
                        ' kind are synchronised below.
                        If LaDM(data) Then Continue For ' chỉ xử lý lanh tô
                        ' Without a door link, only the thickness changes. The wall under the
                        ' lintel's midpoint is measured, and Day is updated when it differs by
                        ' more than 0.5; every other case counts as drawn by hand and kept.
                        If data.IdCua Is Nothing OrElse data.IdCua.Length = 0 Then
                            ' lanh tô vẽ tay: không gắn cửa, chỉ đồng bộ dày theo tường
                            Dim day = DoDayTuongTai(db, tr, pl.GetPointAtDist(pl.Length / 2))
                            If day > 0 AndAlso Math.Abs(day - data.Day) > 0.5 Then
                                data.Day = day
                                Dim plW = DirectCast(tr.GetObject(eid, OpenMode.ForWrite), Polyline)
                                CauKienEngine.GanData(db, tr, plW, data) : nd += 1
                            Else
                                datbia += 1
                            End If
                            Continue For
                        End If
                        ' An id that no wall carries anymore leaves the lintel untouched and
                        ' counts it as orphaned.
                        Dim info = TryCast(If(cua.ContainsKey(data.IdCua), cua(data.IdCua), Nothing), Object())
                        If info Is Nothing Then buqua += 1 : Continue For
                        Dim timTuong = DirectCast(info(0), Polyline), wd = DirectCast(info(1), WallData)
                        Dim op = DirectCast(info(2), WallOpening)
                        ' bám kích thước lỗ + ngàm mỗi bên
                        Dim d1 = Math.Max(0, op.DistAlong - data.Ngam)
                        ' Example: DistAlong 1000, Width 900 and Ngam 200 give a span from 800 to
                        ' 2100, with the end clipped to the wall length. Spans shorter than 2 are
                        ' skipped without being counted.
                        Dim d2 = Math.Min(timTuong.Length, op.DistAlong + op.Width + data.Ngam)
                        If d2 - d1 < 2 Then Continue For
                        Dim p1 = timTuong.GetPointAtDist(d1), p2 = timTuong.GetPointAtDist(d2)
                        ' pl was opened for read during the scan, so it is upgraded before its
                        ' vertices move.
                        pl.UpgradeOpen()
                        ' The first two vertices move to the new ends and any extra vertices are
                        ' removed from the end, leaving a two-vertex lintel on the wall centre
                        ' line.
                        If pl.NumberOfVertices >= 2 Then
                            pl.SetPointAt(0, New Point2d(p1.X, p1.Y))
                            pl.SetPointAt(1, New Point2d(p2.X, p2.Y))
                            While pl.NumberOfVertices > 2 : pl.RemoveVertexAt(pl.NumberOfVertices - 1) : End While
                        End If
                        ' Thickness follows the wall, width follows the opening, and the bottom
                        ' elevation is the opening's sill height plus door height, the same rule
                        ' the drawing command uses.
                        data.Day = wd.Width : data.RongX = op.Width
                        data.CaoDo = op.SillHeight + op.DoorHeight ' đồng bộ cao ĐÁY theo lỗ
                        CauKienEngine.GanData(db, tr, pl, data)
                        nd += 1
                    Next
                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & "Đồng bộ lanh tô: cập nhật " & nd & " cái" &
                If(buqua > 0, "; " & buqua & " lanh tô MỒ CÔI (cửa đã xóa — dùng nút Xóa cấu kiện để dọn)", "") &
                If(datbia > 0, "; " & datbia & " lanh tô vẽ tay giữ nguyên", "") & ".")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi đồng bộ lanh tô: " & ex.Message)
        End Try
    End Sub

    ' --- TRIM GIAO DẦM: võ lại các dầm chọn cùng các dầm giao với chúng -------
    ' Chỉ xử lý giao dầm-dầm; dữ liệu dầm giữ nguyên nên sửa xong chạy lại được.
    ' Quét chọn hoặc ENTER = toàn bộ.
    <CommandMethod("CKDONGIAO_VALLAVAN")>
    Public Shared Sub CKDONGIAO_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        ed.WriteMessage(vbLf & "Quét chọn các DẦM cần trim giao (chỉ dọn giao dầm-dầm; Enter = toàn bộ).")
        Dim res = ed.GetSelection()
        ' Only Esc ends the command. Any other status than OK, such as an empty Enter, takes every
        ' model-space object instead of a selection.
        If res.Status = PromptStatus.Cancel Then Return
        Try
            Dim ids As New List(Of ObjectId)()
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    If res.Status = PromptStatus.OK Then
                        For Each sid In res.Value.GetObjectIds() : ids.Add(sid) : Next
                    Else
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                        For Each eid As ObjectId In btr : ids.Add(eid) : Next
                    End If
                    ' nhận dầm (kể cả chọn vào võ dầm → lần về dầm cha qua handle)
                    Dim dsDam As New Dictionary(Of ObjectId, CauKienData)()
                    ' Objects without data are traced to a parent through MepChaHandle and
                    ' IdTuHandle, and are accepted only when ConGanCha confirms the link. Only
                    ' data that passes LaDamDM is kept, keyed by beam id, so repeated picks
                    ' collapse into one entry.
                    For Each eid In ids
                        Dim idD = eid : Dim data = CauKienEngine.DocData(tr, idD)
                        If data Is Nothing Then
                            Dim ofId = DamEngine.MepChaHandle(tr, eid)
                            If ofId.Length = 0 Then Continue For
                            idD = DamEngine.IdTuHandle(db, ofId)
                            If idD.IsNull OrElse Not DamEngine.ConGanCha(tr, eid, idD) Then Continue For
                            data = CauKienEngine.DocData(tr, idD)
                        End If
                        If data IsNot Nothing AndAlso DamEngine.LaDamDM(data) Then dsDam(idD) = data
                    Next
                    ' thêm các dầm giao với dầm đã chọn để võ lại cùng lúc
                    Dim nhom As New List(Of Object())()
                    ' Neighbours come from DamLanCan as {ObjectId, CauKienData} pairs. They are
                    ' first collected in nhom because a Dictionary cannot change while it is
                    ' enumerated, then added only when not already present.
                    For Each kv In dsDam
                        Dim pl = TryCast(tr.GetObject(kv.Key, OpenMode.ForRead), Polyline)
                        If pl IsNot Nothing Then nhom.AddRange(DamEngine.DamLanCan(db, tr, kv.Key, pl, kv.Value.Day))
                    Next
                    For Each cap In nhom
                        Dim idVao As ObjectId = DirectCast(cap(0), ObjectId)
                        If Not dsDam.ContainsKey(idVao) Then dsDam(idVao) = DirectCast(cap(1), CauKienData)
                    Next
                    ' Each beam, whether selected or a neighbour, is redrawn exactly once with its
                    ' stored data, which itself is left unchanged.
                    For Each cap In dsDam
                        DamEngine.VeVoDam(db, tr, cap.Key, cap.Value)
                    Next
                    tr.Commit()
                    If dsDam.Count > 0 Then
                        ed.WriteMessage(vbLf & "Đã trim giao " & dsDam.Count & " dầm — dữ liệu giữ nguyên, sửa xong chạy lại được.")
                    Else
                        ed.WriteMessage(vbLf & "Không tìm thấy dầm trong vùng chọn.")
                    End If
                End Using
            End Using
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi trim giao dầm: " & ex.Message)
        End Try
    End Sub

    ' ============================ HÀM PHỤ =================================

    ' --- Độ dày tường (module Shop Tường) gần điểm p nhất; 0 nếu không có ------
    Private Shared Function DoDayTuongTai(db As Database, tr As Transaction, p As Point3d) As Double
        ' Scans every model-space polyline that carries wall data. Among those within half their
        ' width plus 50 of p, it returns the width of the nearest. Example: a wall 200 wide at 80
        ' and a wall 300 wide at 120 both qualify, so 200 is returned; with none qualifying the
        ' result stays 0.
        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        Dim ganNhat As Double = Double.MaxValue
        Dim dayTuong As Double = 0
        For Each eid As ObjectId In btr
            Dim pl = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
            If pl Is Nothing Then Continue For
            Dim wd = WallEngine.ReadWallData(tr, eid)
            If wd Is Nothing Then Continue For
            ' A polyline that throws on GetClosestPointTo is ignored.
            Try
                Dim kc As Double = pl.GetClosestPointTo(p, False).DistanceTo(p)
                If kc <= wd.Width / 2 + 50 AndAlso kc < ganNhat Then ganNhat = kc : dayTuong = wd.Width
            Catch
            End Try
        Next
        Return dayTuong
    End Function

    ' --- Tạo pline lanh tô trên tim tường từ d1 → d2 (+ ngàm mỗi bên) ---------
    Private Shared Function TaoLanhTo(db As Database, tr As Transaction, timTuong As Polyline, dayTuong As Double,
                                      d1 As Double, d2 As Double, data As CauKienData, tenLayer As String, mau As Short) As Boolean
        ' A negative Ngam is treated as 0. Example: d1 1000, d2 1900 and Ngam 200 on a wall of
        ' length 2000 give s1 800 and s2 2000, since the end is clipped to the wall.
        Try
            Dim ngam As Double = Math.Max(0, data.Ngam)
            Dim s1 As Double = Math.Max(0, d1 - ngam)
            Dim s2 As Double = Math.Min(timTuong.Length, d2 + ngam)
            ' A span shorter than 2 produces no lintel and returns False.
            If s2 - s1 < 2 Then Return False
            Dim p1 As Point3d = timTuong.GetPointAtDist(s1)
            Dim p2 As Point3d = timTuong.GetPointAtDist(s2)
            Dim pl As New Polyline()
            pl.AddVertexAt(0, New Point2d(p1.X, p1.Y), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(p2.X, p2.Y), 0, 0, 0)
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            btr.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
            ' The stored Ngam is the clamped value, and Day is the wall width passed in, not the
            ' palette thickness.
            Dim dt As New CauKienData With {.Ten = data.Ten, .Loai = data.Loai, .Cao = data.Cao,
                .Day = dayTuong, .CaoDo = data.CaoDo, .RongX = data.RongX, .Ngam = ngam, .IdCua = data.IdCua}
            CauKienEngine.GanData(db, tr, pl, dt)
            CauKienEngine.ApDungThe(db, tr, pl, tenLayer, mau, dt.Ten)
            Return True
        Catch
            Return False
        End Try
    End Function

    ' --- Hatch đặc cho block cột: biên ngoài + các lỗ bên trong (nếu có) -------
    Private Shared Sub ThemHatchCot(btr As BlockTableRecord, tr As Transaction, plId As ObjectId, Optional innerIds As ObjectIdCollection = Nothing)
        ' The hatch is appended to the block record before its pattern and loops are set. Its
        ' loops are given as ObjectIds, which exist only for entities already in the database.
        Dim h As New Hatch()
        h.Layer = "0" : h.ColorIndex = 8 ' màu 8 (xám)
        btr.AppendEntity(h) : tr.AddNewlyCreatedDBObject(h, True)
        ' A failure to set the SOLID pattern is swallowed, so the hatch keeps the pattern it
        ' already had.
        h.PatternScale = 1 : Try : h.SetHatchPattern(HatchPatternType.PreDefined, "SOLID") : Catch : End Try
        h.Associative = False
        Dim idc As New ObjectIdCollection() : idc.Add(plId)
        ' plId gives the outer loop, and each inner polyline id becomes a Default loop, which the
        ' solid fill leaves empty. With Associative False, later changes to these polylines do not
        ' update the hatch.
        h.AppendLoop(HatchLoopTypes.Outermost, idc)
        ' các lỗ bên trong → loop trong, hatch trừ phần lỗ
        If innerIds IsNot Nothing Then
            For Each pid In innerIds
                Dim idc2 As New ObjectIdCollection() : idc2.Add(CType(pid, ObjectId))
                h.AppendLoop(HatchLoopTypes.Default, idc2)
            Next
        End If
        h.EvaluateHatch(True)
    End Sub

    ' --- Block cột chữ nhật: tự sinh nếu chưa có, tên theo KÍCH THƯỚC rộng ×
    ' dày — cột khác kích thước không dùng chung block -------------------------
    Private Shared Function ChenBlockCot(db As Database, tr As Transaction, p As Point3d, data As CauKienData) As BlockReference
        ' Sizes are raised to at least 1 and rounded with CInt for the name. Example: RongX 300
        ' and Day 250.4 give SXC_CKCOT_300X250. A later column with the same rounded size reuses
        ' that definition as it is, without rebuilding it.
        Dim w As Double = Math.Max(1, data.RongX), h As Double = Math.Max(1, data.Day)
        Dim tenBlock As String = "SXC_CKCOT_" & CInt(w) & "X" & CInt(h)
        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btrId As ObjectId
        If bt.Has(tenBlock) Then
            btrId = bt(tenBlock)
        Else
            ' The block table was opened for read, so it is upgraded before a record is added.
            bt.UpgradeOpen()
            Dim btr As New BlockTableRecord() : btr.Name = tenBlock
            btrId = bt.Add(btr) : tr.AddNewlyCreatedDBObject(btr, True)
            ' khung chữ nhật (tâm ở gốc block) + hatch đặc
            Dim kt As New Polyline()
            ' The rectangle is centred on the block origin, so the insertion point p becomes the
            ' column's centre.
            kt.AddVertexAt(0, New Point2d(-w / 2, -h / 2), 0, 0, 0)
            kt.AddVertexAt(1, New Point2d(w / 2, -h / 2), 0, 0, 0)
            kt.AddVertexAt(2, New Point2d(w / 2, h / 2), 0, 0, 0)
            kt.AddVertexAt(3, New Point2d(-w / 2, h / 2), 0, 0, 0)
            kt.Closed = True : kt.Layer = "0"
            Dim idPl As ObjectId = btr.AppendEntity(kt) : tr.AddNewlyCreatedDBObject(kt, True)
            ThemHatchCot(btr, tr, idPl)
        End If
        ' chèn cột vào Model
        Dim bt0 = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr0 = DirectCast(tr.GetObject(bt0(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
        ' The reference is created with default scale and rotation, so the column shows at the
        ' block's own size and orientation.
        Dim br As New BlockReference(p, btrId) : btr0.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
        Return br
    End Function

    ' --- Chuyển pline kín (+ các pline lỗ bên trong) thành block riêng, tên
    ' tự sinh, hatch đặc có trừ lỗ; xóa các pline gốc --------------------------
    Private Shared Function BlockHoaCot(db As Database, tr As Transaction, pl As Polyline, Optional inners As List(Of Polyline) = Nothing) As BlockReference
        ' The first vertex of the outer polyline is the base point. Copies of the outer and inner
        ' polylines are shifted so that vertex lands on the block origin, and the reference is
        ' inserted back at that vertex, so the column stays where it was drawn. The name takes 8
        ' uppercase hex digits of a GUID, one definition per column.
        Try
            Dim p = pl.GetPoint3dAt(0)
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim btr As New BlockTableRecord() : btr.Name = "SXC_CKCOT_" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
            Dim btrId As ObjectId = bt.Add(btr) : tr.AddNewlyCreatedDBObject(btr, True)
            Dim kt = DirectCast(pl.Clone(), Polyline)
            kt.TransformBy(Matrix3d.Displacement(p.GetVectorTo(Point3d.Origin)))
            kt.Layer = "0"
            Dim ptId As ObjectId = btr.AppendEntity(kt) : tr.AddNewlyCreatedDBObject(kt, True)
            Dim innerIds As New ObjectIdCollection()
            If inners IsNot Nothing Then
                For Each pi In inners
                    Dim klon = DirectCast(pi.Clone(), Polyline)
                    klon.TransformBy(Matrix3d.Displacement(p.GetVectorTo(Point3d.Origin)))
                    klon.Layer = "0"
                    Dim iid As ObjectId = btr.AppendEntity(klon) : tr.AddNewlyCreatedDBObject(klon, True)
                    innerIds.Add(iid)
                Next
            End If
            ' ThemHatchCot runs only after every copy is in the record, since its loops are given
            ' by ObjectId.
            ThemHatchCot(btr, tr, ptId, innerIds)
            Dim msb = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim br As New BlockReference(p, btrId) : msb.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            ' The source polylines are erased only after the reference exists. Any exception
            ' returns Nothing to the caller.
            pl.Erase() ' xoá pline gốc và các pline trong
            If inners IsNot Nothing Then
                For Each pi In inners
                    pi.Erase()
                Next
            End If
            Return br
        Catch
            Return Nothing
        End Try
    End Function

    ' --- Sửa/xóa LỖ vách: click tag lỗ hoặc click lên thân vách tại vị trí lỗ.
    ' Tìm đúng cột/vách từ handle của tag hoặc từ đối tượng được click, rồi
    ' sửa/xóa và vá lại vách.
    <CommandMethod("CKSUALO_VALLAVAN")>
    Public Shared Sub CKSUALO_VALLAVAN()
        SuaXoaLoVach(True)
    End Sub
    <CommandMethod("CKXOALO_VALLAVAN")>
    Public Shared Sub CKXOALO_VALLAVAN()
        SuaXoaLoVach(False)
    End Sub
    ''' <summary>
    ''' Shared by the edit and delete commands. With suaLo True the dialog is preloaded from the
    ''' opening, and choosing delete in it turns the edit into a removal.
    ''' </summary>
    Private Shared Sub SuaXoaLoVach(suaLo As Boolean)
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        Dim res = ed.GetEntity(New PromptEntityOptions(vbLf & "Chọn LỖ cần " & If(suaLo, "sửa", "xóa") & " (click tag lỗ hoặc click lên vách tại vị trí lỗ)"))
        If res.Status <> PromptStatus.OK Then Return
        Dim idCot As ObjectId = ObjectId.Null
        Dim opChon As WallOpening = Nothing
        Dim vanhTB As Boolean = False
        Using tr = db.TransactionManager.StartTransaction()
            Dim hdl As String = "", id8 As String = ""
            ' A tag yields its owner's handle and the opening id. The owner is accepted only when
            ' ConGanCha confirms the tag belongs to it.
            If CauKienEngine.TagLoInfo(tr, res.ObjectId, hdl, id8) Then
                ' click tag lỗ
                idCot = DamEngine.IdTuHandle(db, hdl)
                If Not idCot.IsNull AndAlso Not DamEngine.ConGanCha(tr, res.ObjectId, idCot) Then idCot = ObjectId.Null
            Else
                ' click lên thân vách/cột
                Dim d As CauKienData = CauKienEngine.DocData(tr, res.ObjectId)
                Dim ltO = If(d IsNot Nothing, LoaiCauKienStore.FindBySymbol(d.Loai), Nothing)
                ' A click on a body is accepted only for components whose kind has TinhChat COT.
                If ltO IsNot Nothing AndAlso ltO.TinhChat = "COT" Then idCot = res.ObjectId
            End If
            If idCot.IsNull Then
                ed.WriteMessage(vbLf & "Hãy click vào TAG LỖ hoặc thân cột/vách của module Cấu kiện.")
                ' This is a read-only transaction, committed before returning.
                tr.Commit() : Return
            End If
            ' tìm lỗ
            Dim brO = TryCast(tr.GetObject(idCot, OpenMode.ForRead), BlockReference)
            If brO Is Nothing Then tr.Commit() : Return
            ' With a tag, the opening is matched by effective id without case. With a click on the
            ' body, the point is taken into block coordinates and the opening with the nearest
            ' stored centre wins. Openings without a stored position are skipped and set vanhTB,
            ' so the message can say why nothing was found.
            If id8.Length > 0 Then
                For Each o In CauKienEngine.DocLoMo(tr, idCot)
                    If String.Equals(o.IdHieuLuc(), id8, StringComparison.OrdinalIgnoreCase) Then opChon = o : Exit For
                Next
            Else
                ' click lên thân vách: lỗ có TÂM gần điểm click nhất
                Dim bInv = brO.BlockTransform.Inverse()
                Dim ptLocal As Point3d = res.PickedPoint.TransformBy(bInv)
                Dim bestD As Double = Double.MaxValue
                For Each o In CauKienEngine.DocLoMo(tr, idCot)
                    If Not o.CoViTri Then vanhTB = True : Continue For ' lỗ cũ chưa lưu vị trí
                    Dim tam As New Point3d(o.TamX, o.TamY, 0)
                    Dim dtam As Double = tam.DistanceTo(ptLocal)
                    If dtam < bestD Then bestD = dtam : opChon = o
                Next
            End If
            tr.Commit()
        End Using
        If opChon Is Nothing Then
            ed.WriteMessage(vbLf & If(vanhTB, "Lỗ trên vách này mở bằng bản CŨ (chưa lưu vị trí) — không sửa/xóa được, hãy mở lỗ lại.", "Không tìm thấy lỗ trên vách này.")) : Return
        End If
        ' xoaLo starts True for the delete command; for an edit, the dialog can set it through
        ' XoaCua.
        Dim xoaLo As Boolean = Not suaLo, dlg As CuaDialog = Nothing
        If suaLo Then
            dlg = New CuaDialog(True)
            dlg.NapGiaTri(opChon.Name, opChon.LoaiCua, opChon.SillHeight, opChon.DoorHeight, opChon.Width, "")
            If Not Application.ShowModalWindow(dlg).GetValueOrDefault(False) Then Return
            If dlg.XoaCua Then xoaLo = True
        End If
        Try
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim br = DirectCast(tr.GetObject(idCot, OpenMode.ForWrite), BlockReference)
                    Dim btrDT = DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    ' The definition is copied as in the opening command, so the patch and recut
                    ' touch only this column. The old cut is then patched in both cases, before
                    ' the data changes, using its stored centre, angle and width.
                    btrDT = TachDinhNghiaRieng(db, tr, br, btrDT) ' sửa lỗ riêng cây này
                    ' vá lỗ cũ trên thân vách
                    VaLoVach(tr, btrDT, opChon)
                    If xoaLo Then
                        CauKienEngine.XoaLoMo(db, tr, br, opChon.IdHieuLuc())
                        Dim ctX = CauKienEngine.DocData(tr, br.ObjectId)
                        If ctX IsNot Nothing Then CauKienEngine.DatGhiChuCot(db, tr, br.ObjectId, ctX)
                        tr.Commit()
                        ed.WriteMessage(vbLf & "Đã xóa lỗ '" & opChon.Name & "' — vách vá lại như cũ.")
                    Else
                        ' SỬA thông số lỗ: giữ tâm + hướng cũ, đục lại theo rộng mới
                        Dim goc As New Vector3d(Math.Cos(opChon.GocU), Math.Sin(opChon.GocU), 0)
                        ' Example: centre (0, 150), GocU π/2 and a new width of 400 give q1 (0,
                        ' −50) and q2 (0, 350). Widths below 2 are raised to 2.
                        Dim genGui As New Point3d(opChon.TamX, opChon.TamY, 0)
                        Dim rMoi As Double = Math.Max(2.0, dlg.RongCua)
                        Dim q1 = genGui - goc * (rMoi / 2), q2 = genGui + goc * (rMoi / 2)
                        Dim dam = DucLoVach(tr, btrDT, q1, q2)
                        ' When the new width no longer crosses the body, the old cut is already
                        ' patched, and the data below is removed without being added back, so the
                        ' opening disappears. The transaction is still committed.
                        If dam <= 0 Then
                            ed.WriteMessage(vbLf & "Rộng mới không cắt qua thân vách — lỗ đã bị gỡ, hãy mở lỗ lại.")
                        End If
                        opChon.Name = dlg.TenCua : opChon.LoaiCua = dlg.LoaiCua
                        opChon.Width = rMoi : opChon.DoorHeight = dlg.CaoCua
                        opChon.SillHeight = dlg.CaoBau : opChon.DistAlong = dam
                        ' opChon.Id is not changed here, so the opening is added back under the
                        ' same id it was removed with.
                        CauKienEngine.XoaLoMo(db, tr, br, opChon.IdHieuLuc()) ' gỡ dữ liệu lỗ cũ
                        If dam > 0 Then
                            CauKienEngine.ThemLoMo(db, tr, br, opChon) ' lưu lỗ theo thông số mới
                            NhanTenLo(tr, btrDT, opChon) ' tên lỗ mới
                        End If
                        ' The note is refreshed from data read again after the opening list
                        ' changed.
                        Dim ctS = CauKienEngine.DocData(tr, br.ObjectId)
                        If ctS IsNot Nothing Then CauKienEngine.DatGhiChuCot(db, tr, br.ObjectId, ctS)
                        tr.Commit()
                        ed.WriteMessage(vbLf & "Đã sửa lỗ '" & opChon.Name & "' (rộng " & CInt(rMoi) & ", cao " & CInt(opChon.DoorHeight) & ").")
                    End If
                End Using
            End Using
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi " & If(suaLo, "sửa", "xóa") & " lỗ vách: " & ex.Message)
        End Try
    End Sub

    ' Block của cột/vách dùng RIÊNG cho một cây (copy-on-write) để đục lỗ —
    ' tránh đục 1 chỗ mà mọi cây dùng chung block đều bị đục. Chỉ 1 cây và
    ' block không đặt tên theo kích thước thì dùng luôn block hiện tại (mở quyền ghi).
    Private Shared Function TachDinhNghiaRieng(db As Database, tr As Transaction, br As BlockReference,
                                               btr As BlockTableRecord) As BlockTableRecord
        ' More than one direct insert means other columns would be drilled too, so the definition
        ' is copied for this insert only. ChenBlockCot makes one definition per size and reuses it
        ' for later columns, so a size-named definition is always copied as well.
        If btr.GetBlockReferenceIds(True, False).Count > 1 OrElse
           (btr.Name.StartsWith("SXC_CKCOT_", StringComparison.Ordinal) AndAlso btr.Name.Substring(10).Contains("X")) Then
            ' The prefix SXC_CKCOT_ is 10 characters long, so Substring(10) is the rest of the
            ' name. Size names from ChenBlockCot, such as SXC_CKCOT_300X250, contain X and are
            ' always copied. The GUID names made by BlockHoaCot and by this copy use only 0–9 and
            ' A–F, never contain X, and are edited in place when only one reference uses them.
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim cop As New BlockTableRecord() : cop.Name = "SXC_CKCOT_" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
            bt.Add(cop) : tr.AddNewlyCreatedDBObject(cop, True)
            ' Each entity of the old definition is cloned into the new record; members that are
            ' not entities are skipped.
            For Each eid As ObjectId In btr
                Dim ent = TryCast(tr.GetObject(eid, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For
                Dim ent2 = DirectCast(ent.Clone(), Entity)
                cop.AppendEntity(ent2) : tr.AddNewlyCreatedDBObject(ent2, True)
            Next
            ' Only this reference is pointed at the copy; other references keep the old definition
            ' unchanged.
            br.BlockTableRecord = cop.ObjectId
            Return cop
        Else
            ' A single insert of a definition of its own edits it in place, opened for write here.
            btr.UpgradeOpen()
            Return btr
        End If
    End Function

    ' --- Các dải vật liệu của vách dọc theo pháp tuyến nv qua điểm mid --------
    ' Cắt 1 đường thẳng qua mid với các pline kín trong block, ghép cặp giao
    ' điểm (vào, ra) thành dải; dải hẹp hơn 4 bỏ qua. Nhiều dải thì chỉ giữ dải
    ' chứa mid, hoặc dải gần mid nhất.
    Private Shared Function CacDaiVatLieu(tr As Transaction, btr As BlockTableRecord, mid As Point3d, nv As Vector3d) As List(Of Double())
        ' Returns at most one strip, given as two signed offsets along nv measured from mid.
        Dim ketQua As New List(Of Double())()
        ' 1. pline kín đầu tiên để lấy kích thước norlazo
        Dim plTuong As Polyline = Nothing
        ' The first closed polyline found sets the probe length: its extents diagonal plus 10 is
        ' used as the probe's half-length.
        For Each eid As ObjectId In btr
            Dim pl0 = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
            If pl0 IsNot Nothing AndAlso pl0.Closed Then plTuong = pl0 : Exit For
        Next
        If plTuong Is Nothing Then Return ketQua
        Dim box As Extents3d = plTuong.GeometricExtents
        Dim sa As Double = box.MinPoint.DistanceTo(box.MaxPoint) + 10
        ' 2. giao đường cắt với mọi pline kín, quy về toạ độ dọc nv
        Dim nang As New Line(mid - nv * sa, mid + nv * sa)
        ' The probe is a temporary Line from mid − nv × sa to mid + nv × sa, disposed after the
        ' intersections are read.
        Dim hoanh As New List(Of Double)()
        For Each eid As ObjectId In btr
            Dim pl = TryCast(tr.GetObject(eid, OpenMode.ForRead), Polyline)
            If pl Is Nothing OrElse Not pl.Closed Then Continue For
            Dim pts As New Point3dCollection()
            Try : pl.IntersectWith(nang, Intersect.OnBothOperands, pts, IntPtr.Zero, IntPtr.Zero) : Catch : End Try
            ' Each intersection with any closed polyline becomes a signed offset along nv, the dot
            ' product of (point − mid) with nv.
            For Each dPt As Point3d In pts : hoanh.Add((dPt - mid).DotProduct(nv)) : Next
        Next
        nang.Dispose()
        hoanh.Sort()
        ' 3. ghép cặp (vào, ra) đủ rộng
        For c = 0 To hoanh.Count - 2 Step 2
            ' Sorted offsets are paired in order as entry and exit. Example: −100, 100, 150, 152
            ' give [−100, 100] and a pair only 2 wide, which is dropped because it is not wider
            ' than 4. With an odd count, the last offset stays unpaired.
            If hoanh(c + 1) - hoanh(c) > 4 Then ketQua.Add(New Double() {hoanh(c), hoanh(c + 1)})
        Next
        ' chọn 1 dải tốt nhất — ưu tiên dải chứa mid
        If ketQua.Count > 1 Then
            ' The first strip that contains 0, that is mid, wins; otherwise the strip whose nearer
            ' edge is closest to 0. Example: [−300, −250] and [50, 200] are 250 and 50 away, so
            ' [50, 200] is kept.
            Dim tot As Double() = Nothing
            Dim gan As Double = Double.MaxValue
            For Each cap In ketQua
                If cap(0) <= 0 AndAlso cap(1) >= 0 Then tot = cap : Exit For
                Dim ct As Double = Math.Min(Math.Abs(cap(0)), Math.Abs(cap(1)))
                If ct < gan Then gan = ct : tot = cap
            Next
            ketQua.Clear()
            If tot IsNot Nothing Then ketQua.Add(tot)
        End If
        Return ketQua
    End Function

    ' Đục lỗ q1→q2 qua thân vách: thêm loop trừ vào hatch và vẽ 2 đường mép lỗ.
    ' Trả về tổng bề rộng dải vật liệu bị đục — 0 nếu không cắt qua thân.
    Private Shared Function DucLoVach(tr As Transaction, btr As BlockTableRecord, q1 As Point3d, q2 As Point3d) As Double
        ' nh points from q1 to q2, and nv is nh turned a quarter turn counter-clockwise. Material
        ' strips are measured along nv through the cut's midpoint, and the cut itself runs from q1
        ' to q2.
        Dim nh As Vector3d = (q2 - q1).GetNormal()
        Dim nv As New Vector3d(-nh.Y, nh.X, 0)
        Dim gn As Point3d = q1 + (q2 - q1) / 2
        Dim dsDai As List(Of Double()) = CacDaiVatLieu(tr, btr, gn, nv)
        If dsDai.Count = 0 Then Return 0
        ' hatch đặc của block (nếu có)
        Dim hatchDich As Hatch = Nothing
        ' Only the first hatch found in the record is cut; with none, only the edge lines are
        ' drawn.
        For Each eid As ObjectId In btr
            Dim hv = TryCast(tr.GetObject(eid, OpenMode.ForRead), Hatch)
            If hv IsNot Nothing Then hatchDich = hv : Exit For
        Next
        If hatchDich IsNot Nothing Then
            hatchDich.UpgradeOpen() : hatchDich.Associative = False
        End If
        Dim rongDuc As Double = 0
        For Each cap In dsDai
            ' thu vào 1 mỗi bên để loop lỗ nằm trọn trong dải
            Dim tu As Double = cap(0) + 1 : Dim den As Double = cap(1) - 1
            ' Example: a strip [−100, 100] gives a cut rectangle from −99 to 99 across and from q1
            ' to q2 along, and adds 200 to the returned width.
            rongDuc += cap(1) - cap(0)
            ' khung lỗ tạm → loop trừ của hatch, rồi xóa khung
            Dim tm As New Polyline()
            ' The rectangle must be in the record so the hatch can take it as a loop by ObjectId.
            ' The hatch is not associative, so the loop stays after the rectangle is erased.
            tm.AddVertexAt(0, New Point2d(q1.X + nv.X * tu, q1.Y + nv.Y * tu), 0, 0, 0)
            tm.AddVertexAt(1, New Point2d(q2.X + nv.X * tu, q2.Y + nv.Y * tu), 0, 0, 0)
            tm.AddVertexAt(2, New Point2d(q2.X + nv.X * den, q2.Y + nv.Y * den), 0, 0, 0)
            tm.AddVertexAt(3, New Point2d(q1.X + nv.X * den, q1.Y + nv.Y * den), 0, 0, 0)
            tm.Closed = True : tm.Layer = "0"
            Dim tmId As ObjectId = btr.AppendEntity(tm) : tr.AddNewlyCreatedDBObject(tm, True)
            If hatchDich IsNot Nothing Then
                Dim cl As New ObjectIdCollection() : cl.Add(tmId)
                hatchDich.AppendLoop(HatchLoopTypes.Default, cl)
                hatchDich.EvaluateHatch(True)
            End If
            tm.Erase()
            ' 2 đường mép lỗ trên layer 0
            Dim hb As New Line(New Point3d(q1.X + nv.X * tu, q1.Y + nv.Y * tu, 0), New Point3d(q1.X + nv.X * den, q1.Y + nv.Y * den, 0))
            ' The two edge lines run across the strip at q1 and q2 and mark the sides of the
            ' opening inside the block.
            hb.Layer = "0" : btr.AppendEntity(hb) : tr.AddNewlyCreatedDBObject(hb, True)
            Dim hb2 As New Line(New Point3d(q2.X + nv.X * tu, q2.Y + nv.Y * tu, 0), New Point3d(q2.X + nv.X * den, q2.Y + nv.Y * den, 0))
            hb2.Layer = "0" : btr.AppendEntity(hb2) : tr.AddNewlyCreatedDBObject(hb2, True)
        Next
        ' The summed strip width is returned; callers store it as DistAlong and treat 0 as not
        ' crossing the body.
        If hatchDich IsNot Nothing Then hatchDich.EvaluateHatch(True)
        Return rongDuc
    End Function

    ' Vá lỗ đã đục: bỏ các loop hatch, đường mép và chữ nằm trong vùng lỗ
    ' (nới ra 3 mỗi phía).
    Private Shared Sub VaLoVach(tr As Transaction, btr As BlockTableRecord, op As WallOpening)
        ' Openings without a stored position cannot be located, so they are left alone.
        If Not op.CoViTri Then Return
        Dim nh As New Vector3d(Math.Cos(op.GocU), Math.Sin(op.GocU), 0)
        Dim nv As New Vector3d(-nh.Y, nh.X, 0)
        Dim tam As New Point3d(op.TamX, op.TamY, 0)
        ' The cut ends are rebuilt from the stored centre, angle and width. These match what
        ' DucLoVach used as long as Width has not changed since the cut.
        Dim q1 As Point3d = tam - nh * (op.Width / 2)
        Dim q2 As Point3d = tam + nh * (op.Width / 2)
        ' các dải vật liệu vách qua tâm lỗ
        Dim dsDai = CacDaiVatLieu(tr, btr, tam, nv)
        If dsDai.Count = 0 Then Return
        ' vùng lỗ (nới rộng) cho từng dải
        Dim luoi As New List(Of List(Of Point2d))()
        For Each dai In dsDai
            ' Each zone is the strip widened by 3 on both sides and the q1–q2 span lengthened by 3
            ' at both ends. Example: strip [−100, 100] and width 300 give a zone 206 across and
            ' 306 along.
            Dim ttu As Double = dai(0) - 3, dden As Double = dai(1) + 3
            Dim ta = q1 - nh * 3, tc = q2 + nh * 3
            Dim gt As New List(Of Point2d)()
            gt.Add(New Point2d(ta.X + nv.X * ttu, ta.Y + nv.Y * ttu))
            gt.Add(New Point2d(tc.X + nv.X * ttu, tc.Y + nv.Y * ttu))
            gt.Add(New Point2d(tc.X + nv.X * dden, tc.Y + nv.Y * dden))
            gt.Add(New Point2d(ta.X + nv.X * dden, ta.Y + nv.Y * dden))
            luoi.Add(gt)
        Next
        ' doLuoi is True when a point lies in any zone, tested with DamEngine.PointInPoly.
        Dim doLuoi As Func(Of Point2d, Boolean) = Function(p As Point2d)
                                                       For Each vung In luoi
                                                           If DamEngine.PointInPoly(p, vung) Then Return True
                                                       Next
                                                       Return False
                                                   End Function
        ' bỏ loop hatch nằm trọn trong vùng lỗ
        For Each eid As ObjectId In btr
            Dim h = TryCast(tr.GetObject(eid, OpenMode.ForRead), Hatch)
            If h Is Nothing Then Continue For
            h.UpgradeOpen()
            ' Loops are walked from the last index down, so RemoveLoopAt does not shift indices
            ' still to be visited. A loop is dropped only when every vertex lies in a zone, so the
            ' outer boundary, with vertices outside, stays; loops with fewer than three vertices
            ' are kept.
            For i = h.NumberOfLoops - 1 To 0 Step -1
                Dim vs = DinhCuaLoop(h, i)
                If vs.Count < 3 Then Continue For
                Dim nam As Boolean = True
                For Each v In vs
                    If Not doLuoi(v) Then nam = False : Exit For
                Next
                If nam Then h.RemoveLoopAt(i)
            Next
            h.EvaluateHatch(True)
        Next
        ' bỏ đường mép lỗ và chữ tên lỗ trong vùng lỗ
        Dim xoa As New List(Of ObjectId)()
        ' Lines with both ends in a zone and text positioned in a zone are collected during the
        ' scan and erased after it. This removes any such line or text, not only those made by
        ' DucLoVach and NhanTenLo.
        For Each eid As ObjectId In btr
            Dim l = TryCast(tr.GetObject(eid, OpenMode.ForRead), Line)
            If l IsNot Nothing Then
                If doLuoi(New Point2d(l.StartPoint.X, l.StartPoint.Y)) AndAlso doLuoi(New Point2d(l.EndPoint.X, l.EndPoint.Y)) Then xoa.Add(eid)
            Else
                Dim dt = TryCast(tr.GetObject(eid, OpenMode.ForRead), DBText)
                If dt IsNot Nothing AndAlso doLuoi(New Point2d(dt.Position.X, dt.Position.Y)) Then xoa.Add(eid)
            End If
        Next
        For Each eid In xoa : DirectCast(tr.GetObject(eid, OpenMode.ForWrite), Entity).Erase() : Next
    End Sub

    ' --- TÊN LỖ trong block: chữ tại tâm lỗ, xoay theo hướng lỗ (luôn đọc
    ' được từ trái sang phải / dưới lên trên) ----------------------------------
    Private Shared Sub NhanTenLo(tr As Transaction, btr As BlockTableRecord, op As WallOpening)
        ' The label needs the stored centre and angle, so openings without a position get none.
        ' Any error is swallowed, and the opening is then left without a label.
        If Not op.CoViTri Then Return
        Try
            Dim s = WallSettings.Current
            Dim dbt As New DBText()
            dbt.Position = New Point3d(op.TamX, op.TamY, 0)
            ' Example: TyLeBanVe 100 gives a height of 250; scales below 1 count as 1, giving 2.5.
            dbt.Height = 2.5 * Math.Max(1.0, s.TyLeBanVe) ' chữ nhỏ, theo tỷ lệ bản vẽ
            dbt.TextString = If(op.Name, "").Trim()
            Dim g = op.GocU
            ' An angle pointing left, or straight down, is turned by π so the text never reads
            ' upside down. Example: GocU π becomes 2π, which is horizontal, and GocU −π/2 becomes
            ' π/2.
            If Math.Cos(g) < -0.0001 OrElse (Math.Abs(Math.Cos(g)) < 0.0001 AndAlso Math.Sin(g) < 0) Then g += Math.PI
            dbt.Rotation = g
            dbt.HorizontalMode = TextHorizontalMode.TextMid
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            ' With middle justification the text is placed by its AlignmentPoint, so that point is
            ' set to the same centre.
            dbt.AlignmentPoint = dbt.Position
            dbt.Layer = "0"
            btr.AppendEntity(dbt) : tr.AddNewlyCreatedDBObject(dbt, True)
        Catch : End Try
    End Sub

    ' --- GHI CHÚ hàng loạt cho cột/vách (tag tên + H/B, tag lỗ) ---------------
    <CommandMethod("CKGHICHU_VALLAVAN")>
    Public Shared Sub CKGHICHU_VALLAVAN()
        If Not BanQuyenShop.CoBanQuyenShop() Then Return
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        ed.WriteMessage(vbLf & "Quét chọn cột/vách cần ghi chú (Enter = toàn bộ bản vẽ, ESC = hủy).")
        Dim res = ed.GetSelection()
        ' Esc ends the command. Any other non-OK status, such as an empty Enter, goes over all of
        ' model space.
        If res.Status = PromptStatus.Cancel Then Return

        Try
            Dim nd As Integer = 0
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim ids As New List(Of ObjectId)()
                    If res.Status = PromptStatus.OK Then
                        For Each sid In res.Value.GetObjectIds() : ids.Add(sid) : Next
                    Else
                        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                        For Each eid As ObjectId In btr : ids.Add(eid) : Next
                    End If
                    For Each eid In ids
                        ' Only block references whose kind has TinhChat COT get a note; everything
                        ' else in the selection is passed over without being counted.
                        Dim ent = TryCast(tr.GetObject(eid, OpenMode.ForRead), BlockReference)
                        If ent Is Nothing Then Continue For
                        Dim data = CauKienEngine.DocData(tr, eid)
                        If data Is Nothing Then Continue For
                        Dim lt = LoaiCauKienStore.FindBySymbol(data.Loai)
                        If lt Is Nothing OrElse lt.TinhChat <> "COT" Then Continue For
                        CauKienEngine.DatGhiChuCot(db, tr, eid, data)
                        nd += 1
                    Next
                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & "Đã ghi chú " & nd & " cột/vách (tag tên + H/B, tag lỗ như cửa).")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi ghi chú cột/vách: " & ex.Message)
        End Try
    End Sub

    ' --- Các đỉnh của một loop hatch (loop pline: đỉnh; loop đường cong: điểm
    ' đầu mỗi đoạn) --------------------------------------------------------------
    Private Shared Function DinhCuaLoop(h As Hatch, i As Integer) As List(Of Point2d)
        ' A polyline loop returns its vertices, and a curve loop returns the start point of each
        ' curve. On an error, the points gathered so far are returned; with fewer than three,
        ' VaLoVach keeps the loop.
        Dim ds As New List(Of Point2d)()
        Try
            Dim vlo = h.GetLoopAt(i)
            If vlo.IsPolyline Then
                For Each bv As BulgeVertex In vlo.Polyline : ds.Add(bv.Vertex) : Next
            Else
                For Each cv As Curve2d In vlo.Curves : ds.Add(cv.StartPoint) : Next
            End If
        Catch : End Try
        Return ds
    End Function

    ' --- Lấy dữ liệu từ palette ----------------------------------------------
    Private Shared Function LayPalette(ed As Editor, ByRef data As CauKienData, ByRef tc As String, ByRef tenLayer As String, ByRef mau As Short) As Boolean
        ' Returns False with a hint when no palette instance exists or LayThietLap refuses.
        ' Otherwise the ByRef arguments hold the palette's settings.
        If CauKienWPF.CurrentInstance Is Nothing OrElse Not CauKienWPF.CurrentInstance.LayThietLap(data, tc, tenLayer, mau) Then
            ed.WriteMessage(vbLf & "Hãy mở palette (lệnh KLT_VALLAVAN) → tab CẤU KIỆN và chọn loại vật liệu trước.")
            Return False
        End If
        Return True
    End Function

    ' --- Bulge của cung tròn qua 3 điểm (đầu → giữa → cuối); lỗi (3 điểm
    ' thẳng hàng) → 0 ---------------------------------------------------------
    Private Shared Function BulgeQua3Diem(pA As Point3d, pB As Point3d, pC As Point3d) As Double
        ' Building a CircularArc2d through three points throws when they lie in a line, which
        ' lands in the Catch and returns 0.
        Try
            Dim arc2 As New CircularArc2d(New Point2d(pA.X, pA.Y), New Point2d(pB.X, pB.Y), New Point2d(pC.X, pC.Y))
            Dim gv = arc2.Center
            Dim aDau As Double = Math.Atan2(pA.Y - gv.Y, pA.X - gv.X)
            Dim aCuoi As Double = Math.Atan2(pC.Y - gv.Y, pC.X - gv.X)
            ' ccw is the sign of the cross product of A→B and B→C. A positive value means the path
            ' turns left, which is a counter-clockwise arc.
            Dim ccw As Boolean = (pB.X - pA.X) * (pC.Y - pB.Y) - (pB.Y - pA.Y) * (pC.X - pB.X) > 0
            Dim cungCung As Double = aCuoi - aDau
            ' cungCung is the counter-clockwise angle from start to end, raised into (0, 2π]. A
            ' clockwise arc sweeps the rest of the circle, so its angle is 2π minus that value.
            While cungCung <= 0 : cungCung += 2 * Math.PI : End While
            Dim goc = If(ccw, cungCung, 2 * Math.PI - cungCung)
            ' The bulge is tan(angle / 4), negated for clockwise arcs. Example: (1, 0), (0, 1),
            ' (−1, 0) turn left around (0, 0) with an angle of π, giving bulge 1; the reverse
            ' order gives −1.
            Dim [dO] = Math.Tan(goc / 4)
            Return If(ccw, [dO], -[dO])
        Catch
            Return 0.0
        End Try
    End Function

    ' --- ẨN / HIỆN hàng loạt theo LOẠI đang chọn trên palette (kể cả tag/ghi
    ' chú gắn với cấu kiện loại đó) -------------------------------------------
    <CommandMethod("CKAN_VALLAVAN")>
    Public Shared Sub CKAN_VALLAVAN()
        AnHienLoai(True)
    End Sub
    <CommandMethod("CKHIEN_VALLAVAN")>
    Public Shared Sub CKHIEN_VALLAVAN()
        AnHienLoai(False)
    End Sub
    ''' <summary>
    ''' Shared by the hide and show commands. Every model-space object whose own Loai equals the
    ''' palette's chosen symbol, or whose owning component's Loai does, is set to the target
    ''' visibility.
    ''' </summary>
    Private Shared Sub AnHienLoai(anDi As Boolean)
        Dim doc = Application.DocumentManager.MdiActiveDocument : If doc Is Nothing Then Return
        Dim db = doc.Database : Dim ed = doc.Editor
        Dim loaiSym As String = ""
        If CauKienWPF.CurrentInstance IsNot Nothing Then loaiSym = CauKienWPF.CurrentInstance.LoaiDangChonSymbol()
        If loaiSym Is Nothing OrElse loaiSym.Length = 0 Then
            ed.WriteMessage(vbLf & "Chưa chọn LOẠI cấu kiện trên palette (mục 1. Thông số).") : Return
        End If
        Dim ltChon As LoaiCauKien = LoaiCauKienStore.FindBySymbol(loaiSym)
        Dim tenLoai As String = If(ltChon IsNot Nothing, ltChon.Name, loaiSym)
        Try
            Dim nd As Integer = 0
            Using doc.LockDocument()
                Using tr = db.TransactionManager.StartTransaction()
                    Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    ' doan is the target Visible value; only objects whose visibility actually
                    ' changes are counted.
                    Dim doan As Boolean = Not anDi
                    For Each eid As ObjectId In btr
                        Try
                            Dim cung As Boolean = False, data = CauKienEngine.DocData(tr, eid)
                            If data IsNot Nothing Then
                                cung = String.Equals(data.Loai, loaiSym, StringComparison.OrdinalIgnoreCase)
                            Else
                                ' tag/ghi chú/tag lỗ: theo loại của cấu kiện chủ
                                Dim own As ObjectId = CauKienEngine.LanVeCauKien(db, tr, eid)
                                ' Owners are looked up first through LanVeCauKien, then through
                                ' the handle that TagLoInfo reads from a tag, confirmed by
                                ' ConGanCha. An owner equal to the object itself is ignored.
                                If own.IsNull Then
                                    Dim hd As String = "", dh As String = ""
                                    If CauKienEngine.TagLoInfo(tr, eid, hd, dh) Then
                                        own = DamEngine.IdTuHandle(db, hd)
                                        If Not own.IsNull AndAlso Not DamEngine.ConGanCha(tr, eid, own) Then own = ObjectId.Null
                                    End If
                                End If
                                If Not own.IsNull AndAlso own <> eid Then
                                    Dim dco = CauKienEngine.DocData(tr, own)
                                    cung = dco IsNot Nothing AndAlso String.Equals(dco.Loai, loaiSym, StringComparison.OrdinalIgnoreCase)
                                End If
                            End If
                            If Not cung Then Continue For
                            ' Each object is handled inside its own Try, so an error on one is
                            ' swallowed and the rest of model space is still processed.
                            Dim ent = TryCast(tr.GetObject(eid, OpenMode.ForWrite), Entity)
                            If ent Is Nothing Then Continue For
                            If ent.Visible <> doan Then ent.Visible = doan : nd += 1
                        Catch : End Try
                    Next
                    tr.Commit()
                End Using
            End Using
            ed.WriteMessage(vbLf & If(anDi, "Đã ẨN ", "Đã HIỆN ") & nd & " đối tượng loại '" & tenLoai & "'" &
                If(anDi, " — bấm Hiện (cùng loại) để hiện lại.", "."))
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Lỗi ẩn/hiện cấu kiện: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for any Loai other than LT and GT, compared without case. A Loai of Nothing
    ''' also gives True.
    ''' </summary>
    Private Shared Function LaDM(data As CauKienData) As Boolean
        Return Not String.Equals(data.Loai, "LT", StringComparison.OrdinalIgnoreCase) AndAlso
               Not String.Equals(data.Loai, "GT", StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' The DrawJig used by every point-picking loop. It holds the caller's point list itself,
    ''' previews the run from the last point to the cursor, and reports through KetThuc and KhepKin
    ''' how a non-OK drag ended.
    ''' </summary>
    Private Class CkVeJig : Inherits DrawJig
        Private ReadOnly _pts As List(Of Point3d), _nhac As String, _choKin As Boolean
        Private _cur As Point3d
        Private _coDiem As Boolean
        ''' <summary>
        ''' Public flags read by the caller after Drag. Each jig serves one Drag call, so both start
        ''' False.
        ''' </summary>
        Public KetThuc, KhepKin As Boolean
        Public Sub New(pts As List(Of Point3d), nhac As String, choKin As Boolean)
            _pts = pts : _nhac = nhac : _choKin = choKin
        End Sub
        Public ReadOnly Property DiemMoi As Point3d
            Get
                Return _cur
            End Get
        End Property
        ''' <summary>
        ''' NullResponseAccepted lets Enter end the prompt with None. A keyword and None both return
        ''' Cancel, so Drag reports a non-OK status and the caller reads the flags instead.
        ''' </summary>
        Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
            Dim po As New JigPromptPointOptions(vbLf & _nhac)
            po.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
            ' BasePoint is the last picked point, which gives the rubber band its start.
            po.BasePoint = _pts(_pts.Count - 1) : po.UseBasePoint = True
            ' C is offered only when the caller allows closing: beams and ties once 3 points are
            ' picked, other outlines once 2 are.
            If _choKin Then po.Keywords.Add("C")
            Dim r = prompts.AcquirePoint(po)
            If r.Status = PromptStatus.Keyword Then KhepKin = True : Return SamplerStatus.Cancel
            If r.Status = PromptStatus.None Then KetThuc = True : Return SamplerStatus.Cancel
            If r.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
            ' A cursor that moved less than 0.001 returns NoChange, so the preview is not redrawn.
            If _coDiem AndAlso r.Value.DistanceTo(_cur) < 0.001 Then Return SamplerStatus.NoChange
            _cur = r.Value : _coDiem = True : Return SamplerStatus.OK
        End Function
        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            ' Nothing is drawn until the first sample, since _cur holds no picked position before
            ' then.
            If Not _coDiem Then Return True
            Using pl As New Polyline()
                Try
                    For i = 0 To _pts.Count - 1 : pl.AddVertexAt(i, New Point2d(_pts(i).X, _pts(i).Y), 0, 0, 0) : Next
                    pl.AddVertexAt(_pts.Count, New Point2d(_cur.X, _cur.Y), 0, 0, 0)
                    ' The preview is a temporary polyline made of the picked points plus the
                    ' cursor, drawn with constant width 10 and disposed once drawn.
                    pl.ConstantWidth = 10 : draw.Geometry.Draw(pl)
                Catch : End Try
            End Using
            Return True
        End Function
    End Class
End Class
End Namespace
#End If
