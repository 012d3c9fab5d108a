Option Strict On
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports sxcad.sxCAD_Modules

Namespace Shop_Tuong
Partial Public Module WallEngine

    ' Marker XData cua tag ghi chu tuong (MText / Block).

    ''' <summary>
    ''' Dat ten tu dong cho tuong va cua trong tap chon:
    ''' - Ten tuong = TenTuong-STT Ma Tuong (theo thu tu DMVT); neu 1 Ma Tuong co
    '''   nhieu kieu tuong (khoa KhoaLoaiTuong) thi them ".STT kieu".
    ''' - Ten cua = LoaiCua-STT, STT danh theo khoa loai cua (loai + rong + cao cua + cao bo).
    ''' Chi doi ten tu dong (hoac tat ca neu datLaiTatCa). Ghi lai XData, ve lai
    ''' duong lo neu ten cua doi, dat lai block ghi chu. Tra ve so tuong da xu ly.
    ''' </summary>
    Public Function GhiChuTatCa(db As Database, sel As ObjectIdCollection,
                                ByRef soCua As Integer, Optional datLaiTatCa As Boolean = False) As Integer
        Dim ws As WallSettings = WallSettings.Current
        ' soCua is reset first so it is valid even on the early return.
        soCua = 0

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            EnsureRegApp(db, tr, ws.AppName)

            Dim entIds As New List(Of ObjectId)
            Dim datas As New List(Of WallData)
            Dim polys As New List(Of Polyline)
            Dim th As New HashSet(Of ObjectId)
            ' Tuong: chi polyline CO WallData, moi tuong chi lay 1 lan.
            For Each idObj As ObjectId In sel
                Dim id As ObjectId = ResolveCenterlineId(db, tr, idObj)
                ' Several selected objects can resolve to one centerline; the set keeps each wall
                ' once.
                If id.IsNull OrElse Not th.Add(id) Then Continue For
                Dim d As WallData = ReadWallData(tr, id)
                Dim pl As Polyline = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                ' The three lists stay parallel by index; objects without WallData or not a
                ' Polyline are dropped.
                If d Is Nothing OrElse pl Is Nothing Then Continue For
                entIds.Add(id) : datas.Add(d) : polys.Add(pl)
            Next
            ' Returning before Commit aborts the transaction, so nothing is written, including the
            ' registered application.
            If entIds.Count = 0 Then Return 0

            ' A blank wall-name setting falls back to "T".
            Dim ten As String = ws.WallName.Trim() : If ten.Length = 0 Then ten = "T"

            ' Thu tu xuat hien cua tung Ma Vat Tu trong DMVT.
            Dim maIndexMap As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For Each vt As WallMaterial In MaterialStore.Items
                ' The first occurrence of a symbol fixes its position; later duplicates are
                ' ignored.
                If Not maIndexMap.ContainsKey(vt.Symbol) Then maIndexMap(vt.Symbol) = maIndexMap.Count
            Next

            ' Danh sach Ma Tuong KHAC NHAU dang duoc dung (duyet thu tu xuat hien).
            Dim maDungTheo As New List(Of String)
            For i As Integer = 0 To entIds.Count - 1
                Dim vatTu As String = datas(i).MaterialSymbol.Trim()
                Dim daCo As Boolean = False
                For Each m0 As String In maDungTheo
                    If String.Equals(m0, vatTu, StringComparison.OrdinalIgnoreCase) Then
                        daCo = True : Exit For
                    End If
                Next
                If Not daCo Then maDungTheo.Add(vatTu)
            Next
            ' Sap xep Ma Tuong theo thu tu trong DMVT.
            maDungTheo.Sort(Function(a As String, b As String)
                                ' Symbols missing from the material list sort after all listed
                                ' ones, then alphabetically ignoring case.
                                Dim ia As Integer = If(maIndexMap.ContainsKey(a), maIndexMap(a), Integer.MaxValue)
                                Dim ib As Integer = If(maIndexMap.ContainsKey(b), maIndexMap(b), Integer.MaxValue)
                                If ia <> ib Then Return ia.CompareTo(ib)
                                Return String.Compare(a, b, StringComparison.OrdinalIgnoreCase)
                            End Function)

            ' STT cua moi Ma Tuong (1, 2, 3...).
            Dim sttMa As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To maDungTheo.Count - 1
                sttMa(maDungTheo(i)) = i + 1
            Next

            ' STT kieu tuong trong tung Ma Tuong (khoa KhoaLoaiTuong) + so kieu cua moi Ma.
            Dim sttKieu As New Dictionary(Of String, Integer)()
            Dim soKieuTheoMa As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            Dim khoaTuong(entIds.Count - 1) As String
            For i As Integer = 0 To entIds.Count - 1
                Dim d As WallData = datas(i)
                Dim vatTu As String = d.MaterialSymbol.Trim()
                Dim key As String = KhoaLoaiTuong(d, polys(i).Length)
                khoaTuong(i) = key
                ' Numbering covers every selected wall, including walls whose user names are kept.
                ' Numbers therefore do not depend on datLaiTatCa.
                If Not sttKieu.ContainsKey(key) Then
                    Dim soKieu As Integer = 0
                    soKieuTheoMa.TryGetValue(vatTu, soKieu)
                    sttKieu(key) = soKieu + 1
                    soKieuTheoMa(vatTu) = soKieu + 1
                End If
            Next

            ' Ten cua cu cua moi tuong (de biet co can ve lai duong lo).
            Dim tenCuaCu(entIds.Count - 1) As String
            For i As Integer = 0 To entIds.Count - 1
                Dim dsTen As New List(Of String)
                For Each op As WallOpening In datas(i).Openings
                    dsTen.Add(If(op.Name, ""))
                Next
                tenCuaCu(i) = String.Join("|", dsTen.ToArray())
            Next

            ' Dat ten tuong.
            For i As Integer = 0 To entIds.Count - 1
                If Not datLaiTatCa AndAlso Not LaTenTuDongTuong(datas(i).Name) Then Continue For
                Dim vatTu As String = datas(i).MaterialSymbol.Trim()
                ' Every trimmed symbol was added to maDungTheo, and lookups ignore case, so this
                ' key always exists.
                Dim sttMaTuong As Integer = sttMa(vatTu)
                Dim soKieu As Integer = 0
                soKieuTheoMa.TryGetValue(vatTu, soKieu)
                ' Add ".n" only when the material has more than one kind in the selection.
                ' Example: one kind gives "T-2"; two kinds give "T-2.1" and "T-2.2".
                If Not (soKieu > 1) Then
                    datas(i).Name = ten & "-" & sttMaTuong
                Else
                    datas(i).Name = ten & "-" & sttMaTuong & "." & sttKieu(khoaTuong(i))
                End If
            Next

            ' Ten cua = LoaiCua-STT, STT theo khoa loai cua trong tung LoaiCua.
            Dim sttCuaTheoKhoa As New Dictionary(Of String, Integer)()
            Dim soCuaTheoLoai As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To entIds.Count - 1
                For Each op As WallOpening In datas(i).Openings
                    If Not datLaiTatCa AndAlso Not LaTenTuDongTuong(op.Name) Then Continue For
                    Dim loai As String = op.LoaiCua.Trim()
                    ' The blank type defaults to "D", matching KhoaLoaiCua, so the name prefix and
                    ' the key agree.
                    If loai.Length = 0 Then loai = "D"
                    Dim keyLo As String = KhoaLoaiCua(op)
                    Dim stt As Integer
                    ' Openings with the same key get the same number across all selected walls.
                    ' Counting per type ignores case, while the name keeps the trimmed type as
                    ' written.
                    If Not sttCuaTheoKhoa.TryGetValue(keyLo, stt) Then
                        Dim daDem As Integer = 0
                        soCuaTheoLoai.TryGetValue(loai, daDem)
                        stt = daDem + 1
                        soCuaTheoLoai(loai) = stt
                        sttCuaTheoKhoa(keyLo) = stt
                    End If
                    op.Name = loai & "-" & stt
                    ' This counts openings renamed, not distinct names.
                    soCua += 1
                Next
            Next

            ' Ghi lai XData + ve lai duong lo (neu ten cua doi) + dat lai block ghi chu.
            For i As Integer = 0 To entIds.Count - 1
                Dim plw As Polyline = CType(tr.GetObject(entIds(i), OpenMode.ForWrite), Polyline)
                plw.XData = MakeCenterXData(ws.AppName, datas(i))
                Dim dsTenMoi As New List(Of String)
                For Each op As WallOpening In datas(i).Openings
                    dsTenMoi.Add(If(op.Name, ""))
                Next
                If String.Join("|", dsTenMoi.ToArray()) <> tenCuaCu(i) Then RebuildShell(db, tr, entIds(i))
                DatBlockGhiChu(db, tr, entIds(i), datas(i))
            Next

            ' There is a single commit, so an exception anywhere above leaves the drawing
            ' unchanged.
            tr.Commit()
            Return entIds.Count
        End Using
    End Function

    ''' <summary>Ten rong, hoac co dang "...-so" / "...-so.so", la ten tu dong.</summary>
    Private Function LaTenTuDongTuong(ten As String) As Boolean
        Dim s As String = If(ten, "").Trim()
        ' An empty or null name counts as automatic, so unnamed walls and openings always get a
        ' name.
        If s.Length = 0 Then Return True
        Dim viTri As Integer = s.LastIndexOf("-"c)
        ' A hyphen that is first or last, or no hyphen at all, marks a user name.
        If viTri <= 0 OrElse viTri = s.Length - 1 Then Return False
        ' Every dot-separated part after the last hyphen must parse as an integer. "T-2.1" and
        ' "P-101" count as automatic; "T-2.a", "T-2..1" and "T-" do not.
        For Each phan As String In s.Substring(viTri + 1).Split({"."c}, StringSplitOptions.None)
            Dim so As Integer
            If Not Integer.TryParse(phan, so) Then Return False
        Next
        Return True
    End Function

    ' Khoa loai tuong: vat tu + rong + cao + dai + lop trat 4 phia + so cua.
    Friend Function KhoaLoaiTuong(d As WallData, dai As Double) As String
        ' The key rounds width, height and length with CInt, which rounds halves to even (2500.5
        ' gives 2500, 2501.5 gives 2502) and throws OverflowException outside the Integer range.
        ' It counts openings but ignores their sizes. The material part is uppercased, so case
        ' variants share one key.
        Return d.MaterialSymbol.Trim().ToUpperInvariant() & "||" &
               CInt(d.Width) & "|" & CInt(d.Height) & "|" & CInt(dai) & "|" &
               d.PlasterLeft.ToToken() & "|" & d.PlasterRight.ToToken() & "|" &
               d.PlasterTop.ToToken() & "|" & d.PlasterBottom.ToToken() & "|" &
               d.Openings.Count
    End Function

    ' Khoa loai cua: loai (mac dinh D) + rong + cao cua + cao bo.
    Friend Function KhoaLoaiCua(op As WallOpening) As String
        ' Example key: "D|900|2100|0". A blank type becomes "D", like the prefix used when naming.
        Dim lc As String = op.LoaiCua.Trim() : If lc.Length = 0 Then lc = "D"
        Return lc.ToUpperInvariant() & "|" & CInt(op.Width) & "|" & CInt(op.DoorHeight) & "|" & CInt(op.SillHeight)
    End Function

    ''' <summary>
    ''' Danh so ten trung do nguoi dung dat: cung ten nhung khac kieu tuong/cua
    ''' thi kieu dau giu ten, cac kieu sau them "-(rank+1)". Tra ve so phan tu da doi ten.
    ''' </summary>
    Public Function DanhSoTrungTuong(db As Database, sel As ObjectIdCollection) As Integer
        Dim ws As WallSettings = WallSettings.Current
        Dim daDanh As Integer = 0

        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' --- Thu thap phan tu (same GhiChuTatCa) ---
            Dim entIds As New List(Of ObjectId)
            Dim datas As New List(Of WallData)
            Dim polys As New List(Of Polyline)
            Dim th As New HashSet(Of ObjectId)
            ' With no selection, the command scans the whole model space.
            Dim dsDuyet As IEnumerable  ' dung tap chon neu co, khong thi ca MS
            If sel IsNot Nothing AndAlso sel.Count > 0 Then
                dsDuyet = sel
            Else
                dsDuyet = GetModelSpace(db, tr, OpenMode.ForRead)
            End If
            For Each idObj As ObjectId In dsDuyet
                Dim id As ObjectId = ResolveCenterlineId(db, tr, idObj)
                If id.IsNull OrElse Not th.Add(id) Then Continue For
                Dim d As WallData = ReadWallData(tr, id)
                Dim pl As Polyline = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                If d Is Nothing OrElse pl Is Nothing Then Continue For
                entIds.Add(id) : datas.Add(d) : polys.Add(pl)
            Next
            ' Returning here leaves the transaction uncommitted.
            If entIds.Count = 0 Then Return 0

            ' --- Tap ten da dung tren TOAN BO model space (tuong + cua). ---
            Dim daDungTen As New HashSet(Of String)(StringComparer.Ordinal)  ' ten tuong
            Dim daDungCuaDi As New HashSet(Of String)(StringComparer.Ordinal)  ' ten cua di
            Dim msAll As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForRead)
            For Each idE As ObjectId In msAll
                Dim dE As WallData = ReadWallData(tr, idE)
                If dE Is Nothing Then Continue For
                If dE.Name.Trim().Length > 0 Then daDungTen.Add(dE.Name.Trim())
                For Each opE As WallOpening In dE.Openings
                    If opE.Name IsNot Nothing AndAlso opE.Name.Trim().Length > 0 Then daDungCuaDi.Add(opE.Name.Trim())
                Next
            Next

            ' =============== DANH SO TUONG ===============
            ' Chi xet tuong co ten NGUOI DUNG (khong phai ten tu dong). Nhom theo
            ' ten, trong nhom chia theo khoa loai tuong; kieu xuat hien truoc giu
            ' ten, kieu sau them -(rank+1); trung thi tang tiep.
            Dim daDoi(entIds.Count - 1) As Boolean
            Dim nhomTen As New Dictionary(Of String, List(Of Integer))(StringComparer.Ordinal)
            For i As Integer = 0 To entIds.Count - 1
                ' Only user names are grouped; automatic names are skipped. Names are trimmed and
                ' compared case-sensitively.
                If LaTenTuDongTuong(datas(i).Name) Then Continue For
                Dim tenCu As String = datas(i).Name.Trim()
                Dim dsNhom As List(Of Integer) = Nothing
                If Not nhomTen.TryGetValue(tenCu, dsNhom) Then
                    dsNhom = New List(Of Integer)
                    nhomTen(tenCu) = dsNhom
                End If
                dsNhom.Add(i)
            Next
            For Each kv0 As KeyValuePair(Of String, List(Of Integer)) In nhomTen
                Dim tenCtMa As String = kv0.Key
                Dim dsTuong As List(Of Integer) = kv0.Value
                Dim theoLoai As New Dictionary(Of String, List(Of Integer))(StringComparer.Ordinal)
                For Each idx As Integer In dsTuong
                    Dim keyItem As String = KhoaLoaiTuong(datas(idx), polys(idx).Length)
                    Dim ds As List(Of Integer) = Nothing
                    If Not theoLoai.TryGetValue(keyItem, ds) Then
                        ds = New List(Of Integer)
                        theoLoai(keyItem) = ds
                    End If
                    ds.Add(idx)
                Next
                ' A group whose walls all share one kind is left alone, even when several walls
                ' carry the name.
                If theoLoai.Count <= 1 Then Continue For
                Dim thuTu0 As New List(Of String)(theoLoai.Keys)
                ' Kinds are ordered by the first index where they appear. The earliest kind keeps
                ' the name; the others are renamed in that order.
                thuTu0.Sort(Function(x As String, y As String) theoLoai(x)(0).CompareTo(theoLoai(y)(0)))
                For r As Integer = 1 To thuTu0.Count - 1
                    ' A name like "A-2" matches the automatic pattern, so later runs treat it as
                    ' automatic, and GhiChuTatCa may replace it.
                    Dim tenG As String = SinhTenTrung(tenCtMa, r, daDungTen)
                    ' Register the new name so later kinds and groups skip it.
                    daDungTen.Add(tenG)
                    For Each idx As Integer In theoLoai(thuTu0(r))
                        datas(idx).Name = tenG
                        daDoi(idx) = True : daDanh += 1
                    Next
                Next
            Next

            ' =============== DANH SO TRUNG CUA ===============
            ' Cua co ten nguoi dung: nhom theo ten, chia theo khoa loai cua
            ' (loai + rong + cao cua + cao bo); kieu sau doi ten = ten goc + "-(rank+1)".
            Dim daDoiCua(entIds.Count - 1) As Boolean
            Dim nhomCua As New Dictionary(Of String, List(Of Integer()))(StringComparer.Ordinal)
            For i As Integer = 0 To entIds.Count - 1
                For omo As Integer = 0 To datas(i).Openings.Count - 1
                    Dim ope As WallOpening = datas(i).Openings(omo)
                    If ope.Name Is Nothing OrElse LaTenTuDongTuong(ope.Name) Then Continue For
                    Dim tenCu2 As String = ope.Name.Trim()
                    Dim dsNhompn As List(Of Integer()) = Nothing
                    If Not nhomCua.TryGetValue(tenCu2, dsNhompn) Then
                        dsNhompn = New List(Of Integer())
                        nhomCua(tenCu2) = dsNhompn
                    End If
                    dsNhompn.Add(New Integer() {i, omo})
                Next
            Next
            For Each kv1 As KeyValuePair(Of String, List(Of Integer())) In nhomCua
                Dim tenCuaGoc As String = kv1.Key
                Dim dsCua As List(Of Integer()) = kv1.Value
                Dim theoLoai As New Dictionary(Of String, List(Of Integer()))(StringComparer.Ordinal)
                For Each roi As Integer() In dsCua
                    Dim op As WallOpening = datas(roi(0)).Openings(roi(1))
                    Dim keyItem As String = KhoaLoaiCua(op)
                    Dim ds As List(Of Integer()) = Nothing
                    If Not theoLoai.TryGetValue(keyItem, ds) Then
                        ds = New List(Of Integer())
                        theoLoai(keyItem) = ds
                    End If
                    ds.Add(roi)
                Next
                If theoLoai.Count <= 1 Then Continue For
                Dim thuTu0 As New List(Of String)(theoLoai.Keys)
                ' Kinds are ordered by wall index, then opening index.
                thuTu0.Sort(Function(x As String, y As String)
                                Dim rx As Integer() = theoLoai(x)(0)
                                Dim ry As Integer() = theoLoai(y)(0)
                                If rx(0) <> ry(0) Then Return rx(0).CompareTo(ry(0))
                                Return rx(1).CompareTo(ry(1))
                            End Function)
                For r As Integer = 1 To thuTu0.Count - 1
                    Dim tenG As String = SinhTenTrung(tenCuaGoc, r, daDungCuaDi)
                    daDungCuaDi.Add(tenG)
                    For Each roi As Integer() In theoLoai(thuTu0(r))
                        datas(roi(0)).Openings(roi(1)).Name = tenG
                        ' daDanh counts each renamed wall and each renamed opening separately.
                        daDoiCua(roi(0)) = True : daDanh += 1
                    Next
                Next
            Next

            ' Ghi lai + dat lai chu ghi chu cho phan tu da doi ten.
            For i As Integer = 0 To entIds.Count - 1
                ' Only walls with a changed wall name or opening name are rewritten.
                If Not daDoi(i) AndAlso Not daDoiCua(i) Then Continue For
                Dim plw As Polyline =
                    CType(tr.GetObject(entIds(i), OpenMode.ForWrite), Polyline)
                plw.XData = MakeCenterXData(ws.AppName, datas(i))
                If daDoiCua(i) Then RebuildShell(db, tr, entIds(i))    ' ten cua moi -> ve lai duong lo
                DatBlockGhiChu(db, tr, entIds(i), datas(i))
            Next

            tr.Commit()
        End Using
        Return daDanh
    End Function

    ''' <summary>
    ''' Sinh ten trung = ten goc + "-(rank+1)" (rank: 1 = lan danh trung
    ''' dau; cong them neu trung ten da dung).
    ''' </summary>
    Private Function SinhTenTrung(tenGoc As String, rank As Integer, daDung As HashSet(Of String)) As String
        ' The first duplicate (rank 1) gets suffix 2. If "A-2" and "A-3" are already used, rank 1
        ' yields "A-4".
        Dim soHau As Integer = rank + 1
        Dim ten As String = tenGoc & "-" & soHau
        Do While daDung.Contains(ten)
            soHau += 1 : ten = tenGoc & "-" & soHau
        Loop
        Return ten
    End Function

    ''' <summary>
    ''' Cap nhat noi dung TAT CA tag ghi chu tuong (MText / Block) theo du lieu
    ''' tuong hien tai.
    ''' </summary>
    Public Function UpdateAllTags(db As Database) As Integer  ' tra ve so tag da cap nhat
        Dim ws As WallSettings = WallSettings.Current
        Dim count As Integer = 0
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForRead)
            For Each id As ObjectId In ms
                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For
                Dim rb As ResultBuffer = ent.GetXDataForApplication(ws.AppName)
                If rb Is Nothing Then Continue For
                Dim loai As String = Nothing, wallHandle As String = Nothing
                ReadMarkers(rb, loai, wallHandle)
                If loai <> MARK_TAG OrElse wallHandle Is Nothing Then Continue For
                Dim wallId As ObjectId = HandleToId(db, wallHandle)
                If wallId.IsNull Then Continue For
                Dim data As WallData = ReadWallData(tr, wallId)
                If data Is Nothing Then Continue For
                Dim pl As Polyline = TryCast(tr.GetObject(wallId, OpenMode.ForRead), Polyline)
                ' Chi cap nhat tag nam gan tuong cua no.
                If pl IsNot Nothing AndAlso Not GanTimGoc(pl, ent, 5500.0) Then Continue For

                If TypeOf ent Is MText Then
                    Dim mt As MText = CType(ent, MText)
                    ' The MText was opened for read, so it must be upgraded before writing.
                    mt.UpgradeOpen() : mt.Contents = FormatTag(data) : count += 1
                ElseIf TypeOf ent Is BlockReference Then
                    Dim br As BlockReference = CType(ent, BlockReference)
                    ' Block ghi chu: Tag W = ma tuong, Tag H = "H:<cao>",
                    ' Tag B = "B:<day>" (doc tu WallData).
                    Dim maTuong As String = If(data.Name.Trim().Length > 0, data.Name.Trim(), "T?")
                    For Each attId As ObjectId In br.AttributeCollection
                        Dim att As AttributeReference =
                            TryCast(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                        If att Is Nothing Then Continue For
                        ' Attribute tags match ignoring case; other attributes are untouched.
                        ' Height and width are rounded with CInt.
                        Select Case att.Tag.ToUpperInvariant()
                            Case "W" : att.TextString = maTuong
                            Case "H" : att.TextString = "H:" & CInt(data.Height)
                            Case "B" : att.TextString = "B:" & CInt(data.Width)
                        End Select
                    Next
                    ' The block counts once even when none of its attributes matched.
                    count += 1
                End If
            Next
            tr.Commit()
        End Using
        Return count
    End Function

End Module
End Namespace
