Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Apps = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Shop_Tuong
Partial Public Module WallEngine

    ' Dau marker phan biet tung lop xDM (giong phong WC_Base)
    ' --- util: tim tuong gan nhat chua diem p ---
    ' Tim tuong (width>0) gan diem p nhat, trong khoang width + 1000.
    Private Function TimTuongGanDiem(db As Database, tr As Transaction, p As Point3d) As ObjectId
        Dim goc As ObjectId = ObjectId.Null
        Dim best As Double = Double.MaxValue
        Try
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id In btr
                Dim cv = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                If cv Is Nothing Then Continue For
                Dim d As WallData = ReadWallData(tr, id)
                If d Is Nothing OrElse d.Width <= 0 Then Continue For
                Dim dist As Double = cv.GetClosestPointTo(p, False).DistanceTo(p)
                ' Example: width 200 gives a search radius of 1200. With strict <, the first wall
                ' at an equal distance is kept.
                If dist <= d.Width + 1000 AndAlso dist < best Then
                    best = dist
                    goc = id
                End If
            Next
        Catch
        End Try
        Return goc
    End Function
    ' Doi handle hex (string) thanh ObjectId (Null neu khong duoc/da xoa)
    Private Function HandleToId(db As Database, handleHex As String) As ObjectId
        Try
            ' A string that is not hexadecimal throws and is treated as no object.
            Dim h As New Handle(Convert.ToInt64(handleHex, 16))
            Dim oid As ObjectId = ObjectId.Null
            If db.TryGetObjectId(h, oid) AndAlso Not oid.IsErased Then Return oid
        Catch
        End Try
        Return ObjectId.Null
    End Function
    ' === GET/SET DU LIEU TUONG RIENG LE (cho panel/cua/de) ===
    ' Ghi lai WallData len tim qua xDM cua no (goi SAU khi tim da thay).
    Public Sub GhiLaiWallData(tr As Transaction, timId As ObjectId, data As WallData)
        Dim ent = TryCast(tr.GetObject(timId, OpenMode.ForWrite), Entity)
        ' Ids that are not entities are skipped without error.
        If ent Is Nothing Then Return
        ent.XData = MakeCenterXData(WallSettings.Current.AppName, data)
    End Sub
    ' Cap nhat 1 tuong: doi du lieu -> xoa xDM dan + cap nhat lai xDM tim.
    Public Sub UpdateWall(db As Database, selectedId As ObjectId, data As WallData, drawFill As Boolean)
        Dim s As WallSettings = WallSettings.Current
        Using tr = db.TransactionManager.StartTransaction()
            Dim centerId = ResolveCenterlineId(db, tr, selectedId)
            ' This throws before anything changes. The transaction is never committed, so nothing
            ' is saved.
            If centerId.IsNull Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "Doi tuong duoc chon khong phai la tuong.")
            ' giu nguyen du lieu phu (Openings/Partners) da gan, doi tham so
            Dim duLieuCu As WallData = ReadWallData(tr, centerId)
            If duLieuCu IsNot Nothing Then
                ' The stored Openings and Partners replace whatever the caller passed in, so
                ' UpdateWall changes only the other parameters of an existing wall.
                data.Openings = duLieuCu.Openings
                data.Partners = duLieuCu.Partners
            End If
            Dim tim = CType(tr.GetObject(centerId, OpenMode.ForWrite), Polyline)
            Dim centerHandle = tim.Handle.ToString()
            ' Truoc khi xoa xDM dan, phuc hoi Partners cho khop hinh hoc hien
            ' tai (goc chua chop up); neu khong RebuildShell se re-miter (lap)
            DamNorlazoPartnersDung(db, tr, centerId, data, tim)
            Dim hadF As Boolean = False, hadP As Boolean = False
            ' Must run after DamNorlazoPartnersDung, which needs the old derived geometry still in
            ' place. xoaTagCua is False, so opening tags survive the rebuild.
            DeleteDerived(db, tr, s.AppName, centerHandle, hadF, hadP, False, tim, data.Width, data)
            ' uu tien lop chinh (hatch) da ve; khong co thi fallback lop tuong
            Dim fill As Boolean = drawFill OrElse hadF OrElse If(duLieuCu IsNot Nothing, duLieuCu.CoHatch, False)
            data.CoHatch = fill
            ' The application must be registered before its XData is attached.
            EnsureRegApp(db, tr, s.AppName)
            tim.XData = MakeCenterXData(s.AppName, data)
            Dim btr = GetModelSpace(db, tr, OpenMode.ForWrite)
            BuildDerived(db, tr, btr, tim, data, centerHandle, fill)
            ' Cap nhat tat ca tuong giap -> rebuild lai miter/khoet
            For Each ph As String In data.Partners
                Dim pid = HandleToId(db, ph)
                ' The wall itself is skipped because it was just rebuilt. All partners share this
                ' transaction.
                If Not pid.IsNull AndAlso pid <> centerId Then RebuildShell(db, tr, pid)
            Next
            ' A single commit: if any step above throws, neither this wall nor its partners are
            ' saved.
            tr.Commit()
        End Using
    End Sub
    ' Dung lai phan derived (khong doi du lieu).
    Public Sub RebuildShell(db As Database, tr As Transaction, centerId As ObjectId)
        Dim s As WallSettings = WallSettings.Current
        Dim data = ReadWallData(tr, centerId)
        If data Is Nothing Then Return
        Dim tim = TryCast(tr.GetObject(centerId, OpenMode.ForWrite), Polyline)
        If tim Is Nothing Then Return
        Dim centerHandle = tim.Handle.ToString()
        ' Truoc khi xoa xDM dan, phuc hoi Partners cho khop hinh hoc hien
        ' tai (goc chua chop up); neu khong RebuildShell se re-miter (lap)
        DamNorlazoPartnersDung(db, tr, centerId, data, tim)
        Dim hadF As Boolean = False, hadP As Boolean = False
        DeleteDerived(db, tr, s.AppName, centerHandle, hadF, hadP, False, tim, data.Width, data)
        Dim btr = GetModelSpace(db, tr, OpenMode.ForWrite)
        ' Same as CoHatch OrElse hadF.
        BuildDerived(db, tr, btr, tim, data, centerHandle, If(data.CoHatch, True, hadF))
    End Sub
    ' Xoa tuong: xDM dan + chinh + tim. Cac tuong giap se duoc rebuild
    ' de tu sua lai vi miter/khoet vao phan da bi xoa.
    Public Sub DeleteWall(db As Database, selectedId As ObjectId)
        Dim s As WallSettings = WallSettings.Current
        Using tr = db.TransactionManager.StartTransaction()
            Dim centerId = ResolveCenterlineId(db, tr, selectedId)
            If centerId.IsNull Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "Doi tuong duoc chon khong phai la tuong.")
            Dim data = ReadWallData(tr, centerId)
            Dim tim = CType(tr.GetObject(centerId, OpenMode.ForRead), Entity)
            Dim centerHandle = tim.Handle.ToString()
            Dim hadF As Boolean = False, hadP As Boolean = False
            ' Passing True also removes opening tags. With no WallData the width is 0, so the
            ' nearby limit falls back to 500.
            DeleteDerived(db, tr, s.AppName, centerHandle, hadF, hadP, True, TryCast(tim, Polyline), If(data IsNot Nothing, data.Width, 0.0), data)
            tim.UpgradeOpen()
            ' The wall is erased before its partners are rebuilt, so HandleToId now returns Null
            ' for it and each partner's DamNorlazoPartnersDung recomputes its list without this wall.
            tim.Erase()
            ' Rebuild cac tuong giap (de mut ngay tuong vua xoa)
            If data IsNot Nothing Then
                For Each ph As String In data.Partners
                    Dim pid = HandleToId(db, ph)
                    If Not pid.IsNull Then RebuildShell(db, tr, pid)
                Next
            End If
            tr.Commit()
        End Using
    End Sub
    ' Xoa moi derived object con cua parentHandle (giong XoaCon cua phong, them xDM).
    ' them THAM CHIEU TIM GOC + RANG BUOC GAN de chi xoa lop cua/dan thuoc
    ' chinh tuong nay, khong xoa nham cua/dan cua tuong khac gan do.
    ' xoaTagCua= True chi khi roi lop / xoa han; khi chop miter chi bo lop dan,
    ' tag cua giu lai de tu cuon theo tim.
    Private Sub DeleteDerived(db As Database, tr As Transaction, appName As String,
                              parentHandle As String, ByRef hadFill As Boolean, ByRef hadPlaster As Boolean,
                              Optional xoaTagCua As Boolean = False,
                              Optional timGoc As Polyline = Nothing, Optional widthGoc As Double = 0, Optional dataGoc As WallData = Nothing)
        hadFill = False : hadPlaster = False
        Dim btr = GetModelSpace(db, tr, OpenMode.ForRead)
        ' gioi han diem nho: khoang cach mep tuong + 300mm
        Dim gioiHan As Double = If(widthGoc > 0, widthGoc + 300, 500)
        Dim dels As New List(Of ObjectId)
        For Each id In btr
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Continue For
            Dim rb As ResultBuffer = ent.GetXDataForApplication(appName)
            If rb Is Nothing Then Continue For
            Dim m As String = Nothing, p As String = Nothing
            ReadMarkers(rb, m, p)
            If m Is Nothing OrElse p Is Nothing Then Continue For
            If p = parentHandle Then
                ' Doi tuong CUA THUOC TUONG NAY: GAN TIM LA XOA NGAY.
                ' Khong xet ThuocVeTim vi opening co the nam ngoai tuong goc.
                If timGoc IsNot Nothing AndAlso Not GanTimGoc(timGoc, ent, 5500) Then Continue For
            Else
                ' Doi tuong cua TUONG KHAC: phai gan tim goc MOI duoc xoa.
                If timGoc IsNot Nothing Then
                    ' A neighbour's entity is erased only if it is near this centerline, lies in
                    ' its band or opening zone, and is already orphaned from its own parent.
                    If Not GanTimGoc(timGoc, ent, 5500) Then Continue For
                    ' Nam ngoai nguong quanh tim thi phai thuoc vung cua cua tuong nay
                    If Not ThuocVeTim(timGoc, ent, gioiHan) Then
                        If Not ThuocVungCua(timGoc, ent, dataGoc, widthGoc) Then Continue For
                    End If
                    ' Chi xoa khi entity da mo coi (nam xa tim cha cua no)
                    If Not VoMoCoi(db, tr, ent, p) Then Continue For
                Else
                    ' Truong hop goi ma khong co tim goc
                    Continue For
                End If
            End If
            ' Markers other than these five are never erased.
            If m = MARK_FACE Then
                dels.Add(id)
            ElseIf m = MARK_OPTAG OrElse m = MARK_TAG Then
                ' text tag cua (va tag ghi chu tuong) chi xoa khi xoa han (roi lop cua), khong xoa khi
                ' chi chop miter (de tu cuon theo tim khi tim duoc tai lap)
                If xoaTagCua Then dels.Add(id)
            ElseIf m = MARK_HATCH Then
                dels.Add(id) : hadFill = True
            ElseIf m = MARK_PLASTER Then
                ' Lop tuong deo canh tuong cat: entity rieng tren lop Defpoints
                dels.Add(id) : hadPlaster = True
            End If
        Next
        ' Erasing waits until the scan of model space has finished.
        For Each i In dels
            Dim ent = CType(tr.GetObject(i, OpenMode.ForWrite), Entity)
            ent.Erase()
        Next
    End Sub
    ' Dam norlazo Partners (tuong giap) phan anh dung hinh hoc hien tai: neu co
    ' partner da mat / khong con la tuong, hoac nam xa tim hon width + 5000,
    ' thi tinh lai danh sach Partners theo cac tuong giao that va dong bo 2 chieu.
    Private Sub DamNorlazoPartnersDung(db As Database, tr As Transaction, centerId As ObjectId, data As WallData, center As Polyline)
            ' An empty partner list returns at once, so a wall with no partners never gains any
            ' here.
            If data Is Nothing OrElse center Is Nothing OrElse data.Partners.Count = 0 Then Return
            Dim canTinhLai As Boolean = False
            For Each ph As String In data.Partners
                Dim pid As ObjectId = HandleToId(db, ph)
                Dim pl As Polyline = If(pid.IsNull, Nothing, TryCast(tr.GetObject(pid, OpenMode.ForRead), Polyline))
                If pl Is Nothing OrElse ReadWallData(tr, pid) Is Nothing Then
                    canTinhLai = True
                    Exit For
                End If
                Dim gan As Double = Double.MaxValue
                Try
                    ' Samples are start, end and midpoint. If sampling throws, gan stays at
                    ' MaxValue, which forces a recompute.
                    Dim diemMau As Point3d() = {pl.StartPoint, pl.EndPoint, pl.GetPointAtDist(pl.Length / 2)}
                    For Each q In diemMau
                        Dim cp = center.GetClosestPointTo(q, False)
                        gan = Math.Min(gan, cp.DistanceTo(q))
                    Next
                Catch
                End Try
                ' Example: for a wall of width 200, a partner farther than 5200 triggers a
                ' recompute.
                If gan > data.Width + 5000 Then
                    canTinhLai = True
                    Exit For
                End If
            Next
            If Not canTinhLai Then Return
            Dim keyCtr As String = center.Handle.ToString()
            Dim moi As New List(Of String)
            Dim bt = GetModelSpace(db, tr, OpenMode.ForRead)
            For Each id In bt
                If id = centerId Then Continue For
                Dim c2 = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                If c2 Is Nothing Then Continue For
                Dim w2 = ReadWallData(tr, id)
                If w2 Is Nothing OrElse w2.Width <= 0 Then Continue For
                If Not CoQuanHeGiao(center, data.Width, c2, w2.Width) Then Continue For
                ' Hai tuong giao that: them vao danh sach moi va dong bo chieu nguoc lai
                Dim keyId As String = c2.Handle.ToString()
                If Not moi.Contains(keyId) Then moi.Add(keyId)
                ' This keeps the relation two-way. The partner is written back only when it lacks
                ' this handle.
                If Not w2.Partners.Contains(keyCtr) Then
                    w2.Partners.Add(keyCtr)
                    GhiLaiWallData(tr, id, w2)
                End If
            Next
            data.Partners.Clear()
            data.Partners.AddRange(moi)
            ' Written back at once so a later ReadWallData in the same transaction sees the new
            ' list.
            GhiLaiWallData(tr, centerId, data)
    End Sub
    ' Kiem tra tim da bi chop miter chua: diem giao Plus/Minus o dau/cuoi
    ' nam tren tim (sai so 5) thi coi nhu da chop.
    Private Function ChuaChopMiter(cv As Curve, mitDau As MiterDauInfo, mitCuoi As MiterDauInfo) As Boolean
        Try
            For Each mid As MiterDauInfo In {mitDau, mitCuoi}
                If mid Is Nothing Then Continue For
                ' One intersection point within 5 of the curve at either end is enough. Null end
                ' info is skipped, and an error returns False.
                If mid.CoPlus AndAlso cv.GetClosestPointTo(mid.GiaoPlus, False).DistanceTo(mid.GiaoPlus) <= 5 Then Return True
                If mid.CoMinus AndAlso cv.GetClosestPointTo(mid.GiaoMinus, False).DistanceTo(mid.GiaoMinus) <= 5 Then Return True
            Next
        Catch
        End Try
        Return False
    End Function
    ' Kiem tra entity co thuoc ve tim goc khong: lay nhieu diem mau (Curve/Hatch),
    ' moi diem phai nam trong nguong quanh tim; loai khac dung hop norlazo.
    Private Function ThuocVeTim(timGoc As Polyline, ent As Entity, nguong As Double) As Boolean
        Try
            Dim cv = TryCast(ent, Curve)
            If cv IsNot Nothing Then
                ' Seven points at 0, 1/6 … 1 of the length; for a length of 600 that is every 100.
                ' The clamp keeps rounding inside the curve.
                Dim len = cv.GetDistanceAtParameter(cv.EndParam)
                For i = 0 To 6
                    Dim p = cv.GetPointAtDist(Math.Max(0, Math.Min(len, len * i / 6)))
                    ' The true flag extends the centerline, so points past its ends are measured
                    ' to the extension.
                    If timGoc.GetClosestPointTo(p, True).DistanceTo(p) > nguong Then Return False
                Next
                Return True
            End If
            Dim hat = TryCast(ent, Hatch)
            If hat IsNot Nothing Then
                For l = 0 To hat.NumberOfLoops - 1
                    Dim loop_ = hat.GetLoopAt(l)
                    ' Polyline loops are tested at vertices only, curve loops at endpoints only.
                    If loop_.IsPolyline Then
                        For Each bv As BulgeVertex In loop_.Polyline
                            Dim p = New Point3d(bv.Vertex.X, bv.Vertex.Y, 0)
                            If timGoc.GetClosestPointTo(p, True).DistanceTo(p) > nguong Then Return False
                        Next
                    Else
                        For Each c2 As Curve2d In loop_.Curves
                            Dim s = New Point3d(c2.StartPoint.X, c2.StartPoint.Y, 0)
                            Dim e = New Point3d(c2.EndPoint.X, c2.EndPoint.Y, 0)
                            If timGoc.GetClosestPointTo(s, True).DistanceTo(s) > nguong Then Return False
                            If timGoc.GetClosestPointTo(e, True).DistanceTo(e) > nguong Then Return False
                        Next
                    End If
                Next
                Return True
            End If
            ' Block tap cua (Window/Door/...): fallback tam box.
            Return GanTimGoc(timGoc, ent, nguong)
        Catch
            ' An error counts as not belonging, so the entity is kept.
            Return False
        End Try
    End Function
    ' Kiem tra 1 entity co thuoc VUNG CUA cua tuong khong: moi diem mau phai co
    ' hinh chieu len tim trong khoang [DistAlong - 200, DistAlong + Width + 200]
    ' cua 1 opening va cach tim khong qua Width cua + max(widthGoc, 100) + 300.
    Private Function ThuocVungCua(timGoc As Polyline, ent As Entity, dataGoc As WallData, widthGoc As Double) As Boolean
        Try
            ' Without openings, no entity can belong to an opening zone.
            If dataGoc Is Nothing OrElse dataGoc.Openings.Count = 0 Then Return False
            ' Lay diem mau cua entity
            Dim diemMau As New List(Of Point3d)
            Dim cv = TryCast(ent, Curve)
            If cv IsNot Nothing Then
                Dim len = cv.GetDistanceAtParameter(cv.EndParam)
                For i = 0 To 6
                    diemMau.Add(cv.GetPointAtDist(Math.Max(0, Math.Min(len, len * i / 6))))
                Next
            Else
                ' Khoi (Window/Door/...): fallback tam hop
                Dim eb = ent.GeometricExtents
                diemMau.Add(New Point3d(eb.MinPoint.X, eb.MinPoint.Y, 0))
                diemMau.Add(New Point3d(eb.MaxPoint.X, eb.MinPoint.Y, 0))
                diemMau.Add(New Point3d(eb.MaxPoint.X, eb.MaxPoint.Y, 0))
                diemMau.Add(New Point3d(eb.MinPoint.X, eb.MaxPoint.Y, 0))
                diemMau.Add(New Point3d((eb.MinPoint.X + eb.MaxPoint.X) / 2, (eb.MinPoint.Y + eb.MaxPoint.Y) / 2, 0))
            End If
            For Each cua As WallOpening In dataGoc.Openings
                ' Khoang doc tim cua cua, mo rong 200 moi ben
                Dim phanThuoc_A As Double = cua.DistAlong - 200
                Dim phanThuoc_B As Double = cua.DistAlong + cua.Width + 200
                ' Khoang cach toi da tu tim
                Dim nudgeMax As Double = cua.Width + Math.Max(widthGoc, 100) + 300
                Dim tatCaTrongVung As Boolean = True
                For Each pAny In diemMau
                    Dim cp = timGoc.GetClosestPointTo(pAny, False)
                    ' The closest point is taken without extension, so dtAlong stays between 0 and
                    ' the centerline length.
                    Dim dtAlong = timGoc.GetDistanceAtParameter(timGoc.GetParameterAtPoint(cp))
                    If (dtAlong < phanThuoc_A OrElse dtAlong > phanThuoc_B) OrElse cp.DistanceTo(pAny) > nudgeMax Then
                        tatCaTrongVung = False
                        Exit For
                    End If
                Next
                ' Every sample must fall inside the same opening.
                If tatCaTrongVung Then Return True
            Next
        Catch
        End Try
        Return False
    End Function
    ' Kiem tra 1 entity co gan tim goc khong: 4 goc + tam hop norlazo, chi can
    ' 1 diem trong nguong la gan.
    Private Function GanTimGoc(timGoc As Polyline, ent As Entity, nguong As Double) As Boolean
        Try
            Dim eb = ent.GeometricExtents
            ' 4 goc + tam hop norlazo
            Dim goc As Point3d() = {New Point3d(eb.MinPoint.X, eb.MinPoint.Y, 0),
                                    New Point3d(eb.MaxPoint.X, eb.MinPoint.Y, 0),
                                    New Point3d(eb.MaxPoint.X, eb.MaxPoint.Y, 0),
                                    New Point3d(eb.MinPoint.X, eb.MaxPoint.Y, 0),
                                    New Point3d((eb.MinPoint.X + eb.MaxPoint.X) / 2, (eb.MinPoint.Y + eb.MaxPoint.Y) / 2, 0)}
            For Each p In goc
                Dim dt As Double = timGoc.GetClosestPointTo(p, False).DistanceTo(p)
                If dt <= nguong Then Return True
            Next
            Return False
        Catch
            ' Unlike ThuocVeTim, an error here counts as near.
            Return True ' loi thi coi nhu gan
        End Try
    End Function
    ' Entity co mo coi khong: tim cha (parent) da mat, khong phai Curve, hoac
    ' tam entity nam xa tim cha hon width + 5000.
    Private Function VoMoCoi(db As Database, tr As Transaction, ent As Entity, parent As String) As Boolean
        Try
            Dim timId As ObjectId = HandleToId(db, parent)
            ' A missing or erased parent, or a parent that is not a curve, makes the entity an
            ' orphan.
            If timId.IsNull Then Return True
            Dim timCu = TryCast(tr.GetObject(timId, OpenMode.ForRead), Curve)
            If timCu Is Nothing Then Return True
            Dim wc As WallData = ReadWallData(tr, timId)
            ' With no data or a width of 0, the limit is 200 + 5000 = 5200.
            Dim nguong As Double = If(wc IsNot Nothing AndAlso wc.Width > 0, wc.Width, 200) + 5000
            Dim eb = ent.GeometricExtents
            Dim giua As New Point3d((eb.MinPoint.X + eb.MaxPoint.X) / 2, (eb.MinPoint.Y + eb.MaxPoint.Y) / 2, 0)
            Return timCu.GetClosestPointTo(giua, False).DistanceTo(giua) > nguong
        Catch
            ' An error counts as not orphaned, so the entity is not erased.
            Return False
        End Try
    End Function
    ' Doi entity thuong thanh tuong; tra ve ID cua tuong (Null neu khong doi duoc).
    Public Function ConvertToWall(db As Database, sourceId As ObjectId, data As WallData, drawFill As Boolean, eraseSource As Boolean) As ObjectId
        Dim pl As Polyline = Nothing
        Using tr = db.TransactionManager.StartTransaction()
            Dim ent = TryCast(tr.GetObject(sourceId, OpenMode.ForRead), Entity)
            pl = BuildCenterFromEntity(ent)
            tr.Commit()
        End Using
        ' No centerline could be built, so no wall is created and the source is left as it is.
        If pl Is Nothing Then Return ObjectId.Null
        Dim wallId = CreateWall(db, pl, data, drawFill)  ' tao tuong day du (xDM, hatch, partner)
        ' The source is erased in a separate, later transaction, so it stays in place if
        ' CreateWall throws.
        If eraseSource Then
            Using tr = db.TransactionManager.StartTransaction()
                Dim ent = CType(tr.GetObject(sourceId, OpenMode.ForWrite), Entity)
                ent.Erase()
                tr.Commit()
            End Using
        End If
        Return wallId
    End Function

End Module
End Namespace
