Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Tuong
Partial Public Module WallEngine

#Region "Cửa / lỗ ON THE FLY: chèn / lấy / sửa kích thước Nx (realtime, đồng bộ giữa các viewport)"

    ''' ============================================================
    ''' CHÈN CỬA/LỖ
    ''' * Nếu trùng chỗ cửa/lỗ khác → KHÔNG chèn (trả "overlap")
    ''' Trả: "ok" | "overlap" | "notwall" | "size"
    ''' ============================================================
    Public Function InsertOpening(db As Database, wallSelId As ObjectId,
                                 p1 As Point3d, p2 As Point3d,
                                 tenCua As String, caoBau As Double, caoCua As Double,
                                 Optional loaiCua As String = "D",
                                 Optional kyHieuCanh As String = "") As String
        Dim s As WallSettings = WallSettings.Current
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim centerId As ObjectId = ResolveCenterlineId(db, tr, wallSelId)
            If centerId.IsNull Then Return "notwall"
            Dim center As Polyline = TryCast(tr.GetObject(centerId, OpenMode.ForWrite), Polyline)
            If center Is Nothing Then Return "notwall"
            Dim data As WallData = ReadWallData(tr, centerId)
            If data Is Nothing Then Return "notwall"

            Dim length As Double = center.Length
            Dim d1 As Double = KhoangCachTrenTim(center, p1)
            Dim d2 As Double = KhoangCachTrenTim(center, p2)
            ' Swapping lets the two picks come in either order.
            If d2 < d1 Then
                Dim t As Double = d1
                d1 = d2
                d2 = t
            End If
            ' Picks past either wall end are clamped to the wall, so the opening shrinks instead
            ' of being rejected.
            d1 = Math.Max(0.0, d1)
            d2 = Math.Min(length, d2)
            ' Returning inside the Using disposes the transaction without Commit, so nothing
            ' changes; the same holds for every early return below.
            If d2 - d1 <= BULGE_EPS Then Return "size"

            ' ---- Kiểm tra chồng lên cửa/lỗ khác ----
            For Each op As WallOpening In data.Openings
                ' Intervals are treated as half-open with tolerance, so openings that only touch
                ' are allowed. Example: an existing opening at 100, width 80, covers 100..180; a
                ' new span 180..250 passes because 180 < 180 - eps is false.
                If d1 < op.DistAlong + op.Width - BULGE_EPS AndAlso
                   d2 > op.DistAlong + BULGE_EPS Then
                    Return "overlap"
                End If
            Next

            ' ---- Thêm cửa/lỗ mới ----
            Dim newOp As New WallOpening() With {
                .Name = If(tenCua, "").Trim(),
                .DistAlong = d1,
                .Width = d2 - d1,
                .SillHeight = Math.Max(0.0, caoBau),
                .DoorHeight = Math.Max(0.0, caoCua),
                .LoaiCua = If(loaiCua, "D").Trim(),
                .KyHieuCanh = If(kyHieuCanh, "").Trim().ToUpperInvariant(),
                .Id = Guid.NewGuid().ToString("N").Substring(0, 8)
            }
            data.Openings.Add(newOp)

            Dim h As String = center.Handle.ToString()
            ' Partners are checked before anything is rebuilt, because the neighbouring walls are
            ' rebuilt from data.Partners at the end.
            DamNorlazoPartnersDung(db, tr, centerId, data, center)   ' partner liền kề phải thấy cửa

            ' Hatch đồng bộ: CoHatch đã bật thì chèn đúng lần này gắn luôn hatch.
            Dim hatchMoi As Boolean = False, chViewport As Boolean = False
            ' DeleteDerived reports through hatchMoi whether a hatch was attached. CoHatch is only
            ' ever OR-ed here, so an insert can turn it on but never off.
            DeleteDerived(db, tr, s.AppName, h, hatchMoi, chViewport, False, center, data.Width, data)
            data.CoHatch = data.CoHatch OrElse hatchMoi

            ' The application name must be registered before XData carrying it can be assigned to
            ' the entity.
            EnsureRegApp(db, tr, s.AppName)
            center.XData = MakeCenterXData(s.AppName, data)

            Dim model As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)
            BuildDerived(db, tr, model, center, data, h, data.CoHatch)
            For Each hp As String In data.Partners
                Dim pid As ObjectId = HandleToId(db, hp)
                ' The wall's own handle is skipped so it is not rebuilt twice; handles that no
                ' longer resolve are ignored.
                If Not pid.IsNull AndAlso pid <> centerId Then RebuildShell(db, tr, pid)
            Next
            ' Commit comes last, so a failure anywhere above leaves the drawing unchanged.
            tr.Commit()
        End Using
        Return "ok"
    End Function

    ''' <summary>
    ''' Tìm cửa/lỗ TẠI điểm pick (gần nhất theo trục): trả true + ghi centerId, bản sao op.
    ''' </summary>
    Public Function LayCuaTaiDiem(db As Database, selId As ObjectId, pick As Point3d,
                                 ByRef centerId As ObjectId, ByRef opOut As WallOpening) As Boolean
        centerId = ObjectId.Null : opOut = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim cId As ObjectId = ResolveCenterlineId(db, tr, selId)
            If cId.IsNull Then Return False
            Dim data As WallData = ReadWallData(tr, cId)
            Dim center As Polyline = TryCast(tr.GetObject(cId, OpenMode.ForRead), Polyline)
            If data Is Nothing OrElse center Is Nothing OrElse data.Openings.Count = 0 Then Return False
            Dim dPick As Double = KhoangCachTrenTim(center, pick)
            ' The choice is by distance to each opening's midpoint, not by containment. A pick
            ' outside every opening still returns the nearest one. Example: with midpoints at 150
            ' and 400, a pick at 300 picks 400.
            Dim best As WallOpening = Nothing, bestD As Double = Double.MaxValue
            For Each o As WallOpening In data.Openings
                Dim giua As Double = o.DistAlong + (o.Width / 2.0)
                Dim sai As Double = Math.Abs(dPick - giua)
                ' A strict less-than means that on a tie the first opening in the list wins.
                If sai < bestD Then bestD = sai : best = o
            Next
            If best Is Nothing Then Return False
            centerId = cId
            ' A copy is returned, so changes by the caller do not reach the stored data until
            ' CapNhatCua writes them.
            opOut = best.Clone()
            ' An opening with no stored Id gets the value IdHieuLuc gives, which is the key
            ' CapNhatCua matches on.
            If opOut.Id.Length = 0 Then opOut.Id = best.IdHieuLuc()
            tr.Commit()
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Cập nhật kích thước cửa/lỗ ngay tại tường (on the fly), rồi dựng lại tường, hatch
    ''' và các tường partner. rongMoi: rộng mới (tối thiểu 1, tâm giữ nguyên);
    ''' xoaCua = True: xóa đúng cửa đó. kyHieuCanh: canh mở của cửa (I/E/V/N).
    ''' </summary>
    Public Function CapNhatCua(db As Database, centerId As ObjectId, opId As String,
                               xoaCua As Boolean,
                               ten As String, loai As String,
                               caoBau As Double, caoCua As Double,
                               rongMoi As Double, Optional kyHieuCanh As String = "") As String
        Dim s As WallSettings = WallSettings.Current
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim center As Polyline = TryCast(tr.GetObject(centerId, OpenMode.ForWrite), Polyline)
            If center Is Nothing Then Return "notfound"
            Dim data As WallData = ReadWallData(tr, centerId)
            If data Is Nothing Then Return "notfound"

            Dim target As WallOpening = Nothing
            For Each op As WallOpening In data.Openings
                ' Matching uses IdHieuLuc, the same key LayCuaTaiDiem hands out, so openings
                ' without a stored Id are still found.
                If op.IdHieuLuc() = opId Then target = op : Exit For
            Next
            If target Is Nothing Then Return "notfound"

            If xoaCua Then
                ' Deleting skips the size and overlap checks.
                data.Openings.Remove(target)
            Else
                ' Đổi kích thước, tâm giữ nguyên.
                Dim length As Double = center.Length
                ' The width is never below 1.
                Dim wM As Double = Math.Max(1.0, rongMoi)
                Dim tam As Double = target.DistAlong + (target.Width / 2.0)
                Dim d1 As Double = tam - wM / 2.0
                Dim d2 As Double = tam + wM / 2.0
                ' The window is shifted back inside the wall while keeping its width. Example:
                ' centre 20, width 60 gives -10..50, which becomes 0..60.
                If d1 < 0 Then d2 -= d1 : d1 = 0
                ' If the new width exceeds the wall length, d1 goes negative here and the next
                ' line clamps it, so the opening becomes the whole wall.
                If d2 > length Then d1 -= (d2 - length) : d2 = length
                d1 = Math.Max(0.0, d1)
                If d2 - d1 <= BULGE_EPS Then Return "size"
                For Each op As WallOpening In data.Openings
                    ' The opening is skipped by reference so it cannot overlap itself.
                    If op Is target Then Continue For
                    If d1 < op.DistAlong + op.Width - BULGE_EPS AndAlso
                       d2 > op.DistAlong + BULGE_EPS Then Return "overlap"
                Next
                target.DistAlong = d1
                target.Width = d2 - d1
                target.Name = If(ten, "").Trim()
                target.LoaiCua = If(loai, "D").Trim()
                target.SillHeight = Math.Max(0.0, caoBau)
                target.DoorHeight = Math.Max(0.0, caoCua)
                target.KyHieuCanh = If(kyHieuCanh, "").Trim().ToUpperInvariant()
                ' An opening without a stored Id keeps the Id it was matched by, so it stays
                ' addressable once saved.
                If target.Id.Length = 0 Then target.Id = opId
            End If

            Dim h As String = center.Handle.ToString()
            DamNorlazoPartnersDung(db, tr, centerId, data, center)

            ' Hatch đồng bộ: CoHatch đã bật thì cập nhật đúng lần này gắn luôn hatch.
            Dim hatchMoi As Boolean = False, chViewport As Boolean = False
            DeleteDerived(db, tr, s.AppName, h, hatchMoi, chViewport, False, center, data.Width, data)
            data.CoHatch = data.CoHatch OrElse hatchMoi

            EnsureRegApp(db, tr, s.AppName)
            center.XData = MakeCenterXData(s.AppName, data)

            Dim model As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)
            BuildDerived(db, tr, model, center, data, h, data.CoHatch)
            For Each hp As String In data.Partners
                Dim pid As ObjectId = HandleToId(db, hp)
                If Not pid.IsNull AndAlso pid <> centerId Then RebuildShell(db, tr, pid)
            Next
            tr.Commit()
        End Using
        Return "ok"
    End Function

#End Region

#Region "Vẽ đầu tường miter (mép theo phương giao, chừa râu — không cắm mép tường kia thành chóp)"

    ''' <summary>
    ''' Giao điểm của mép offset (<paramref name="distOffset"/>) tường tâm <paramref name="center"/>
    ''' tại đầu <paramref name="atStart"/> với mép của tường partner có đầu gần đầu này nhất
    ''' (mép nằm ở phía ngược lại so với mép offset).
    ''' </summary>
    Private Function GiaoMepMiter(db As Database, tr As Transaction, center As Polyline, atStart As Boolean,
                                  distOffset As Double, partners As List(Of PartnerInfo), dungTrat As Boolean,
                                  myWidth As Double, ByRef giao As Point3d) As Boolean
        Dim diemNoi As Point3d
        Dim diemP As Point3d
        Try
            Dim n As Integer = center.NumberOfVertices
            ' A closed polyline has no free end to mitre.
            If n < 2 OrElse center.Closed Then Return False
            Dim iDau As Integer = If(atStart, 0, n - 1)
            Dim iKe As Integer = If(atStart, 1, n - 2)
            ' For polylines, the bulge of the first segment is stored at vertex 0 and the bulge of
            ' the last segment at vertex n-2.
            Dim b As Double = If(atStart, center.GetBulgeAt(0), center.GetBulgeAt(n - 2))
            If Math.Abs(b) > BULGE_EPS Then Return False           ' chỉ nhận đầu phẳng
            Dim dauC As Point3d = center.GetPoint3dAt(iDau)
            Dim keC As Point3d = center.GetPoint3dAt(iKe)
            ' This vector points outward, from the neighbouring vertex toward the wall end.
            Dim hC As Vector3d = dauC - keC
            ' An end segment shorter than 1 unit gives no reliable direction.
            If hC.Length < 1.0 Then Return False
            hC = hC.GetNormal()                                     ' phương tuyến tường tâm

            ' Partner có đầu gần đầu này nhất (trong tầm myWidth + rộng partner).
            Dim pn As PartnerInfo = Nothing
            Dim dMin As Double = Double.MaxValue
            For Each p As PartnerInfo In partners
                For Each q As Point3d In p.DauCuoi
                    Dim dd As Double = q.DistanceTo(dauC)
                    ' The search radius is myWidth + the partner's width, the same test
                    ' LaPartnerLDau uses. diemNoi keeps the matched partner end.
                    If dd < myWidth + p.Width AndAlso dd < dMin Then dMin = dd : pn = p : diemNoi = q
                Next
            Next
            If pn Is Nothing Then Return False
            Dim hId As ObjectId = HandleToId(db, pn.Handle)
            If hId.IsNull Then Return False
            Dim plP As Polyline = TryCast(tr.GetObject(hId, OpenMode.ForRead), Polyline)
            If plP Is Nothing OrElse plP.NumberOfVertices < 2 OrElse plP.Closed Then Return False
            Dim pD As WallData = ReadWallData(tr, hId)
            If pD Is Nothing OrElse pD.Width <= 0 Then Return False
            Dim nP As Integer = plP.NumberOfVertices
            ' Đầu partner gần điểm nối; đoạn đầu đó phải thẳng.
            Dim pFirst As Boolean = plP.StartPoint.DistanceTo(diemNoi) <= plP.EndPoint.DistanceTo(diemNoi)
            Dim bP As Double = If(pFirst, plP.GetBulgeAt(0), plP.GetBulgeAt(nP - 2))
            If Math.Abs(bP) > BULGE_EPS Then Return False
            Dim dauP As Point3d = If(pFirst, plP.StartPoint, plP.EndPoint)
            Dim keP As Point3d = If(pFirst, plP.GetPoint3dAt(1), plP.GetPoint3dAt(nP - 2))
            Dim hP As Vector3d = dauP - keP
            If hP.Length < 1.0 Then Return False
            hP = hP.GetNormal()
            ' Hai tuyến gần song song (chênh < ~3°) → không có giao xác định.
            Dim sinGoc As Double = Math.Abs(hC.CrossProduct(hP).Z)
            ' A |sin| below 0.05 is about 2.9 degrees between the two lines.
            If sinGoc < 0.05 Then Return False

            ' Mép offset của tường tâm tại đầu đang xét.
            Dim tatC As DBObjectCollection = Nothing
            Dim moC As Point3d
            Try
                ' Only the first Curve in the offset result is used. The Finally block disposes
                ' the collection even on the Return inside it.
                tatC = center.GetOffsetCurves(distOffset)
                Dim tmC As Curve = Nothing
                For Each thC As DBObject In tatC
                    If tmC Is Nothing Then tmC = TryCast(thC, Curve)
                Next
                If tmC Is Nothing Then Return False
                moC = If(atStart, tmC.StartPoint, tmC.EndPoint)
            Finally
                If tatC IsNot Nothing Then DisposeCollection(tatC)
            End Try
            ' Phía của mép offset so với tuyến tường tâm.
            Dim sinDauC As Double = hC.CrossProduct(moC - dauC).Z
            If Math.Abs(sinDauC) < 0.001 Then Return False             ' mép trùng tuyến
            ' Chọn mép partner (có trát thì cộng bề dày trát) nằm ở phía ngược lại.
            Dim dauPTA As Double = If(dungTrat, DauOffsetTrai(plP), 1.0)
            Dim ktCp As Boolean = False
            ' The + offset is tried first, then -. The first partner edge found on the side
            ' opposite the offset edge wins.
            For Each dauCp As Double In New Double() {1.0, -1.0}
                Dim rP As Double = pD.Width / 2.0
                If dungTrat Then
                    ' The plaster side is chosen by comparing the offset sign with DauOffsetTrai,
                    ' so left and right map onto the correct offset sign.
                    Dim spP As PlasterSide = If(dauCp * dauPTA > 0, pD.PlasterLeft, pD.PlasterRight)
                    If spP IsNot Nothing AndAlso spP.CoTrat() Then rP += spP.Thickness
                End If
                Dim tatP As DBObjectCollection = Nothing
                Try
                    tatP = plP.GetOffsetCurves(dauCp * rP)
                    Dim tmP As Curve = Nothing
                    For Each thP As DBObject In tatP
                        If tmP Is Nothing Then tmP = TryCast(thP, Curve)
                    Next
                    If tmP Is Nothing Then Continue For
                    Dim moP As Point3d = If(pFirst, tmP.StartPoint, tmP.EndPoint)
                    Dim sinDauP As Double = hP.CrossProduct(moP - dauP).Z
                    If sinDauP * sinDauC < 0.0 Then                ' mép partner ở phía ngược lại
                        diemP = moP : ktCp = True
                    End If
                Catch
                Finally
                    If tatP IsNot Nothing Then DisposeCollection(tatP)
                End Try
                If ktCp Then Exit For                            ' đã có mép phù hợp
            Next
            If Not ktCp Then Return False
            ' This is the crossing of two lines, moC + hC·c2 and diemP + hP·s. Crossing both sides
            ' with hP gives c2·(hC×hP) = (diemP − moC)×hP.
            Dim c1 As Double = hC.CrossProduct(hP).Z
            If Math.Abs(c1) < BULGE_EPS Then Return False
            Dim c2 As Double = (diemP - moC).CrossProduct(hP).Z / c1
            ' Giao quá xa: không phải miter hợp lý.
            If Math.Abs(c2) > 30.0 * (myWidth + pn.Width) Then Return False
            giao = moC + hC * c2
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tính giao miter của một đầu tường cho mép dương hoặc âm (theo dấu distOffset)
    ''' và ghi vào <paramref name="mit"/> khi giao hợp lệ.
    ''' </summary>
    Private Sub NapMiter(db As Database, tr As Transaction, mit As MiterDauInfo, center As Polyline,
                         atStart As Boolean, distOffset As Double, partners As List(Of PartnerInfo),
                         dungTrat As Boolean, myWidth As Double)
        Dim giao As Point3d
        If Not GiaoMepMiter(db, tr, center, atStart, distOffset, partners, dungTrat, myWidth, giao) Then Return
        ' The sign of distOffset decides which edge is filled. Zero lands on the minus side.
        If distOffset > 0 Then
            mit.CoPlus = True
            mit.GiaoPlus = giao            ' mép PLUS ∩ mép partner.
        Else
            mit.CoMinus = True
            mit.GiaoMinus = giao           ' mép MINUS ∩ mép partner.
        End If
    End Sub

    ''' <summary>
    ''' Kéo dài đầu tường work tới quá điểm giao miter xa nhất (thêm 10), cộng phần dời vào ext.
    ''' </summary>
    Private Sub BoSungKeoMiter(work As Polyline, atStart As Boolean, mit As MiterDauInfo, ByRef ext As Double)
        Try
            If mit Is Nothing OrElse Not mit.CoBatKy Then Return
            Dim n As Integer = work.NumberOfVertices
            If n < 2 Then Return
            Dim dauW As Point3d = If(atStart, work.GetPoint3dAt(0), work.GetPoint3dAt(n - 1))
            Dim keW As Point3d = If(atStart, work.GetPoint3dAt(1), work.GetPoint3dAt(n - 2))
            Dim hr As Vector3d = dauW - keW
            If hr.Length < 1.0 Then Return
            hr = hr.GetNormal()
            Dim Lcan As Double = 0.0
            ' Only the part beyond the end, along the outward direction, counts. Lcan starts at 0,
            ' so crossings behind the end never shorten the wall.
            If mit.CoPlus Then Lcan = Math.Max(Lcan, (mit.GiaoPlus - dauW).DotProduct(hr))
            If mit.CoMinus Then Lcan = Math.Max(Lcan, (mit.GiaoMinus - dauW).DotProduct(hr))
            ' The end is extended 10 past the farthest crossing. Example: a crossing 35 beyond the
            ' end moves it 45. Shifts of 1 or less are ignored.
            If Lcan > 1.0 Then ext += DichDau(work, atStart, hr, Lcan + 10.0)
        Catch
        End Try
    End Sub

    ''' <summary>Tường partner có một đầu nằm gần đầu <paramref name="atStart"/> của tường mình?</summary>
    Private Function LaPartnerLDau(pn As PartnerInfo, center As Polyline, atStart As Boolean, myWidth As Double) As Boolean
        Try
            Dim dauC As Point3d = If(atStart, center.StartPoint, center.EndPoint)
            For Each q As Point3d In pn.DauCuoi
                If q.DistanceTo(dauC) < myWidth + pn.Width Then Return True
            Next
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Dời đỉnh đầu của <paramref name="plM"/> tới <paramref name="giao"/> khi đoạn đầu thẳng
    ''' và giao nằm xa hơn đỉnh kề theo hướng đoạn đầu.
    ''' </summary>
    Private Sub TrimDauMiter(plM As Polyline, atStart As Boolean, giao As Point3d)
        Try
            Dim n As Integer = plM.NumberOfVertices
            If n < 2 Then Return
            Dim iDau As Integer = If(atStart, 0, n - 1)
            Dim iKe As Integer = If(atStart, 1, n - 2)
            Dim b As Double = If(atStart, plM.GetBulgeAt(0), plM.GetBulgeAt(n - 2))
            If Math.Abs(b) > BULGE_EPS Then Return     ' chỉ nhận đoạn đầu thẳng
            Dim dauC As Point3d = plM.GetPoint3dAt(iDau)
            Dim keC As Point3d = plM.GetPoint3dAt(iKe)
            ' Giao phải nằm về phía đầu so với đỉnh kề.
            If (giao - keC).DotProduct(dauC - keC) <= 1.0 Then Return
            ' Only X and Y are set; the vertex keeps its bulge and widths.
            plM.SetPointAt(iDau, New Point2d(giao.X, giao.Y))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Đọc các tường partner thành <see cref="PartnerInfo"/>: các rect thân (có/không trát,
    ''' trên bản sao đã kéo dài và trên tuyến gốc), rect các cửa/lỗ và hai đầu của partner.
    ''' </summary>
    Private Function DocPartners(db As Database, tr As Transaction, data As WallData, myHandle As String, myCenter As Polyline) As List(Of PartnerInfo)
        Dim ds As New List(Of PartnerInfo)
        If data.Partners.Count = 0 Then Return ds
        Dim cacRectMe As List(Of Point3d()) = CacRectThan(myCenter, data.Width)
        ' Hai đầu của tường mình.
        Dim cacDauTuMe As New List(Of Point3d)
        If Not myCenter.Closed Then
            cacDauTuMe.Add(myCenter.StartPoint) : cacDauTuMe.Add(myCenter.EndPoint)
        End If
        For Each hCon As String In data.Partners
            ' Empty handles and the wall's own handle are skipped.
            If String.IsNullOrEmpty(hCon) OrElse hCon = myHandle Then Continue For
            Dim idCon As ObjectId = HandleToId(db, hCon)
            If idCon.IsNull Then Continue For
            Dim dataCon As WallData = ReadWallData(tr, idCon)
            If dataCon Is Nothing Then Continue For
            Dim plGoc As Polyline = TryCast(tr.GetObject(idCon, OpenMode.ForRead), Polyline)
            If plGoc Is Nothing Then Continue For
            ' BẢN SAO: không sửa tuyến gốc của partner.
            Dim plCon As Polyline = CType(plGoc.Clone(), Polyline)
            Try
                ' Kéo dài hai đầu bản sao tới thân tường mình.
                If Not plCon.Closed Then
                    ' The clone's ends are stretched toward this wall's body, capped at 4 × the
                    ' sum of the two widths, so the body rectangles meet this wall.
                    KeoDai2Dau(plCon, cacRectMe, cacDauTuMe, dataCon.Width / 2.0,
                               4.0 * (data.Width + dataCon.Width))
                End If
                Dim huPlus As Double = DauOffsetTrai(plGoc)  ' dấu offset phía trái
                Dim thPTA As Double = If(dataCon.PlasterLeft.CoTrat(), dataCon.PlasterLeft.Thickness, 0)
                Dim thPTP As Double = If(dataCon.PlasterRight.CoTrat(), dataCon.PlasterRight.Thickness, 0)
                ' Left and right plaster are mapped to the + and - offset sides using
                ' DauOffsetTrai's sign, matching the order CacRectThan2 takes.
                Dim thTratDuong As Double = If(huPlus > 0, thPTA, thPTP)
                Dim thTratAm As Double = If(huPlus > 0, thPTP, thPTA)
                Dim pn As New PartnerInfo() With {
                    .Handle = hCon,
                    .Width = dataCon.Width,
                    .Length = plGoc.Length,
                    .Rects = CacRectThan2(plCon, dataCon.Width / 2.0, dataCon.Width / 2.0),
                    .RectsTrat = CacRectThan2(plCon, dataCon.Width / 2.0 + thTratDuong, dataCon.Width / 2.0 + thTratAm),
                    .RectsGoc = CacRectThan2(plGoc, dataCon.Width / 2.0, dataCon.Width / 2.0),
                    .RectsTratGoc = CacRectThan2(plGoc, dataCon.Width / 2.0 + thTratDuong, dataCon.Width / 2.0 + thTratAm),
                    .OpeningRects = New List(Of Point3d())()
                }
                ' Rect vùng cửa/lỗ của tường partner.
                Dim thGiaCua As Double = 0.0
                ' Opening rectangles use a single plaster thickness: the left one if plastered,
                ' otherwise the right one.
                If dataCon.PlasterLeft.CoTrat() Then
                    thGiaCua = dataCon.PlasterLeft.Thickness
                ElseIf dataCon.PlasterRight.CoTrat() Then
                    thGiaCua = dataCon.PlasterRight.Thickness
                End If
                For Each opP As WallOpening In dataCon.Openings
                    Dim rCoP As Point3d() = LoRectCorners(plGoc, opP, dataCon.Width, thGiaCua)
                    If rCoP IsNot Nothing Then pn.OpeningRects.Add(rCoP)
                Next
                ' Hai đầu của partner.
                If Not plGoc.Closed Then
                    pn.DauCuoi.Add(plGoc.StartPoint) : pn.DauCuoi.Add(plGoc.EndPoint)
                End If
                ds.Add(pn)
            Finally
                plCon.Dispose()
            End Try
        Next
        Return ds
    End Function

    ''' <summary>Chiều dài đoạn đầu (start) hoặc đoạn cuối (end) của work.</summary>
    Private Function DoDaiDoanBien(work As Polyline, atStart As Boolean) As Double
        If work.NumberOfVertices < 2 Then Return 0.0
        If atStart Then
            Return work.GetPoint2dAt(0).GetDistanceTo(work.GetPoint2dAt(1))
        Else
            Return work.GetPoint2dAt(work.NumberOfVertices - 1).GetDistanceTo(work.GetPoint2dAt(work.NumberOfVertices - 2))
        End If
    End Function

    ''' <summary>
    ''' Dời đầu tường work theo hướng outV một đoạn t (âm = cắt ngắn).
    ''' Đoạn đầu thẳng: dời đỉnh đầu; cắt ngắn không quá chiều dài đoạn đầu trừ 1.
    ''' Đoạn đầu cong: chỉ kéo dài bằng cách thêm đỉnh mới; không cắt ngắn.
    ''' Trả về đoạn đã dời (0 nếu không dời).
    ''' </summary>
    Private Function DichDau(work As Polyline, atStart As Boolean, outV As Vector3d, t As Double) As Double
        ' The end segment's bulge is read at index 0 for the start and at n-2 for the end.
        Dim benCoBulge As Boolean = If(atStart, Math.Abs(work.GetBulgeAt(0)) > BULGE_EPS,
                                       work.NumberOfVertices >= 2 AndAlso Math.Abs(work.GetBulgeAt(work.NumberOfVertices - 2)) > BULGE_EPS)
        If t < 0 Then
            If benCoBulge Then Return 0.0            ' đoạn cong: không cắt ngắn
            ' A trim leaves at least 1 unit of the end segment. Example: on a 50-long segment, t =
            ' -80 becomes -49.
            Dim trimMax As Double = DoDaiDoanBien(work, atStart) - 1.0   ' không quá đoạn đầu
            If trimMax <= 0 Then Return 0.0
            If -t > trimMax Then t = -trimMax
        End If
        ' Moves of 0.01 or less are treated as none and return 0.
        If Math.Abs(t) <= 0.01 Then Return 0.0
        If atStart Then
            Dim ptD As Point3d = work.StartPoint + outV * t
            If benCoBulge Then
                ' A. Đoạn cong: thêm đỉnh mới phía trước.
                work.AddVertexAt(0, New Point2d(ptD.X, ptD.Y), 0, 0, 0)
            Else
                ' B. Đoạn thẳng: dời đỉnh đầu.
                work.SetPointAt(0, New Point2d(ptD.X, ptD.Y))
            End If
        Else
            Dim ptD As Point3d = work.EndPoint + outV * t
            If benCoBulge Then
                work.AddVertexAt(work.NumberOfVertices, New Point2d(ptD.X, ptD.Y), 0, 0, 0)
            Else
                work.SetPointAt(work.NumberOfVertices - 1, New Point2d(ptD.X, ptD.Y))
            End If
        End If
        ' The return value is the shift actually applied, after clamping.
        Return t
    End Function

    ''' <summary>Dời hai đầu tường work theo độ kéo dài tính từ các rect và đầu tường khác.</summary>
    Private Sub KeoDai2Dau(work As Polyline, rects As List(Of Point3d()), otherEnds As List(Of Point3d), workHalf As Double, capMax As Double)
        Dim benCoBulge As Boolean = False
        ' Đầu start
        Dim diffStart0 As Vector3d = work.GetFirstDerivative(work.StartParam)
        If diffStart0.Length > BULGE_EPS Then
            ' The derivative at the start points into the wall, so it is negated to point outward.
            Dim outStart As Vector3d = -diffStart0.GetNormal()
            Dim trimStart As Double = DoKeoDaiDau(work.StartPoint, outStart, workHalf, rects, otherEnds, capMax, benCoBulge)
            DichDau(work, True, outStart, trimStart)
        End If

        ' Đầu end
        Dim diffEnd As Vector3d = work.GetFirstDerivative(work.EndParam)
        ' A zero-length derivative gives no direction, so that end is left as it is.
        If diffEnd.Length > BULGE_EPS Then
            Dim outEnd As Vector3d = diffEnd.GetNormal()
            Dim trimEnd As Double = DoKeoDaiDau(work.EndPoint, outEnd, workHalf, rects, otherEnds, capMax, benCoBulge)
            DichDau(work, False, outEnd, trimEnd)
        End If
    End Sub

    Friend Function CacRectThan(c As Polyline, width As Double) As List(Of Point3d())
        Return CacRectThan2(c, width / 2.0, width / 2.0)
    End Function
#End Region

End Module
End Namespace
